Option Compare Text

Namespace NorlaRix
''' <summary>
''' Shared helpers over the Windows registry. Failures are caught and stored in LastEx, and callers
''' see Nothing, the default value or False.
''' </summary>
Public Class Registry

    Public Enum MainKeys
        CurrentUser
        ClassesRoot
        CurrentConfig
        DynData
        LocalMachine
        PerformanceData
        Users
    End Enum

    ''' <summary>
    ''' Holds the last caught exception of any call. A later success does not clear it, and all
    ''' threads share it.
    ''' </summary>
    Public Shared LastEx As Exception

    Public Shared Function MainKeyOf(ByVal Id As MainKeys) As Microsoft.Win32.RegistryKey
        Dim Key As Microsoft.Win32.RegistryKey
        Select Case Id
            Case MainKeys.CurrentUser
                Key = Microsoft.Win32.Registry.CurrentUser
            Case MainKeys.LocalMachine
                Key = Microsoft.Win32.Registry.LocalMachine
            Case MainKeys.ClassesRoot
                Key = Microsoft.Win32.Registry.ClassesRoot
            Case MainKeys.CurrentConfig
                Key = Microsoft.Win32.Registry.CurrentConfig
            Case MainKeys.DynData
                Key = Microsoft.Win32.Registry.DynData
            Case MainKeys.PerformanceData
                Key = Microsoft.Win32.Registry.PerformanceData
            Case MainKeys.Users
                Key = Microsoft.Win32.Registry.Users
            Case Else
                ' A value outside the enumeration falls back to CurrentUser.
                Key = Microsoft.Win32.Registry.CurrentUser
        End Select
        Return Key
    End Function

    ''' <summary>
    '''    Opens registry key path subkey
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <remarks></remarks>
    Public Shared Function [Key](ByVal MainKeyId As MainKeys, ByVal Path As String) As Microsoft.Win32.RegistryKey
        Try
            ' OpenSubKey opens the key read-only and gives Nothing when it is missing. The caller
            ' must close the returned key.
            Return MainKeyOf(MainKeyId).OpenSubKey(Path)
        Catch ex As Exception
            LastEx = ex
        End Try
        Return Nothing
    End Function

    ''' <summary>
    '''   Get value from registry
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    '''<param name="Id">Name of id</param>
    ''' <remarks></remarks>
    Public Shared Function [Get](ByVal Path As String, ByVal Id As String) As String
        Return [Get](Path, Id, "")
    End Function

    ''' <summary>
    '''   Get value from registry
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <param name="Default">Default value</param>
    ''' <remarks></remarks>
    Public Shared Function [Get](ByVal Path As String, ByVal Id As String, ByVal [Default] As String) As String
        Return [Get](MainKeys.CurrentUser, Path, Id, [Default])
    End Function

    ''' <summary>
    '''   Get value from registry
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <param name="Default">Default value</param>
    ''' <remarks></remarks>
    Public Shared Function [Get](ByVal Path As String, ByVal Id As String, ByVal [Default] As Cc.NorlaRix.Data.Bag) As Cc.NorlaRix.Data.Bag
        Return [Get](MainKeys.CurrentUser, Path, Id, [Default])
    End Function

    ''' <summary>
    '''   Get form position from registry
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <param name="Form">Form to show position</param>
    ''' <param name="Default">Default value</param>
    ''' <remarks></remarks>
    Public Shared Function [Get](ByVal Path As String, ByVal Id As String, ByVal Form As Form, ByVal [Default] As Cc.NorlaRix.Data.Bag) As Boolean
        Return [Get](MainKeys.CurrentUser, Path, Id, Form, [Default])
    End Function

    ''' <summary>
    '''   Get value from registry
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <remarks></remarks>
    Public Shared Function [Get](ByVal MainKeyId As MainKeys, ByVal Path As String, ByVal Id As String) As String
        Return [Get](MainKeyId, Path, Id, "")
    End Function


    ''' <summary>
    '''   Get value in registry
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <returns>Value as string, default if unknown</returns>
    ''' <remarks></remarks>
    Public Shared Function [Get](ByVal MainKeyId As MainKeys, ByVal Path As String, ByVal Id As String, ByVal [Default] As String) As String
        Try

            ' OpenSubKey takes a path relative to the root key, so a leading backslash is removed.
            If Path.StartsWith("\") Then Path = Path.Substring(1)

            Dim MainKey As Microsoft.Win32.RegistryKey = MainKeyOf(MainKeyId)
            Dim Key As Microsoft.Win32.RegistryKey = MainKey.OpenSubKey(Path)
            ' A missing key is created through GetKey, so a read can leave an empty key behind.
            If Key Is Nothing Then
                Path = MainKey.Name & "\" & Path
                Key = GetKey(Path)
            End If

            If (Key IsNot Nothing) Then
                ' Values that are not strings, such as DWORD values, are converted to string on
                ' assignment.
                [Get] = Key.GetValue(Id, [Default])
                ' A stored empty string is treated as missing, which is how Clear marks a value as
                ' removed.
                If [Get] = "" Then
                    [Get] = [Default]
                End If
                Key.Close()

                Return [Get]
            End If
        Catch ex As Exception
            LastEx = ex
        End Try

        Return [Default]
    End Function

    ''' <summary>
    '''   Get value in registry
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <returns>Value as Bag, Default if unknown</returns>
    ''' <remarks></remarks>
    Public Shared Function [Get](ByVal MainKeyId As MainKeys, ByVal Path As String, ByVal Id As String, ByVal [Default] As Cc.NorlaRix.Data.Bag) As Cc.NorlaRix.Data.Bag
        Dim Value As String = [Get](MainKeyId, Path, Id, String.Empty)
        ' With Default Nothing, an empty value still yields a new Bag built from "".
        If Value = "" AndAlso Not IsNothing([Default]) Then
            Return [Default]
        Else
            Return New Cc.NorlaRix.Data.Bag(Value)
        End If
    End Function

    ''' <summary>
    '''   Get value in registry
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <param name="Form">Form to show position</param>
    ''' <returns>Value = True, Default if unknown</returns>
    ''' <remarks></remarks>
    Public Shared Function [Get](ByVal MainKeyId As MainKeys, ByVal Path As String, ByVal Id As String, ByVal Form As Form, ByVal [Default] As Cc.NorlaRix.Data.Bag) As Boolean
        Dim [Value] As String = [Get](MainKeyId, Path, Id, String.Empty)

        ' True is returned only when a stored value was applied. With nothing stored and no
        ' Default, Windows picks the location.
        Dim UseDefaultValue As Boolean = ([Value] = "")
        If UseDefaultValue Then
            'If default is nothing then set WindowsDefaultLocation in screen location
            If IsNothing([Default]) Then
                Form.StartPosition = FormStartPosition.WindowsDefaultLocation
                Return False
            End If

            Form.StartPosition = FormStartPosition.Manual

            [Value] = [Default].ToString
        End If

        ' get bag
        Dim Bag1 As New Cc.NorlaRix.Data.Bag([Value])

        With Form
            Dim Width As Integer = Bag1.IntegerValue("Width")
            Dim Height As Integer = Bag1.IntegerValue("Height")
            ' A zero Width or Height leaves the form as it is, and the stored Left and Top are
            ' then ignored.
            If ((Not Width = 0) AndAlso (Not Height = 0)) Then
                Dim Left As Integer = Bag1.IntegerValue("Left")
                Dim Top As Integer = Bag1.IntegerValue("Top")

                'Window must be visible
                If Top >= -12 OrElse Left >= -12 Then
                    .StartPosition = FormStartPosition.Manual
                    .Location = New Point(Left, Top)
                    ' Size and window state are restored only for sizable borders, so fixed-size
                    ' forms keep their designed size.
                    If .FormBorderStyle = FormBorderStyle.Sizable OrElse .FormBorderStyle = FormBorderStyle.SizableToolWindow Then
                        .Size = New Size(Bag1.IntegerValue("Width"), Bag1.IntegerValue("Height"))
                        .WindowState = CType(Bag1.IntegerValue("WindowState"), FormWindowState)
                    End If
                Else
                    .WindowState = FormWindowState.Normal
                    Return False
                End If
            End If
        End With

        Return Not UseDefaultValue
    End Function

    ''' <summary>
    '''   Set value in registry
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <param name="Id"></param>
    ''' <param name="Value"></param>
    ''' <remarks></remarks>
    Public Shared Function [Set](ByVal Path As String, ByVal Id As String, ByVal [Value] As String) As Boolean
        Return [Set](MainKeys.CurrentUser, Path, Id, [Value])
    End Function

    ''' <summary>
    '''   Set value in registry
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <param name="Id"></param>
    ''' <param name="Value"></param>
    ''' <param name="ValueKind">Kind of value</param>
    ''' <remarks></remarks>
    Public Shared Function [Set](ByVal Path As String, ByVal Id As String, ByVal [Value] As Object, ByVal ValueKind As Microsoft.Win32.RegistryValueKind) As Boolean
        Dim MainKeyId As MainKeys = MainKeys.CurrentUser
        Try
            ' Always writes under CurrentUser. CreateSubKey opens the key writable and creates it
            ' if missing. On failure the function returns False, the default of Boolean.
            Dim Key As Microsoft.Win32.RegistryKey = MainKeyOf(MainKeyId).CreateSubKey(Path)
            Key.SetValue(Id, [Value], ValueKind)
            Key.Close()
            Return True
        Catch ex As Exception
            LastEx = ex
        End Try
    End Function


    ''' <summary>
    '''    Returns registry key in user main key, created if missing
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetKey(ByVal Path As String) As Microsoft.Win32.RegistryKey
        Return GetKey(CC.NorlaRix.Registry.MainKeys.CurrentUser, Path)
    End Function

    ''' <summary>
    '''    Returns registry key, created if missing
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetKey(ByVal MainKey As CC.NorlaRix.Registry.MainKeys, ByVal Path As String) As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the key writable and creates it if missing. The caller owns the
        ' returned key and must close it.
        Return MainKeyOf(MainKey).CreateSubKey(Path)
    End Function

    ''' <summary>
    '''   Set value in registry
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <param name="Value">Value to save (Bag)</param>
    ''' <remarks></remarks>
    Public Shared Function [Set](ByVal Path As String, ByVal Id As String, ByVal [Value] As Cc.NorlaRix.Data.Bag) As Boolean
        Return [Set](MainKeys.CurrentUser, Path, Id, [Value])
    End Function


    ''' <summary>
    '''   Set value in registry
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <param name="Value">Value to save</param>
    ''' <remarks></remarks>
    Public Shared Function [Set](ByVal Path As String, ByVal Id As String, ByVal Value As Form) As Boolean
        Return [Set](MainKeys.CurrentUser, Path, Id, Value)
    End Function

    ''' <summary>
    '''   Set value in registry
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <param name="Value">Value to save</param>
    ''' <remarks></remarks>
    Public Shared Function [Set](ByVal MainKeyId As MainKeys, ByVal Path As String, ByVal Id As String, ByVal [Value] As String) As Boolean
        Try
            Dim Key As Microsoft.Win32.RegistryKey = MainKeyOf(MainKeyId).CreateSubKey(Path)
            ' SetValue without a kind stores a string as a string value.
            Key.SetValue(Id, [Value])
            Key.Close()
            Return True
        Catch ex As Exception
            LastEx = ex
        End Try
    End Function


    ''' <summary>
    '''   Set value in registry
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <param name="Value">Value to save (Bag)</param>
    ''' <remarks></remarks>
    Public Shared Function [Set](ByVal MainKeyId As MainKeys, ByVal Path As String, ByVal Id As String, ByVal [Value] As Cc.NorlaRix.Data.Bag) As Boolean
        Return [Set](MainKeyId, Path, Id, [Value].ToString)
    End Function


    ''' <summary>
    '''   Set value in registry
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <param name="Form">Value to save (Form)</param>
    ''' <remarks></remarks>
    Public Shared Function [Set](ByVal MainKeyId As MainKeys, ByVal Path As String, ByVal Id As String, ByVal Form As Form) As Boolean
        ' The existing entry is loaded first. A maximized form writes only Left, Top and
        ' WindowState, so it keeps the Width and Height of its last normal size.
        Dim Value As Cc.NorlaRix.Data.Bag = [Get](MainKeyId, Path, Id, New Cc.NorlaRix.Data.Bag)
        ' Form position
        Dim Rectangle As Rectangle = Form.Bounds
        Dim WindowState As FormWindowState = Form.WindowState
        If WindowState = FormWindowState.Maximized Then
            With Value
                .IntegerValue("Left") = Rectangle.Left
                .IntegerValue("Top") = Rectangle.Top

                .IntegerValue("WindowState") = WindowState
            End With
        Else
            'Window must be visible
            If Rectangle.Left >= -12 OrElse Rectangle.Top >= -12 Then
                With Value
                    .IntegerValue("Left") = Rectangle.Left
                    .IntegerValue("Top") = Rectangle.Top
                    .IntegerValue("Width") = Rectangle.Width
                    .IntegerValue("Height") = Rectangle.Height
                    ' A minimized state is not stored, so the form reopens in the state that was
                    ' saved before.
                    If Not (WindowState = FormWindowState.Minimized) Then
                        .IntegerValue("WindowState") = WindowState
                    End If
                End With
            End If
        End If

        Return [Set](MainKeyId, Path, Id, Value)
    End Function

    ''' <summary>
    '''   Clear value in registry
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <remarks></remarks>
    Public Shared Sub [Clear](ByVal Path As String, ByVal Id As String)
        Dim Help As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Clear(MainKeys.CurrentUser, Path, Id)
    End Sub


    ''' <summary>
    '''   Clear value in registry
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <remarks></remarks>
    Public Shared Sub [Clear](ByVal MainKeyId As MainKeys, ByVal Path As String, ByVal Id As String)
        ' Writes "" rather than removing the value, and Get then returns the default. The
        ' preceding read can create the key.
        If [Get](MainKeyId, Path, Id) <> "" Then
            [Set](MainKeyId, Path, Id, "")
        End If
    End Sub


    ''' <summary>
    ''' Delete value in registry
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function [Delete](ByVal Path As String, ByVal Id As String) As Boolean
        Dim Help As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Return Delete(MainKeys.CurrentUser, Path, Id)
    End Function

    ''' <summary>
    ''' Delete value in registry
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <param name="Id">Name of id</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function [Delete](ByVal MainKeyId As MainKeys, ByVal Path As String, ByVal Id As String) As Boolean
        Try
            ' The key is created if missing. DeleteValue with False does not throw when the value
            ' is absent, so True is returned even when nothing was deleted.
            Dim Key As Microsoft.Win32.RegistryKey = MainKeyOf(MainKeyId).CreateSubKey(Path)
            If Not IsNothing(Key) Then
                Key.DeleteValue(Id, False)
                Key.Close()
                Return True
            End If
        Catch ex As Exception
            LastEx = ex
        End Try
    End Function

    ''' <summary>
    ''' Delete a registry tree
    ''' </summary>
    ''' <param name="Path">Path is a subkey</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function [DeleteTree](ByVal Path As String) As Boolean
        Dim Help As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Return DeleteTree(MainKeys.CurrentUser, Path)
    End Function


    ''' <summary>
    ''' Delete a registry tree
    ''' </summary>
    ''' <param name="Path">Path is not a subkey</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function [DeleteTree](ByVal MainKeyId As MainKeys, ByVal Path As String) As Boolean
        Try
            With MainKeyOf(MainKeyId)
                ' DeleteSubKeyTree throws when the path does not exist, which is caught and gives
                ' False.
                .DeleteSubKeyTree(Path)
                .Close()
            End With
            Return True
        Catch ex As Exception
            LastEx = ex
        End Try
    End Function

End Class
End Namespace
