Imports DevComponents.DotNetBar

Namespace Control
''' <summary>
''' The payment entry of the profile selector: the licence code that a payment names, so that the
''' licence server can enable it; Close (AfterClick) folds it.
''' </summary>
Public Class AIPaymentEditor
    Inherits UserControl

    Public Shared DefaultText As String = [To].Language("Zahlung", "Pagamento", "Payment")

    Private Context As AITextControlContext
    Friend ReadOnly lbText As New LabelX With {.Dock = DockStyle.Fill, .WordWrap = True, .PaddingLeft = 6}
    Friend WithEvents bClose As New DCButtonX With {.Dock = DockStyle.Right, .Width = 80}

    Public Event AfterClick(sender As Object, e As EventArgs)

    Public Sub New()
        Controls.Add(lbText)
        Controls.Add(bClose)
        Height = 64
    End Sub

    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context
        bClose.Text = cc.My.Texts.Close
        lbText.Text = [To].Language("Gib bei der Zahlung den Lizenzcode an: ", "Indica nel pagamento il codice di licenza: ", "State the license code with the payment: ") & "<b>" & Context.AILicense.BaseCode & "</b>"
    End Sub

    Public Sub Quit()
        Dispose()
    End Sub

    Private Sub bClose_Click(sender As Object, e As EventArgs) Handles bClose.Click
        RaiseEvent AfterClick(Me, e)
    End Sub
End Class
End Namespace
