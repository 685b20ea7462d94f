Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Scheduler
''' <summary>
''' The scheduler's settings (mail server, sender, login, web service), kept in the main box that
''' SchedulingMaster.Settings reads. OK saves the box.
''' </summary>
Friend Class SettingsDialog
    Inherits System.Windows.Forms.Form

    Private Box As DataBox
    Private Fields As New Dictionary(Of String, TextBox)

    Public Function Fill(ByVal Master As SchedulingMaster, ByVal MainBox As DataBox) As DialogResult
        Dim a As TextBox
        Dim Top As Integer = 12

        Box = MainBox
        Text = SchedulingMaster.Texts.Language("Tasks").Get("Settings", "Settings")
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        For Each Key As String In New String() {"SMTP", "SenderAddress", "UserId", "Password", "WebService"}
            Controls.Add(New Label With {.Text = Key, .Left = 12, .Top = Top + 3, .Width = 100})
            a = New TextBox With {.Name = Key, .Left = 116, .Top = Top, .Width = 260}
            a.UseSystemPasswordChar = Key = "Password"
            If Key = "UserId" OrElse Key = "Password" Then
                a.Text = Box.CryptedValue(Key, New Guid("{00000000-0000-0000-0000-000000000000}").ToString)
            Else
                a.Text = Box.TextValue(Key)
            End If
            Fields(Key) = a
            Controls.Add(a)
            Top += 28
        Next
        Dim bOk As New Button With {.Text = "OK", .DialogResult = Windows.Forms.DialogResult.OK, .Left = 220, .Top = Top + 8}
        Dim bCancel As New Button With {.Text = "Cancel", .DialogResult = Windows.Forms.DialogResult.Cancel, .Left = 301, .Top = Top + 8}
        Controls.Add(bOk) : Controls.Add(bCancel)
        AcceptButton = bOk : CancelButton = bCancel
        ClientSize = New Size(390, Top + 44)
        Fill = ShowDialog()
        If Fill = Windows.Forms.DialogResult.OK Then
            For Each Key As String In Fields.Keys
                If Key = "UserId" OrElse Key = "Password" Then
                    Box.CryptedValue(Key, New Guid("{00000000-0000-0000-0000-000000000000}").ToString) = Fields(Key).Text
                Else
                    Box.TextValue(Key) = Fields(Key).Text
                End If
            Next
            Box.SaveToFile()
        End If
    End Function
End Class
End Namespace
