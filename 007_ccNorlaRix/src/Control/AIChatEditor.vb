' Hosts a chat entries editor and a prompt-proposal editor that is created on first use, and
' switches between them with a compose button. Fill must run first: it binds the context, loads
' its chat entries, and takes txPrompt and bCompose from the entries editor so that their events
' reach this control. Choosing a proposal copies it into the chat prompt, strips a /h marker that
' asks for chat history, and submits it. The entries editor is detached in the constructor and
' reattached at the first paint, sized to the client area. Quit saves the context's chat entries
' and disposes the control.
Imports System.ComponentModel

Imports DevComponents.DotNetBar

Imports DevComponents.DotNetBar.Rendering

Imports cc.NorlaRix.AI

Namespace Control
Public Class AIChatEditor

    ''' <summary>
    ''' The entries editor is detached here and is only reattached by the Paint handler, which also
    ''' sizes it to fill the client area.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.AIChatEntrysEditor.Parent = Nothing
    End Sub

    Dim IsFilled As Boolean
    ''' <summary>
    ''' Order matters here: the entries editor is filled and loaded before txPrompt and bCompose are
    ''' taken from it. Assigning them to WithEvents fields attaches this control's handlers to those
    ''' controls.
    ''' </summary>
    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context

        Me.SuspendLayout()

        Me.AIChatEntrysEditor.Fill(Me.Context)

        SetData(Context.ChatEntrys)

        AIChatEntrysEditor.SetAIModel()

        Me.txPrompt = AIChatEntrysEditor.txPrompt
        Me.bCompose = AIChatEntrysEditor.bCompose

        EnableButtons()

        Me.IsFilled = True
        Me.ResumeLayout()
    End Sub

    Dim WithEvents Context As AITextControlContext

    Dim WithEvents txPrompt As TextBox

    ''' <summary>
    ''' True only while SetData runs, so chat entries added during loading do not trigger SetAIModel
    ''' in the AfterChatEntryAdd handler.
    ''' </summary>
    Dim OnSet As Boolean

    Dim AIChatEntrys As AIChatEntrys
    Public Sub SetData(AIChatEntrys As AIChatEntrys)
        Me.AIChatEntrys = AIChatEntrys
        Me.OnSet = True
        Me.SuspendLayout()

        AIChatEntrysEditor.SetData(AIChatEntrys)

        Me.ResumeLayout()
        Me.OnSet = False
    End Sub


    Private Sub Test()

    End Sub
    ''' <summary>
    ''' Does nothing when no context is bound, so a call before Fill or a second call neither saves
    ''' nor disposes. The step number in i tells the error message which step failed. Dispose still
    ''' runs after a caught error, but Context is cleared only when saving succeeds.
    ''' </summary>
    Public Sub Quit()
        If Me.Context Is Nothing Then
            Return
        End If
        Dim i As Integer
        Try
            i = 1
            If Not Me.mAIProposeEditor Is Nothing Then
                Me.mAIProposeEditor.Quit()
            End If
            i = 2
            Me.Context.SaveChatEntrys()
            Me.Context = Nothing


        Catch ex As Exception
            [Do].Msg("AIChatEditor.Quit.Step" & i, ex)
        End Try

        Me.Dispose()

    End Sub

    Private Sub EnableButtons()
    End Sub

    Dim WithEvents bCompose As DCButtonX
    Private Sub AIChatEntrysEditor_AfterComposeClick(sender As Object, e As EventArgs) Handles AIChatEntrysEditor.AfterComposeClick
        Me.SuspendLayout()

        ' Reading AIProposeEditor here creates it on the first compose click. HadFocus is reset so
        ' that the check in txPrompt_GotFocus starts fresh for this compose session.
        Me.AIProposeEditor.HadFocus = False
        Me.AIProposeEditor.Visible = bCompose.Checked
        bCompose.Visible = Not bCompose.Checked
        If bCompose.Checked Then
            ' The height is a third of the control's height, with a minimum of 220. A height of
            ' 900 gives 300, while a height of 500 gives 167 and is raised to 220.
            Dim l As Integer = Me.Height / 3
            If l < 220 Then
                l = 220
            End If
            Me.AIProposeEditor.Height = l
            Me.AIProposeEditor.txPrompt.Focus()
        End If

        Me.LocatebCompose()

        Me.ResumeLayout()
    End Sub

    Private Sub mAIProposeEditor_AfterExecuteClick(sender As Object, e As EventArgs) Handles mAIProposeEditor.AfterExecuteClick

        Dim Prompt As String = Me.AIProposeEditor.SelectedPrompt
        ' This runs before the text is copied because it rewrites Prompt by reference to remove
        ' the /h marker.
        Dim IsIncludeHistory As Boolean = GetIsIncludeHistory(Prompt)

        ' Double line breaks collapse to single ones before the text is placed in the chat prompt.
        AIChatEntrysEditor.txPrompt.Text = Prompt.Replace(vbCrLf & vbCrLf, vbCrLf)
        AIChatEntrysEditor.SizeTxPrompt()
        Me.AIProposeEditor.Visible = False
        bCompose.Checked = False
        bCompose.Visible = True
        ' Only a non-empty prompt is sent. An empty proposal just closes the proposal editor.
        If Prompt > String.Empty Then
            AIChatEntrysEditor.hPrompt(IsIncludeHistory)
        End If

    End Sub

    ''' <summary>
    ''' Detects a request to include chat history and removes its marker from Prompt. Trailing CR
    ''' and LF characters are trimmed first. Then every ' /h' followed by a line break is removed,
    ''' or else a trailing ' /h', or else a trailing line break plus '/h'. Example: 'Summarize /h'
    ''' plus CRLF trims to 'Summarize /h', matches the trailing case, and becomes 'Summarize' with
    ''' True returned.
    ''' </summary>
    Private Function GetIsIncludeHistory(ByRef Prompt As String) As Boolean
        Dim IsIncludeHistory As Boolean
        If Prompt.EndsWith(vbCrLf) Then
            Prompt = Prompt.TrimEnd({CChar(vbCr), CChar(vbLf)})
        End If
        If Prompt.IndexOf(" /h" & vbCrLf) >= 0 Then
            Prompt = Prompt.Replace(" /h" & vbCrLf, String.Empty)
            IsIncludeHistory = True
        ElseIf Prompt.EndsWith(" /h") Then
            Prompt = Prompt.Substring(0, Prompt.Length - 3)
            IsIncludeHistory = True
        ElseIf Prompt.EndsWith(vbCrLf & "/h") Then
            Prompt = Prompt.Substring(0, Prompt.Length - 4)
            IsIncludeHistory = True
        End If
        Return IsIncludeHistory
    End Function

    Dim WithEvents mAIProposeEditor As AIProposeEditor
    ''' <summary>
    ''' The editor is created on first access and bound to the context current at that moment. It is
    ''' docked to the bottom and sent to the back of the z-order. Later changes of Context are not
    ''' passed to it.
    ''' </summary>
    Public ReadOnly Property AIProposeEditor As AIProposeEditor
        Get
            If mAIProposeEditor Is Nothing Then
                mAIProposeEditor = New AIProposeEditor
                mAIProposeEditor.IsChatBound = True
                mAIProposeEditor.Fill(Me.Context)
                mAIProposeEditor.Dock = DockStyle.Bottom
                mAIProposeEditor.Parent = Me
                mAIProposeEditor.SendToBack()
            End If
            Return mAIProposeEditor
        End Get
    End Property

    Private Sub LocatebCompose()
        If Not bCompose Is Nothing Then
            ' Example: a client bottom of 600 and a button height of 30 place the button top at
            ' 501.
            bCompose.Top = Me.ClientRectangle.Bottom - bCompose.Height - 43 - 26
        End If
    End Sub

    Private Sub mAIProposeEditor_VisibleChanged(sender As Object, e As EventArgs) Handles mAIProposeEditor.VisibleChanged
        If Not mAIProposeEditor.Visible Then Return
    End Sub
    Private Sub txPrompt_GotFocus(sender As Object, e As EventArgs) Handles txPrompt.GotFocus
        ' The Nothing check comes before AIProposeEditor is read, so gaining focus never creates
        ' the proposal editor.
        If Not bCompose.Checked OrElse mAIProposeEditor Is Nothing OrElse Not AIProposeEditor.HadFocus Then Return

        bCompose.Checked = False
    End Sub

    ''' <summary>
    ''' Each layout pass makes the entries editor visible and schedules its repaint.
    ''' </summary>
    Private Sub AIChatEditor_Layout(sender As Object, e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        AIChatEntrysEditor.Visible = True

        AIChatEntrysEditor.Invalidate()
    End Sub

    Private Sub bExecute_Click(sender As Object, e As EventArgs)
    End Sub
    Private Sub txPrompt_AfterValueChange(sender As Object, e As EventArgs)
        EnableButtons()
    End Sub

    Public Event AfterExecuteClick(sender As Object, e As EventArgs)

    Private Sub txChatText_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub AIChatEntrysEditor_Load(sender As Object, e As EventArgs) Handles AIChatEntrysEditor.Load

    End Sub

    ''' <summary>
    ''' This control's background follows the entries editor's background.
    ''' </summary>
    Private Sub AIChatEntrysEditor_BackColorChanged(sender As Object, e As EventArgs) Handles AIChatEntrysEditor.BackColorChanged
        Me.BackColor = Me.AIChatEntrysEditor.BackColor
    End Sub

    Private Sub AIChatEditor_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        LocatebCompose()
    End Sub

    Private Sub Context_AfterChangeAIProfile(sender As Object, e As AIProfileEventArgs) Handles Context.AfterChangeAIProfile
        ' After a profile change, the chat entries are reloaded from the context.
        SetData(Context.ChatEntrys)
        Me.Refresh()
    End Sub

    Private Sub AIChatEntrysEditor_AfterChatEntryAdd(sender As Object, e As EventArgs) Handles AIChatEntrysEditor.AfterChatEntryAdd

        If Not Me.OnSet Then
            AIChatEntrysEditor.SetAIModel()
        End If
    End Sub

    ''' <summary>
    ''' The first paint after construction reattaches the entries editor and sizes it to the client
    ''' area. Later paints only reposition the compose button.
    ''' </summary>
    Private Sub AIChatEditor_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        If AIChatEntrysEditor.Parent Is Nothing Then
            Me.AIChatEntrysEditor.Parent = Me
            AIChatEntrysEditor.Size = Me.ClientSize
        End If
        Me.LocatebCompose()
    End Sub

End Class
End Namespace
