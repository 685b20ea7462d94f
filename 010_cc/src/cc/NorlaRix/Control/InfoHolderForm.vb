' Modal info dialog: Fill sets the default caption and close label, SetData replaces the caption
' with any non-empty title and shows the text, and Quit disposes it.
Imports System.Windows.Forms
Imports System.Windows.Forms.Form
Namespace cc.NorlaRix.Control
Public Class InfoHolderForm
    Inherits Form

    Public Sub Fill()
        Me.Text = cc.To.Language("Information", "Informazione", "Information")
        bClose.Text = cc.My.Texts.Close
        Me.LayoutName = Me.Name
    End Sub

    Public Sub SetData(ByVal Titel As String, ByVal Text As String)
        If Titel > "" Then Me.Text = Titel
        txText.Text = Text

    End Sub

    Public Sub Quit()
        MyBase.Dispose()
    End Sub

End Class
End Namespace
