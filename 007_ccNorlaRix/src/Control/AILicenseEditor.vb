Imports DevComponents.DotNetBar

Namespace Control
''' <summary>
''' The licence entry of the profile selector: the installation's licence code and the licence
''' state from the last check; Check asks the licence server again, Close (AfterClick) folds it.
''' </summary>
Public Class AILicenseEditor
    Inherits UserControl

    Public Shared DefaultText As String = [To].Language("Lizenz", "Licenza", "License")

    Private WithEvents Context As AITextControlContext
    Friend ReadOnly lbText As New LabelX With {.Dock = DockStyle.Fill, .WordWrap = True, .PaddingLeft = 6}
    Friend WithEvents bCheck As New DCButtonX With {.Dock = DockStyle.Right, .Width = 110}
    Friend WithEvents bClose As New DCButtonX With {.Dock = DockStyle.Right, .Width = 80}

    Public Event AfterClick(sender As Object, e As EventArgs)

    Public Sub New()
        Controls.Add(lbText)
        Controls.Add(bCheck)
        Controls.Add(bClose)
        Height = 64
    End Sub

    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context
        bCheck.Text = [To].Language("Prüfen", "Verificare", "Check")
        bClose.Text = cc.My.Texts.Close
        SetText()
    End Sub

    Private Sub SetText()
        With Context.AILicense
            lbText.Text = [To].Language("Lizenzcode: ", "Codice di licenza: ", "License code: ") & .BaseCode & "<br/>" & .Base.GetLicenseText()
        End With
    End Sub

    Public Sub Quit()
        Context = Nothing
        Dispose()
    End Sub

    Private Sub bCheck_Click(sender As Object, e As EventArgs) Handles bCheck.Click
        Context.AILicense.CheckBase()
    End Sub

    Private Sub Context_AfterBaseCheck(sender As Object, e As EventArgs) Handles Context.AfterBaseCheck
        SetText()
    End Sub

    Private Sub bClose_Click(sender As Object, e As EventArgs) Handles bClose.Click
        RaiseEvent AfterClick(Me, e)
    End Sub
End Class
End Namespace
