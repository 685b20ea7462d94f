' Shows the progress of an attached progress-bar list in nine labels: items done, percent and
' elapsed time; items remaining, percent and estimated time left; and the total, expected finish
' clock time and estimated total duration. Assigning ProgressBarList records a start time and
' refreshes the labels. The list's ProgressChanged and ProgressEnded events and visibility changes
' all lead into UpdateBar. Estimates assume the same number of seconds per item as observed since
' assignment. AutoShow and AutoHide let those events show or hide the control.
Namespace Bars
Public Class ProgressBarInfo
    Implements IProgressBarInfo

    Sub New()
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Start time for elapsed and estimated times, reset on every assignment of ProgressBarList.
    ''' </summary>
    Private Time As Date

    Private WithEvents mProgressBarList As IProgressBarList
    Public Property ProgressBarList As IProgressBarList Implements IProgressBarInfo.ProgressBarList
        Get
            Return mProgressBarList
        End Get
        Set(value As IProgressBarList)
            mProgressBarList = value
            ' Because the clock resets here, assigning the same list again restarts the estimates.
            Time = Now
            If value Is Nothing Then
                Me.Clear()
            Else
                UpdateBar()
            End If
        End Set
    End Property
    Public Sub Clear()
        lLabelValue.Text = ""
        lLabelValue1.Text = ""
        lLabelValue2.Text = ""
        lLabelDiff.Text = ""
        lLabelDiff1.Text = ""
        lLabelDiff2.Text = ""
        lLabelMax.Text = ""
        lLabelMax1.Text = ""
        lLabelMax2.Text = ""
    End Sub

    Private Sub UpdateBar()
        If mProgressBarList Is Nothing Then
            Clear()
            Exit Sub
        End If
        ' A hidden control skips the work; OnVisibleChanged calls back in once it is shown.
        If Not Me.Visible Then Exit Sub
        Dim Value As Integer = ProgressBarList.ProgressBarValue
        ' Clearing on zero or less also keeps the per-item division below from dividing by zero.
        If Value <= 0 Then
            Clear()
            Exit Sub
        End If
        Dim max As Integer = ProgressBarList.ProgressBarMax
        ' Raising max to the value keeps Diff at zero or more and Percent at 100 or less.
        If max < Value Then max = Value
        Dim Diff As Integer = max - Value
        Dim Percent As Integer

        If max > 0 Then
            ' Widening to Long keeps Value * 100 from overflowing Integer; CInt rounds the Double
            ' quotient, e.g. 1 of 3 gives 33.
            Percent = CInt((CLng(Value) * 100) / max)
        Else
            Percent = 100
        End If
        Dim Elapsed As TimeSpan = New TimeSpan(Now.Ticks - Time.Ticks)

        ' Rounded to whole seconds, so under half a second gives a rate of zero and zero
        ' estimates.
        Dim Sekunden = CInt(Elapsed.TotalSeconds)

        ' Example: 30 s elapsed, Value 10, max 40 gives 3 s per item, DiffSeconds 90, MaxSeconds
        ' 120, and a finish 90 s from now.
        Dim SekundenProEinheit As Decimal = CDec(Sekunden) / CDec(Value)
        Dim DiffSeconds As Integer = CInt(SekundenProEinheit * CDec(max - Value))
        Dim MaxSeconds = System.TimeSpan.FromSeconds(CInt(SekundenProEinheit * CDec(max)))
        Dim DiffTime = System.TimeSpan.FromSeconds(DiffSeconds)
        Dim MaxTime = Now.AddSeconds(DiffSeconds)


        lLabelValue.Text = Value.ToString("#,#")
        lLabelValue1.Text = Percent & "%"
        lLabelValue2.Text = [To].Text(Elapsed)
        lLabelDiff.Text = Diff.ToString("#,0")
        lLabelDiff1.Text = (100 - Percent) & "%"
        lLabelDiff2.Text = [To].Text(DiffTime)
        lLabelMax.Text = max.ToString("#,#")
        ' Shows only the hour and minute of the expected finish.
        lLabelMax1.Text = MaxTime.ToString("HH:mm")
        lLabelMax2.Text = [To].Text(MaxSeconds)
        Refresh()
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property LabelValue As Label
        Get
            Return lValueText
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property LabelDifference As Label
        Get
            Return lDiffText
        End Get
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property LabelMax As Label
        Get
            Return lMaxText
        End Get
    End Property
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        lValueText.Text = [To].Language("Erledigt", "Risolto", "Completed") & ":"
        lDiffText.Text = [To].Language("Verbleibend", "Rimanente", "Remains") & ":"
        lMaxText.Text = [To].Language("Insgesamt", "Totale", "Totals") & ":"
    End Sub

    Private mAutoHide As Boolean = False
    Public Property AutoHide As Boolean Implements IProgressBarInfo.AutoHide
        Get
            Return mAutoHide
        End Get
        Set(value As Boolean)
            mAutoHide = value
        End Set
    End Property
    Private mAutoShow As Boolean
    Public Property AutoShow As Boolean Implements IProgressBarInfo.AutoShow
        Get
            Return mAutoShow
        End Get
        Set(value As Boolean)
            mAutoShow = value
        End Set
    End Property
    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        UpdateBar()
    End Sub
    Private LastFire As DateTime
    Private Sub ProgressBarList_ProgressChanged(sender As Object, e As ProgressBarListEventArgs) Handles mProgressBarList.ProgressChanged
        If Not Visible AndAlso AutoShow Then
            Visible = True
        End If
        ' LastFire starts at Date.MinValue, so the first event always updates; later ones update
        ' at most every 500 ms.
        If LastFire.AddMilliseconds(500) < Now Then
            UpdateBar()
            LastFire = Now
        End If
    End Sub

    Private Sub ProgressBarList_ProgressEnded(sender As Object, e As ProgressBarListEventArgs) Handles mProgressBarList.ProgressEnded
        ' Runs outside the throttle so the final figures show before any hide.
        UpdateBar()
        If AutoHide Then Hide()
    End Sub
End Class
End Namespace
