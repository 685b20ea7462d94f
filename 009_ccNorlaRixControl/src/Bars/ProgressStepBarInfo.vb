' Extends the base info control with a label that shows the current step as "value/max". The same
' list is also passed to the base, which handles the main progress. On control creation the base's
' own AutoHide and AutoShow are switched off, and this class applies its shadowed AutoShow and
' AutoHide to step-changed and step-ended events instead.
Namespace Bars
Public Class ProgressStepBarInfo
    Inherits ProgressBarInfo
    Implements cc.NorlaRix.Control.Bars.IProgressStepBarInfo

    Public Sub New()
        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub
    Private WithEvents mProgressStepBarList As cc.NorlaRix.Control.Bars.IProgressStepBarList
    Overloads Property ProgressBarList As IProgressStepBarList Implements IProgressStepBarInfo.ProgressBarList
        Get
            Return mProgressStepBarList
        End Get
        Set(value As IProgressStepBarList)
            ' The field is assigned first because UpdateBar reads the list back through this
            ' property.
            mProgressStepBarList = value
            MyBase.ProgressBarList = value
            If value Is Nothing Then
                ' A Nothing list empties the step label and clears the base control.
                Clear()
                Return
            End If
            UpdateBar()
        End Set
    End Property

    Public Overloads Sub Clear() Implements IProgressStepBarInfo.Clear
        LabelStep1.Text = ""
        MyBase.Clear()
    End Sub

    ''' <summary>
    ''' Runs once when the control is first created, overriding whatever the base auto flags held at
    ''' that point.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()

        LabelStep1.Text = ""
        MyBase.AutoHide = False
        MyBase.AutoShow = False
    End Sub
    Dim mAutoHide As Boolean = False
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.Category("Advanced")>
    Public Shadows Property AutoHide As Boolean Implements IProgressStepBarInfo.AutoHide
        Get
            Return mAutoHide
        End Get
        Set(value As Boolean)
            mAutoHide = value
        End Set
    End Property

    Dim mAutoShow As Boolean
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.Category("Advanced")>
    Public Shadows Property AutoShow As Boolean Implements IProgressStepBarInfo.AutoShow
        Get
            Return mAutoShow
        End Get
        Set(value As Boolean)
            mAutoShow = value
        End Set
    End Property


    Private Sub mProgressStepBarList_ProgressStepChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Bars.ProgressStepBarListEventArgs) Handles mProgressStepBarList.ProgressStepChanged
        ' The control only becomes visible on a step change when AutoShow is set.
        If Not Visible AndAlso AutoShow Then Visible = True
        UpdateBar()

    End Sub
    Private Sub UpdateBar()
        ' Reads the values live from the list; for example, step 3 of 8 shows "3/8". Refresh
        ' repaints the label immediately instead of waiting for the message loop.
        LabelStep1.Text = ProgressBarList.ProgressBarStepValue & "/" & ProgressBarList.ProgressBarStepMax
        LabelStep1.Refresh()
    End Sub

    ''' <summary>
    ''' The label keeps its last text when hidden; only Clear or a Nothing list empties it.
    ''' </summary>
    Private Sub mProgressStepBarList_ProgressStepEnded(sender As Object, e As ProgressStepBarListEventArgs) Handles mProgressStepBarList.ProgressStepEnded
        If AutoHide Then
            Hide()
        End If
    End Sub
End Class
End Namespace
