' Dialog that wraps one MailDefaultTextEditor to edit a single mail default text. Callers run
' Fill, then SetData, show the form, and on an OK result call GetData to copy the edits back. OK
' starts disabled after SetData and is re-enabled on each change only when the entry is valid and
' differs from what was loaded.
Namespace Control.Net
Public Class MailTextForm
    ''' <summary>
    ''' Makes the Activated handler move focus into the editor only on the first activation.
    ''' </summary>
    Dim Done As Boolean

    Public Sub Fill()
        Text = [To].Language("Email Text", "Testo Email", "Default Email text")
        bCancel.Text = cc.My.Texts.Cancel
        Icon = Global.cc.NorlaRix.My.Resources.Resources.PreferencesIcon
        MailDefaultTextEditor1.Fill()
        LayoutName = MailDefaultTextEditor1.Context.Name
    End Sub

    Public ReadOnly Property Context As WordMailEditorContext
        Get
            Return MailDefaultTextEditor1.Context
        End Get
    End Property

    Public Sub Clear()
        MailDefaultTextEditor1.Clear()
    End Sub

    Public Sub SetData(Value As NorlaRix.Net.MailDefaultText)
        MailDefaultTextEditor1.Focus()
        MailDefaultTextEditor1.SetData(Value)
        bOk.Enabled = False
    End Sub

    Public Sub GetData(Value As NorlaRix.Net.MailDefaultText)
        MailDefaultTextEditor1.GetData(Value)
    End Sub

    Public Sub Quit()
        MailDefaultTextEditor1.Quit()
        Me.Dispose()
    End Sub

    Private Sub bCancel_Click(sender As Object, e As EventArgs) Handles bCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub bOk_Click(sender As Object, e As EventArgs) Handles bOk.Click
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub MailDefaultTextEditor1_AfterChange(Sender As Object, e As EventArgs) Handles MailDefaultTextEditor1.AfterChange
        ' Example: a name changed from "Offer" to "Offer2" enables OK; clearing it to "" disables
        ' OK; reverting to "Offer" with the texts unchanged disables OK again.
        bOk.Enabled = MailDefaultTextEditor1.Validate AndAlso MailDefaultTextEditor1.IsChanged
    End Sub

    Private Sub MailTextForm_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not Done Then MailDefaultTextEditor1.Focus() : Done = True
    End Sub

    Private Sub MailTextForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Activates the form once it is visible, so the Activated handler can give the editor its
        ' first focus.
        Activate()
    End Sub


End Class
End Namespace
