''' <summary>
''' Map string keys to controls for lookup by name; AddControl replaces an existing key instead of
''' throwing, and GetControl returns Nothing for an unknown key.
''' </summary>
Public Class ControlsTag
    Public ReadOnly Controls As New System.Collections.Generic.Dictionary(Of String, Windows.Forms.Control)

    Public Sub AddControl(ByVal Key As String, ByVal Control As Windows.Forms.Control)
        If Controls.ContainsKey(Key) Then
            Controls.Remove(Key)
        End If
        Controls.Add(Key, Control)
    End Sub

    Function GetControl(ByVal Key As String) As Windows.Forms.Control
        If Controls.ContainsKey(Key) Then
            Return Controls.Item(Key)
        End If
        Return Nothing
    End Function
End Class
