' STAND-IN (stubs/): Windows' ServiceController, which Mono doesn't implement (Status throws).
' Written for NorlaRix.Remoting (012): it sits in the namespace cc.NorlaRix.Remoting, so the code
' there that imports System.ServiceProcess finds it first and needs no change.
' A service is "installed" when HKLM\SYSTEM\CurrentControlSet\Services\<name> holds its ImagePath
' (Mono's registry emulation), as on Windows: the program's .exe and its arguments. It runs under
' mono-service with the lock file /tmp/<name>.lock, which holds its pid; Stop sends it SIGTERM.
Imports System.IO
Imports System.ServiceProcess

Namespace cc.NorlaRix.Remoting

  Public Class ServiceController
    Inherits System.ComponentModel.Component

    Public ReadOnly Property ServiceName As String
    Public ReadOnly Property MachineName As String = "."

    Public Sub New(ByVal Name As String)
      ServiceName = Name
    End Sub

    ''' <summary>The registry key of installed services.</summary>
    Public Const ServicesKey As String = "SYSTEM\CurrentControlSet\Services"

    Private ReadOnly Property ImagePath As String
      Get
        Using Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(ServicesKey & "\" & ServiceName)
          If Key Is Nothing Then Return Nothing
          Return CStr(Key.GetValue("ImagePath"))
        End Using
      End Get
    End Property

    Public ReadOnly Property LockFile As String
      Get
        Return Path.Combine(Path.GetTempPath(), ServiceName & ".lock")
      End Get
    End Property

    Private Function Pid() As Integer
      Try
        If File.Exists(LockFile) Then
          Dim Id As Integer = CInt(Val(File.ReadAllText(LockFile).Trim))
          If Id > 0 AndAlso Directory.Exists("/proc/" & Id) Then Return Id
        End If
      Catch ex As Exception
      End Try
      Return 0
    End Function

    ''' <summary>Status is read afresh each time, so there is nothing cached to refresh.</summary>
    Public Sub Refresh()
    End Sub

    Public ReadOnly Property Status As ServiceControllerStatus
      Get
        If String.IsNullOrEmpty(ImagePath) Then
          Throw New InvalidOperationException("Service " & ServiceName & " was not found on computer '" & MachineName & "'.")
        End If
        Return If(Pid() > 0, ServiceControllerStatus.Running, ServiceControllerStatus.Stopped)
      End Get
    End Property

    Public Sub Start()
      If Status = ServiceControllerStatus.Running Then
        Throw New InvalidOperationException("An instance of the service is already running.")
      End If
      Dim Image As String = ImagePath.Trim
      Dim Dir As String = Path.GetDirectoryName(Image.Split(" "c)(0))
      Using P = Process.Start(New ProcessStartInfo("mono-service", "-l:" & LockFile & " -d:" & Dir & " " & Image) With {.UseShellExecute = False})
        P.WaitForExit()
      End Using
    End Sub

    Public Sub [Stop]()
      Dim Id As Integer = Pid()
      If Id = 0 Then Throw New InvalidOperationException("The service " & ServiceName & " has not been started.")
      Using P = Process.Start(New ProcessStartInfo("kill", "-TERM " & Id) With {.UseShellExecute = False})
        P.WaitForExit()
      End Using
    End Sub

    Public Sub WaitForStatus(ByVal Desired As ServiceControllerStatus, ByVal TimeOut As TimeSpan)
      Dim Limit As Date = Now + TimeOut
      Do Until Status = Desired
        If Now > Limit Then Throw New System.ServiceProcess.TimeoutException("Time out has expired and the operation has not been completed.")
        Threading.Thread.Sleep(200)
      Loop
    End Sub

  End Class
End Namespace
