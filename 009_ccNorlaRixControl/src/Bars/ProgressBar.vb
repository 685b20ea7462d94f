' A WinForms progress bar that follows an IProgressBarList through its events. Assigning the list
' copies its current maximum and value. Changes are throttled to one update per 100 ms, and the
' end event applies the final values and hides the bar when AutoHide is on.
' ProgressBarListEventArgs reads Max and Value from the list each time they are accessed, not from
' a snapshot taken when the event was raised.
Namespace Bars
Public Class ProgressBar
    Inherits System.Windows.Forms.ProgressBar
    Implements cc.NorlaRix.Control.Bars.IProgressBar
    Dim mAutoHide As Boolean = False

    <System.ComponentModel.Browsable(True)>
    <ComponentModel.Category("Advanced")>
    Public Property AutoHide As Boolean Implements IProgressBar.AutoHide
        Get
            Return mAutoHide
        End Get
        Set(value As Boolean)
            mAutoHide = value
        End Set
    End Property


    ''' <summary>
    ''' WithEvents makes assigning a new list detach the handlers from the old one and attach them
    ''' to the new one.
    ''' </summary>
    Private WithEvents mProgressBarList As cc.NorlaRix.Control.Bars.IProgressBarList
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Property ProgressBarList() As cc.NorlaRix.Control.Bars.IProgressBarList
        Get
            Return mProgressBarList
        End Get
        Set(ByVal value As cc.NorlaRix.Control.Bars.IProgressBarList)
            mProgressBarList = value
            ' Clearing the list resets Value to 0 but leaves Maximum as it was.
            If value Is Nothing Then
                Me.Value = 0
                Return
            End If

            ' Maximum is set before Value so the value lands in the new range; if the value still
            ' falls outside it, the exception is swallowed and the previous value stays.
            Try
                Me.Maximum = value.ProgressBarMax
                Me.Value = value.ProgressBarValue
            Catch ex As Exception

            End Try
        End Set
    End Property
    Private LastFire As Date
    Private Sub ProgressBarList_ProgressChanged(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Bars.ProgressBarListEventArgs) Handles mProgressBarList.ProgressChanged
        ' With AutoHide on, the first change after a hide makes the bar visible again.
        If Not Visible AndAlso AutoHide Then Visible = True
        ' Applies at most one update per 100 ms, except on completion, so intermediate values are dropped.
        If LastFire.AddMilliseconds(100) < Now OrElse e.Value >= e.Max Then
            Me.Maximum = e.Max
            Me.Value = e.Value
            LastFire = Now
        End If
    End Sub

    ''' <summary>
    ''' Not throttled, so the last values always land even if the final ProgressChanged was dropped.
    ''' </summary>
    Private Sub mProgressBarList_ProgressEnded(sender As Object, e As ProgressBarListEventArgs) Handles mProgressBarList.ProgressEnded
        Me.Maximum = e.Max
        Me.Value = e.Value
        LastFire = Now
        If AutoHide Then
            Hide()
        End If
    End Sub

    ''' <summary>
    ''' Only the value is reset; Maximum and visibility stay as they are.
    ''' </summary>
    Public Sub Clear() Implements cc.NorlaRix.Control.Bars.IProgressBar.Clear
        Value = 0
    End Sub
End Class
Public Class ProgressBarListEventArgs
    Inherits EventArgs

    Public Sub New(ByVal List As cc.NorlaRix.Control.Bars.IProgressBarList)

        mList = List

    End Sub
    Private mList As cc.NorlaRix.Control.Bars.IProgressBarList
    ReadOnly Property List() As cc.NorlaRix.Control.Bars.IProgressBarList
        Get
            Return mList
        End Get
    End Property

    ReadOnly Property Max() As Integer
        Get
            Return Me.List.ProgressBarMax
        End Get
    End Property

    ReadOnly Property Value() As Integer
        Get
            Return Me.List.ProgressBarValue
        End Get
    End Property
    ReadOnly Property Percent As Single
        Get
            ' CLng keeps Value * 100 from overflowing Integer; for example, 45 of 60 gives 4500 /
            ' 60 = 75. A Max of 0 or less reports 100.
            If Max > 0 Then
                Return CLng(Value) * 100 / Max
            Else
                Return 100
            End If
        End Get
    End Property
End Class

End Namespace
