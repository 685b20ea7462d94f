Imports System.Management
Imports System.Net.NetworkInformation

''' <summary>
''' Collects hardware and Windows identifiers through WMI queries in root\CIMV2. Each property runs
''' its own query on every access and usually returns a value from the first instance that
''' qualifies. Failures are swallowed and become an empty string, so a caller cannot tell a missing
''' value from a failed query. Some properties build on others: BootDiskId finds the boot
''' partition's disk index and passes it to the default HardDiskId property. MainBoard, HardDiskId
''' and MACAddress fall back to a second, looser query. ToString joins most of these values into one
''' text block, with one labelled line per value.
''' </summary>
Friend Class HWInfo
    Public ReadOnly Property ProcessorId() As String
        Get
            Try
                ' Only the first processor returned is used; on a multi-processor machine the
                ' others are ignored.
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT ProcessorId FROM Win32_Processor")
                For Each queryObj As ManagementObject In mc.Get()
                    Return queryObj("ProcessorId")
                Next
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property MainBoard() As String
        Get
            ' Stays empty unless a board flagged as the hosting board is found. The fallback below
            ' tests for that.
            Dim mb As String = String.Empty
            Try
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT HostingBoard,Manufacturer,Product,SerialNumber FROM Win32_BaseBoard")
                For Each queryObj As ManagementObject In mc.Get()
                    Dim HostingBoard As Boolean = queryObj("HostingBoard")
                    If HostingBoard Then
                        ' Joined with single spaces, so manufacturer A, product B and serial C
                        ' give "A B C".
                        mb = queryObj("Manufacturer") & " " & queryObj("Product") & " " & queryObj("SerialNumber")
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            ' Runs when no hosting board was found or the first query threw. It then keeps only
            ' the first board's manufacturer, with no product or serial.
            If mb = "" Then
                Try
                    Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT HostingBoard,Manufacturer,Product,SerialNumber FROM Win32_BaseBoard")
                    For Each queryObj As ManagementObject In mc.Get()
                        mb = queryObj("Manufacturer")
                        Exit For
                    Next
                Catch ex As Exception

                End Try
            End If
            Return mb
        End Get
    End Property

    Public ReadOnly Property BiosId() As String
        Get
            Try
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT Caption,Manufacturer FROM Win32_BIOS")
                For Each queryObj As ManagementObject In mc.Get()
                    Return queryObj("Manufacturer") & " " & queryObj("Caption")
                Next
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property BootDiskId() As String
        Get
            Try
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT BootPartition,DiskIndex FROM Win32_DiskPartition")
                For Each queryObj As ManagementObject In mc.Get()
                    ' The first partition flagged as a boot partition decides the disk. Its
                    ' DiskIndex goes to the default property through Me(...), which is HardDiskId.
                    If queryObj("BootPartition") = True Then
                        Return Me(queryObj("DiskIndex"))
                    End If
                Next
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
    End Property

    Default Public ReadOnly Property HardDiskId(ByVal DiskIndex As Integer) As String
        Get
            Try
                ' The index is an Integer, so only a number is ever appended to the query text.
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT Signature FROM Win32_DiskDrive WHERE Index=" & DiskIndex)
                For Each queryObj As ManagementObject In mc.Get()
                    Return queryObj("Signature")
                Next
            Catch ex As Exception
                ' Reached only when the Signature query throws, not when it returns no rows. It
                ' then tries the PNP device id of the drive with the same index.
                Try
                    Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT PNPDeviceID FROM Win32_DiskDrive WHERE Index=" & DiskIndex)
                    For Each queryObj As ManagementObject In mc.Get()
                        Return queryObj("PNPDeviceID")
                    Next
                Catch ex2 As Exception

                End Try
            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property SystemDrive() As String
        Get
            Try
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT SystemDrive FROM Win32_OperatingSystem")
                For Each queryObj As ManagementObject In mc.Get()
                    Return queryObj("SystemDrive")
                Next
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property WindowsSerialNumber() As String
        Get
            Try
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT SerialNumber FROM Win32_OperatingSystem")
                For Each queryObj As ManagementObject In mc.Get()
                    Return queryObj("SerialNumber")
                Next
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property WindowsIdentifyingNumber() As String
        Get
            Try
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT IdentifyingNumber FROM Win32_Product")
                For Each queryObj As ManagementObject In mc.Get()
                    Return queryObj("IdentifyingNumber")
                Next
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property WindowsInstallDate() As String
        Get
            Try
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT InstallDate FROM Win32_OperatingSystem")
                For Each queryObj As ManagementObject In mc.Get()
                    Return queryObj("InstallDate")
                Next
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property MACAddress() As String
        Get
            Try
                Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT AdapterTypeId,NetConnectionID,MACAddress FROM Win32_NetworkAdapter")
                For Each queryObj As ManagementObject In mc.Get()
                    ' Adapters whose AdapterTypeId is "3" or empty are skipped. Among the rest,
                    ' the first one with a non-empty connection name supplies the MAC address.
                    If Not (queryObj("AdapterTypeId") = "3" Or queryObj("AdapterTypeId") = "") Then
                        If queryObj("NetConnectionID") > "" Then
                            Return queryObj("MACAddress")
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Runs only when the first query throws. It uses the AdapterType text instead and
                ' takes the first adapter whose type is non-empty and does not contain "WAN".
                Try
                    Dim mc As New ManagementObjectSearcher("root\CIMV2", "SELECT AdapterType,MACAddress FROM Win32_NetworkAdapter")
                    For Each queryObj As ManagementObject In mc.Get()
                        Dim AdapterType As String = ""
                        AdapterType = queryObj("AdapterType")
                        ' A null AdapterType becomes an empty string so that IndexOf below is not
                        ' called on Nothing.
                        If AdapterType = Nothing Then
                            AdapterType = String.Empty
                        End If
                        If AdapterType.IndexOf("WAN") < 0 And AdapterType > "" Then
                            Return queryObj("MACAddress")
                        End If
                    Next
                Catch ex2 As Exception

                End Try
            End Try
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property Domain() As String
        Get
            Try
                Dim d As String = System.Environment.UserDomainName
                ' Cuts at the first backslash, so "CORP\x" becomes "CORP". A name without a
                ' backslash is returned whole.
                If d.IndexOf("\") >= 0 Then
                    d = d.Substring(0, d.IndexOf("\"))
                End If
                Return d
            Catch ex As Exception

            End Try
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Declared Overloads rather than Overrides, so a call through an Object reference gets the
    ''' base ToString. Each call runs every query again. SystemDrive and WindowsIdentifyingNumber
    ''' are left out, and the last line has no trailing CrLf.
    ''' </summary>
    Public Overloads Function ToString() As String
        Dim s As String = ""
        s &= "Domain= " & Domain & ControlChars.CrLf
        s &= "MainBoard= " & MainBoard & ControlChars.CrLf
        s &= "BiosId= " & BiosId & ControlChars.CrLf
        s &= "ProcessorId= " & ProcessorId & ControlChars.CrLf
        s &= "BootDiskId= " & BootDiskId & ControlChars.CrLf
        s &= "MACAddress= " & MACAddress & ControlChars.CrLf
        s &= "WindowsSerialNumber= " & WindowsSerialNumber & ControlChars.CrLf
        s &= "WindowsInstallDate= " & WindowsInstallDate
        Return s
    End Function
End Class
