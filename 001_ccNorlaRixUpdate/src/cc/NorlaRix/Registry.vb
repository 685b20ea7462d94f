Imports Microsoft.Win32

Namespace cc.NorlaRix
''' <summary>
''' Helper class for registry access
''' </summary>
Public Class Registry

    ''' <value>
    ''' Holds the last occured exception.
    ''' </value>
    Public Shared LastEx As Exception

    Enum MainKeys
        CurrentUser
        ClassesRoot
        CurrentConfig
        DynData
        LocalMachine
        PerformanceData
        Users
    End Enum

    ''' <summary>
    ''' Unknown enum values fall back to CurrentUser.
    ''' </summary>
    Public Shared Function MainKeyOf(Id As MainKeys) As RegistryKey
        Select Case Id
            Case MainKeys.CurrentUser : Return Microsoft.Win32.Registry.CurrentUser
            Case MainKeys.LocalMachine : Return Microsoft.Win32.Registry.LocalMachine
            Case MainKeys.ClassesRoot : Return Microsoft.Win32.Registry.ClassesRoot
            Case MainKeys.CurrentConfig : Return Microsoft.Win32.Registry.CurrentConfig
            Case MainKeys.DynData : Return Microsoft.Win32.Registry.DynData
            Case MainKeys.PerformanceData : Return Microsoft.Win32.Registry.PerformanceData
            Case MainKeys.Users : Return Microsoft.Win32.Registry.Users
            Case Else : Return Microsoft.Win32.Registry.CurrentUser
        End Select
    End Function

    ''' <summary>
    ''' Returns the specified registry SubKey or Nothing on error/non existing.
    ''' </summary>
    Public Shared Function Key(MainKeyId As MainKeys, Path As String) As RegistryKey
        Try
            Dim MainKey = MainKeyOf(MainKeyId)
            ' OpenSubKey opens read-only and returns Nothing for a missing path; the caller owns
            ' the returned key and should close it.
            Return MainKey.OpenSubKey(Path)
        Catch ex As Exception
            ' LastEx is only assigned on failure and never cleared here, so it may hold an earlier
            ' call's exception.
            LastEx = ex
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the registry content or Default on error or non existing.
    ''' </summary>
    Public Shared Function [Get](Path As String, Id As String, [Default] As String) As String
        Return [Get](MainKeys.CurrentUser, Path, Id, [Default])
    End Function

    Public Shared Function [Get](MainKeyId As MainKeys, Path As String, Id As String, [Default] As String) As String
        Try
            Dim MainKey = MainKeyOf(MainKeyId)
            Using Key As RegistryKey = MainKey.OpenSubKey(Path)
                If Key IsNot Nothing Then
                    ' GetValue returns Default for a missing value; CStr turns a DWORD 5 into "5",
                    ' while a binary value throws and is caught, giving Default.
                    Return CStr(Key.GetValue(Id, [Default]))
                End If
            End Using
        Catch ex As Exception
            LastEx = ex
        End Try
        Return [Default]
    End Function

    ''' <summary>
    ''' Sets the registry content and returns True or False on error.
    ''' </summary>
    Public Shared Function [Set](Path As String, Id As String, Value As String) As Boolean
        Dim EmptyMainKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser ' To avoid Wrning=No assignment to MainKey... 
        Return [Set](MainKeys.CurrentUser, Path, Id, Value)
    End Function

    Public Shared Function [Set](MainKeyId As MainKeys, Path As String, Id As String, Value As String) As Boolean
        Try
            Dim MainKey = MainKeyOf(MainKeyId)
            ' CreateSubKey creates missing path levels and opens the key writable; a String value
            ' is stored as REG_SZ.
            Dim Key = MainKey.CreateSubKey(Path)
            Key.SetValue(Id, Value)
            Key.Close()
            Return True
        Catch ex As Exception
            ' Leaving the function here returns False, the Boolean default.
            LastEx = ex
        End Try
    End Function


    ''' <summary>
    ''' Deletes the registry content and returns False on error.
    ''' </summary>
    Public Function Delete(Path As String, Id As String) As Boolean
        Dim EmptyMainKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser ' To avoid Wrning=No assignment to MainKey... 
        Return Delete(MainKeys.CurrentUser, Path, Id)
    End Function

    Public Shared Function Delete(MainKeyId As MainKeys, Path As String, Id As String) As Boolean
        Try
            Dim MainKey = MainKeyOf(MainKeyId)
            Dim Key = MainKey.OpenSubKey(Path, True)
            If Not IsNothing(Key) Then
                ' False means a missing value raises no error, so True is returned whether or not
                ' the value existed.
                Key.DeleteValue(Id, False)
                Key.Close()
                Return True
            End If
        Catch ex As Exception
            LastEx = ex
        End Try
    End Function


    ''' <summary>
    ''' Deletes the registry Tree and returns False on error.
    ''' </summary>
    Public Shared Function DeleteTree(Path As String) As Boolean
        Dim EmptyMainKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser ' To avoid Wrning=No assignment to MainKey... 
        Return DeleteTree(MainKeys.CurrentUser, Path)
    End Function

    Public Shared Function DeleteTree(MainKeyId As MainKeys, Path As String) As Boolean
        Try
            Dim MainKey = MainKeyOf(MainKeyId)
            ' Throws if Path does not exist, so a missing tree returns False.
            MainKey.DeleteSubKeyTree(Path)
            MainKey.Close()
            Return True
        Catch ex As Exception
            LastEx = ex
        End Try
    End Function

End Class
End Namespace
