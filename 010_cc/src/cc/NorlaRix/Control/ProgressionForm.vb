' Runs a piece of work behind a modal progress dialog. The args supply the work, its argument and
' up to two Progression objects for ProgressControl1, and the work starts when the form is first
' shown. The dialog ends with OK when the work returns, or with Cancel when ProgressControl1
' raises AfterBreakClick or no work was given.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Namespace cc.NorlaRix.Control
    Public Class ProgressionForm
        Private Args As ProgressionFormArgs

        Public Sub Fill(ByVal Args As ProgressionFormArgs)
            Me.Args = Args
            Text = Args.FormText
            lbInfo.Text = Args.InfoText
            ' The info text is built from the caller's sentence, then a blank line and a break or
            ' no-break notice, then a blank line and the wait request. A missing period is added,
            ' so "Importing" becomes "Importing.".
            If Not lbInfo.Text.EndsWith(".") Then lbInfo.Text += "."
            If Args.IsBreakable Then
                lbInfo.Text += cc.Get.TwoLines & cc.To.Language("Die Arbeit kann abgebrochen werden.", "Il lavoro può essere interrotto.", "You may break the work.")
            Else
                lbInfo.Text += cc.Get.TwoLines & cc.To.Language("Bitte die Arbeit nicht unterbrechen.", "Per favore non interrompere il lavoro.", "Please do not break the work.")
            End If
            lbInfo.Text += cc.Get.TwoLines & cc.To.Language("Bitte warten..", "Per favore attendere..", "Please wait..")
            ProgressControl1.Progression = Args.Progression
            ProgressControl1.Progression2 = Args.Progression2
            ProgressControl1.IsBreakVisible = Args.IsBreakable
        End Sub
        ''' <summary>
        ''' These prompt overloads set only the captions and leave Args unset, so a form filled only
        ''' through them closes with Cancel as soon as it is shown.
        ''' </summary>
        Public Sub Fill(ByVal Prompt As String)
            Fill(Prompt, "")
        End Sub

        Public Sub Fill(ByVal Prompt As String, ByVal Title As String)

            If Title = "" Then Title = cc.To.Language("Wert eingeben", "Immissione valore", "Value input")
            Text = Title
            If Prompt = "" Then Prompt = cc.To.Language("Bitte den Wert eingeben", "Per favore immettere il valore", "Please enter the value")

            Cancel_Button.Text = cc.My.Texts.Cancel
            lbInfo.Text = Prompt
        End Sub

        Private Sub ProgressControl1_AfterBreakClick(ByVal sender As Object, ByVal e As EventArgs) Handles ProgressControl1.AfterBreakClick
            ' The Shown handler checks for this Cancel after the work returns.
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End Sub

        Private Sub ProgressionForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            If Args Is Nothing OrElse Args.Work Is Nothing Then
                DialogResult = DialogResult.Cancel
            Else
                Args.Work.Run(Args.WorkArgs)
                ' A Break during the work has already set Cancel, which stays.
                If DialogResult <> DialogResult.Cancel Then DialogResult = Windows.Forms.DialogResult.OK
            End If
            Close()
        End Sub
    End Class
    Public Class ProgressionFormArgs
        Public FormText As String
        Public InfoText As String
        Public Progression As cc.NorlaRix.Execution.Progression
        Public Progression2 As cc.NorlaRix.Execution.Progression
        Public IsBreakable As Boolean
        Public WorkArgs As Object
        ''' <summary>
        ''' ReadOnly, so the work is fixed by the constructor, while the other fields such as
        ''' WorkArgs and Progression2 can still be set afterwards.
        ''' </summary>
        Public ReadOnly Work As IProgressionWork
        Public Sub New(ByVal Work As IProgressionWork, ByVal Progression As cc.NorlaRix.Execution.Progression)
            Me.Work = Work
            Me.Progression = Progression
        End Sub

        Public Sub New(ByVal FormText As String, ByVal InfoText As String, ByVal Work As IProgressionWork, ByVal Progression As cc.NorlaRix.Execution.Progression, ByVal IsBreakable As Boolean)
            Me.FormText = FormText
            Me.InfoText = InfoText
            Me.Progression = Progression
            Me.IsBreakable = IsBreakable
            Me.Work = Work
        End Sub
    End Class

End Namespace
