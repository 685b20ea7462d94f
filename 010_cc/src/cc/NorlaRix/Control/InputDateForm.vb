' Asks the user for one date in a dialog. The caller calls Fill to set the prompt and title, may
' preset the value with SetData, shows the form and reads GetData after an OK result. OK is
' enabled only while the date box is empty or holds a date. Toggling free-text entry is remembered
' per window title, but only once Fill has run.
Imports System.ComponentModel

Namespace cc.NorlaRix.Control
Public Class InputDateForm
    Public Sub New()
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Stays False until Fill runs, so the free-text handler never stores a setting under the
    ''' designer's default title.
    ''' </summary>
    Private IsFilled As Boolean
    Public Overloads Sub Fill()
        Fill("")
    End Sub

    Public Overloads Sub Fill(ByVal Prompt As String)
        Fill(Prompt, "")
    End Sub

    Public Overloads Sub Fill(ByVal Prompt As String, ByVal Title As String)
        ' An empty title or prompt falls back to a localized default text.
        If Title = "" Then
            Title = [To].Language("Datum eingeben", "Immissione data", "Date input")
        End If
        Me.Text = Title
        If Prompt = "" Then Prompt = [To].Language("Bitte das Datum eingeben", "Per favore immettere la data", "Please enter the date")
        Cancel_Button.Text = cc.My.Texts.Cancel
        LabelText.Text = Prompt
        IsFilled = True
    End Sub

    Public Property TodayButtonVisible() As Boolean
        Get
            Return Me.txDate.MonthCalendar.TodayButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.txDate.MonthCalendar.TodayButtonVisible = Value
        End Set
    End Property

    Public Property ClearButtonVisible() As Boolean
        Get
            Return Me.txDate.MonthCalendar.ClearButtonVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.txDate.MonthCalendar.ClearButtonVisible = Value
        End Set
    End Property

    Public Sub SetData(ByVal Value As Date)
        txDate.Value = Value
    End Sub


    Public Function GetData() As Date
        Return txDate.Value
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txDate_AfterValueChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txDate.AfterValueChange
        ' A partly typed, unparseable entry disables OK, while a cleared box still allows
        ' confirming.
        Me.OK_Button.Enabled = txDate.IsEmpty OrElse txDate.HasDate
    End Sub

    Private Sub txDate_ButtonFreeTextClick(ByVal sender As Object, _
                                           ByVal e As CancelEventArgs) _
                                           Handles txDate.ButtonFreeTextClick
        If IsFilled Then
            ' Keys on the current title, so dialogs with different titles keep separate modes. It
            ' stores the inverse of the mode the box has when the click is raised.
            cc.My.LayoutMaster.BooleanValue("DateMode." & Me.Text) = Not txDate.IsInFreeEntryMode
        End If
    End Sub

End Class
End Namespace
