Namespace Control
''' <summary>
''' The developer's entry of a customer's payment: licence code ("1.." codes only), date, amount,
''' cancellation; Send reports it to the licence server, then (or with Close) AfterClick folds it.
''' </summary>
Public Class MAPaymentEditor
    Inherits UserControl

    Public Shared DefaultText As String = [To].Language("Erhalten", "Ricevuto", "Receive")

    Private Context As AITextControlContext
    Friend ReadOnly txLicenseCode As New TextControl With {.Dock = DockStyle.Top, .LabelWidth = 110}
    Friend ReadOnly txDate As New TextControl With {.Dock = DockStyle.Top, .LabelWidth = 110}
    Friend ReadOnly txAmount As New TextControl With {.Dock = DockStyle.Top, .LabelWidth = 110, .AllowedChars = "0123456789.,-"}
    Friend ReadOnly cbStorno As New CheckBox With {.Dock = DockStyle.Top}
    Friend WithEvents bSend As New DCButtonX With {.Dock = DockStyle.Bottom, .Height = 26}

    Public Event AfterClick(sender As Object, e As EventArgs)

    Public Sub New()
        For Each c As System.Windows.Forms.Control In New System.Windows.Forms.Control() {bSend, cbStorno, txAmount, txDate, txLicenseCode}
            Controls.Add(c)
        Next
        Height = 110
    End Sub

    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context
        txLicenseCode.LabelText = [To].Language("Lizenzcode", "Codice di licenza", "License code")
        txDate.LabelText = [To].Language("Datum", "Data", "Date")
        txDate.Value = Today.ToShortDateString
        txAmount.LabelText = [To].Language("Betrag", "Importo", "Amount")
        cbStorno.Text = [To].Language("Storno", "Storno", "Cancellation")
        bSend.Text = [To].Language("Senden", "Invia", "Send")
    End Sub

    Public Sub Quit()
        Dispose()
    End Sub

    Private Sub bSend_Click(sender As Object, e As EventArgs) Handles bSend.Click
        Dim PaymentDate As Date, Amount As Decimal
        If Not Date.TryParse(txDate.Value, PaymentDate) OrElse Not Decimal.TryParse(txAmount.Value, Amount) Then
            [Do].Msg([To].Language("Datum oder Betrag ist ungültig", "Data o importo non validi", "The date or the amount is not valid"))
            Return
        End If
        If Context.AILicense.SendMAPayment(txLicenseCode.Value.Trim, PaymentDate, Amount, cbStorno.Checked) Then
            txLicenseCode.Clear()
            txAmount.Clear()
            RaiseEvent AfterClick(Me, e)
        Else
            [Do].Msg([To].Language("Die Zahlung wurde nicht übermittelt", "Il pagamento non è stato trasmesso", "The payment was not sent"))
        End If
    End Sub
End Class
End Namespace
