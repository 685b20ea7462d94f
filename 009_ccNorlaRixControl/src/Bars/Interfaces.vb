Namespace Bars
    Public Enum BarImageSizes
        i16
        i24
        i32
    End Enum

    ''' <summary>
    ''' A source of progress: overall maximum and value, announced by ProgressChanged until
    ''' ProgressEnded.
    ''' </summary>
    Public Interface IProgressBarList
        ReadOnly Property ProgressBarMax() As Integer
        ReadOnly Property ProgressBarValue() As Integer
        Event ProgressChanged(ByVal sender As Object, ByVal e As ProgressBarListEventArgs)
        Event ProgressEnded(ByVal sender As Object, ByVal e As ProgressBarListEventArgs)
    End Interface

    ''' <summary>
    ''' A progress source whose work runs in steps, each with its own maximum and value.
    ''' </summary>
    Public Interface IProgressStepBarList
        Inherits IProgressBarList
        ReadOnly Property ProgressBarStepMax() As Integer
        ReadOnly Property ProgressBarStepValue() As Integer
        Event ProgressStepChanged(ByVal sender As Object, ByVal e As ProgressStepBarListEventArgs)
        Event ProgressStepEnded(ByVal sender As Object, ByVal e As ProgressStepBarListEventArgs)
    End Interface

    Public Interface IProgressBar
        Property AutoHide() As Boolean
        Sub Clear()
    End Interface

    Public Interface IProgressStepBar
        Property ProgressStepBarList() As IProgressStepBarList
        Sub Clear()
    End Interface

    Public Interface IProgressBarInfo
        Property ProgressBarList() As IProgressBarList
        Property AutoHide() As Boolean
        Property AutoShow() As Boolean
    End Interface

    Public Interface IProgressStepBarInfo
        Property ProgressBarList() As IProgressStepBarList
        Property AutoHide() As Boolean
        Property AutoShow() As Boolean
        Sub Clear()
    End Interface
End Namespace
