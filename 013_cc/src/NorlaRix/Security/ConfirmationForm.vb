' Modal dialog that shows a confirmation code and enables OK only once the user types it back.
' Fill must run before the form is shown, because the OK handler writes the result into the Args
' object it stores. Only ImageType Warning swaps the image; other types leave ImageLabel as it is.
Option Compare Text
Namespace NorlaRix.Security

    Partial Friend Class ConfirmationForm

        Private Args As ConfirmationFormArgs

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Sub Fill(Args As ConfirmationFormArgs)
            Me.Args = Args
            Me.Text = Args.FormText
            If Args.ImageType = ConfirmationFormArgs.ImageTypes.Warning Then
                Me.ImageLabel.Image = My.Resources.sign_warning48si
            End If
            lbDescription.Text = Args.Description
            lbCode.Text = Args.ConfirmationText
            txRequest.Text = Args.ConfirmationCode

            bCancel.Text = [To].Language("Schließen", "Chiudi", "Close")
        End Sub

        Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles bOk.Click
            DialogResult = Windows.Forms.DialogResult.OK
            ' This flag is the only route by which Confirm can report success; Cancel or closing
            ' the window leaves it False.
            Args.mIsConfirmed = True
            Close()
        End Sub

        Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles bCancel.Click
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End Sub

        Private Sub ConfirmationForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
            Activate()
            txCode.Focus()
        End Sub

        Private Sub txCode_TextChanged(sender As Object, e As EventArgs) Handles txCode.TextChanged
            ' Comparison ignores case, so typing the code in lowercase also enables OK.
            bOk.Enabled = txCode.Text.ToLower = txRequest.Text.ToLower

        End Sub
    End Class
End Namespace
