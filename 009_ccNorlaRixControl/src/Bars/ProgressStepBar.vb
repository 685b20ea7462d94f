' A user control that stacks two bars: ProgressBar1 is handed the list for the fine-grained
' progress, and ProgressStepBar1 shows the step count. Step changes update the step bar at most
' once per 400 ms, while plain progress changes only repaint ProgressBar1 at most once per 100 ms,
' each with its own timestamp. The step-ended event writes the final step values and hides the
' control when AutoHide is on. DoSize gives each bar half of the control's height on construction
' and on every resize.
Namespace Bars
Public Class ProgressStepBar
    Inherits System.Windows.Forms.UserControl
    Implements cc.NorlaRix.Control.Bars.IProgressStepBar

    Public Sub New()
        MyBase.New()

        Call InitializeComponent()
        Call DoSize()

    End Sub
    Private WithEvents mProgressStepBarList As cc.NorlaRix.Control.Bars.IProgressStepBarList
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <System.ComponentModel.Browsable(False)>
    Property ProgressStepBarList() As cc.NorlaRix.Control.Bars.IProgressStepBarList Implements cc.NorlaRix.Control.Bars.IProgressStepBar.ProgressStepBarList
        Get
            Return mProgressStepBarList
        End Get
        Set(ByVal value As cc.NorlaRix.Control.Bars.IProgressStepBarList)

            ' ProgressBar1 receives the same list, so it reads its own maximum and value from it;
            ' this control only forces repaints of that bar.
            ProgressBar1.ProgressBarList = value
            mProgressStepBarList = value
            ' A Nothing list resets only the step bar value to 0, and ProgressBar1 receives
            ' Nothing too.
            If value Is Nothing Then
                ProgressStepBar1.Value = 0
                Return
            End If

            ' Errors from out-of-range step values are swallowed, leaving the step bar as it was.
            Try
                ProgressStepBar1.Maximum = value.ProgressBarStepMax
                ProgressStepBar1.Value = value.ProgressBarStepValue
            Catch ex As Exception

            End Try
        End Set
    End Property
    ''' <summary>
    ''' Separate timestamps, so the 400 ms step throttle and the 100 ms repaint throttle do not
    ''' block each other.
    ''' </summary>
    Private LastFire, LastChange As DateTime
    Private Sub mProgressStepBarList_ProgressChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Bars.ProgressBarListEventArgs) Handles mProgressStepBarList.ProgressChanged
        ' No values are set here; the handler only repaints ProgressBar1, and changes arriving
        ' within 100 ms of the last repaint are skipped.
        If LastChange.AddMilliseconds(100) < Now Then
            ProgressBar1.Refresh()

            LastChange = Now
        End If
    End Sub
    Private Sub mProgressStepBarList_ProgressStepChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Bars.ProgressStepBarListEventArgs) Handles mProgressStepBarList.ProgressStepChanged
        If Not Visible AndAlso AutoHide Then Visible = True
        ' Unlike the plain bar, there is no exception for completion, so the last step may be
        ' dropped here and only applied by ProgressStepEnded.
        If LastFire.AddMilliseconds(400) < Now Then
            DoSize()
            ProgressStepBar1.Maximum = e.StepMax
            ProgressStepBar1.Value = e.StepValue
            ProgressStepBar1.Refresh()
            Refresh()

            LastFire = Now
        End If
    End Sub
    ''' <summary>
    ''' Not throttled, so the final step values are always shown before any AutoHide.
    ''' </summary>
    Private Sub mProgressStepBarList_ProgressStepEnded(ByVal sender As Object, ByVal e As ProgressStepBarListEventArgs) Handles mProgressStepBarList.ProgressStepEnded
        ProgressStepBar1.Maximum = e.StepMax
        ProgressStepBar1.Value = e.StepValue
        If AutoHide Then Hide()
    End Sub
    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)

        DoSize()
    End Sub
    Private Sub DoSize()
        ' The Double result of / is rounded when assigned to Height with banker's rounding: a
        ' height of 25 gives 12.5, which becomes 12, and 27 gives 13.5, which becomes 14.
        ProgressStepBar1.Height = Me.Height / 2
        ProgressBar1.Height = Me.Height / 2
    End Sub
    ''' <summary>
    ''' Hides the control on step end and re-shows it on the next step change.
    ''' </summary>
    Dim mAutoHide As Boolean = False
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.Category("Advanced")>
    Public Property AutoHide As Boolean
        Get
            Return mAutoHide
        End Get
        Set(value As Boolean)
            mAutoHide = value
        End Set
    End Property

    ''' <summary>
    ''' Resets both bars' values; step maximum and visibility are kept.
    ''' </summary>
    Public Sub Clear() Implements cc.NorlaRix.Control.Bars.IProgressStepBar.Clear
        ProgressBar1.Clear()
        ProgressStepBar1.Value = 0
    End Sub
End Class
''' <summary>
''' StepMax and StepValue are read live from the list on every access, not captured when the event
''' was raised.
''' </summary>
Public Class ProgressStepBarListEventArgs
    Inherits EventArgs

    Public Sub New(ByVal List As cc.NorlaRix.Control.Bars.IProgressStepBarList)

        mList = List

    End Sub
    Private mList As cc.NorlaRix.Control.Bars.IProgressStepBarList
    ReadOnly Property List() As cc.NorlaRix.Control.Bars.IProgressStepBarList
        Get
            Return mList
        End Get
    End Property

    ReadOnly Property StepMax() As Integer
        Get
            Return Me.List.ProgressBarStepMax
        End Get
    End Property

    ReadOnly Property StepValue() As Integer
        Get
            Return Me.List.ProgressBarStepValue
        End Get
    End Property
    ReadOnly Property StepPercent As Single
        Get
            ' A StepMax of 0 or less reports 100, as if complete.
            If StepMax > 0 Then
                ' Example: step 3 of 8 gives 300 / 8 = 37.5.
                Return CLng(StepValue) * 100 / StepMax
            Else
                Return 100
            End If
        End Get
    End Property
End Class

End Namespace
