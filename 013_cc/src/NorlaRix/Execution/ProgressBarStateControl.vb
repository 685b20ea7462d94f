' Adapts a WinForms ProgressBar to IStateControl by passing Control, Maximum and Value straight
' through to the wrapped bar. Code that drives progress therefore needs only the interface, while
' the bar's own range rules still apply.
Imports System.Windows.Forms

Namespace NorlaRix.Execution
Friend Class ProgressBarStateControl
    Implements IStateControl
    Public ReadOnly ProgressBar As ProgressBar
    Public Sub New(ProgressBar As ProgressBar)
        Me.ProgressBar = ProgressBar
    End Sub
    Public ReadOnly Property Control As System.Windows.Forms.Control Implements IStateControl.Control
        Get
            Return ProgressBar
        End Get
    End Property
    Public Property Maximum As Integer Implements IStateControl.Maximum
        Get
            Return ProgressBar.Maximum
        End Get
        Set(value As Integer)
            ' When Maximum is lowered below the current Value, ProgressBar pulls Value down to the
            ' new maximum.
            ProgressBar.Maximum = value
        End Set
    End Property
    Public Property Value As Integer Implements IStateControl.Value
        Get
            Return ProgressBar.Value
        End Get
        Set(value As Integer)
            ' ProgressBar throws ArgumentOutOfRangeException for a value outside Minimum to
            ' Maximum, so set Maximum first.
            ProgressBar.Value = value
        End Set
    End Property
End Class
End Namespace
