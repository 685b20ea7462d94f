Namespace Text
''' <summary>
''' The find and replace box of the rich-text editor. Its buttons send the Find (with the text
''' to find), FindNext and Replace (with the new text) commands, as a menu does.
''' </summary>
Public Class RichTextFind
    Inherits System.Windows.Forms.Form

    Public ParentFrm As System.Windows.Forms.Form
    Friend WithEvents txFind As New System.Windows.Forms.TextBox With {.Location = New Point(100, 10), .Width = 200}
    Friend WithEvents txReplace As New System.Windows.Forms.TextBox With {.Location = New Point(100, 40), .Width = 200}
    Friend WithEvents bFind As New System.Windows.Forms.Button With {.Location = New Point(310, 8), .Width = 90}
    Friend WithEvents bFindNext As New System.Windows.Forms.Button With {.Location = New Point(310, 38), .Width = 90}
    Friend WithEvents bReplace As New System.Windows.Forms.Button With {.Location = New Point(310, 68), .Width = 90}

    Public Event BeforeCommand(ByVal sender As Object, ByVal e As RichTextMenuBeforeEventArgs)
    Public Event AfterCommand(ByVal sender As Object, ByVal e As RichTextMenuEventArgs)

    Public Sub New()
        Text = cc.My.Texts.Find
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        ClientSize = New Size(410, 100)
        ShowInTaskbar = False
        bFind.Text = cc.My.Texts.Find
        bFindNext.Text = [To].Language("Weitersuchen", "Trova successivo", "Find next")
        bReplace.Text = [To].Language("Ersetzen", "Sostituisci", "Replace")
        Controls.AddRange({New System.Windows.Forms.Label With {.Text = cc.My.Texts.Find, .Location = New Point(10, 13)}, txFind,
                           New System.Windows.Forms.Label With {.Text = bReplace.Text, .Location = New Point(10, 43)}, txReplace,
                           bFind, bFindNext, bReplace})
        AcceptButton = bFind
    End Sub

    ''' <summary>
    ''' Shows the box beside its parent form with the last text looked for.
    ''' </summary>
    Public Sub ShowFind(ByVal Text As String)
        txFind.Text = Text
        If Not Visible Then Show(ParentFrm)
        Activate()
    End Sub

    Private Sub DoCommand(ByVal Command As CommandIds, ByVal Data As Object)
        Dim e As New RichTextMenuBeforeEventArgs(Command, Data)
        RaiseEvent BeforeCommand(Me, e)
        If Not e.Cancel Then RaiseEvent AfterCommand(Me, e)
    End Sub

    Private Sub bFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bFind.Click
        If txFind.Text > "" Then DoCommand(CommandIds.CmdFind, txFind.Text)
    End Sub

    Private Sub bFindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bFindNext.Click
        DoCommand(CommandIds.CmdFindNext, Nothing)
    End Sub

    Private Sub bReplace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bReplace.Click
        DoCommand(CommandIds.CmdReplace, txReplace.Text)
    End Sub

    ''' <summary>
    ''' Closing only hides the box, so the editor can show it again.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
End Namespace
