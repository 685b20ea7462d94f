Imports System.Windows.Forms


Namespace NorlaRix
''' <summary>
''' Raises Before and After events for messages and info values. Each Do method raises its event and
''' catches any exception from a handler, passing it to [Do].Msg together with the method's name. A
''' throwing handler stops the later handlers of that event from running. The Before events hand
''' handlers a Cancel flag that the caller can read once the Do method returns.
''' </summary>
Public Class SystemEvents
    Public Event BeforeMsg(sender As Object, e As MsgBeforeEventArgs)
    Public Sub DoBeforeMsg(e As MsgBeforeEventArgs)
        Try
            RaiseEvent BeforeMsg(Me, e)
        Catch ex As Exception
            [Do].Msg("SystemEvents.DoBeforeMsg", ex)
        End Try
    End Sub
    Public Event AfterMsg(sender As Object, e As MsgEventArgs)
    Public Sub DoAfterMsg(e As MsgEventArgs)
        Try
            RaiseEvent AfterMsg(Me, e)
        Catch ex As Exception
            [Do].Msg("SystemEvents.DoAfterMsg", ex)
        End Try
    End Sub
    Public Event BeforeInfo(sender As Object, e As InfoBeforeEventArgs)
    Public Sub DoBeforeInfo(e As InfoBeforeEventArgs)
        Try
            RaiseEvent BeforeInfo(Me, e)
        Catch ex As Exception
            [Do].Msg("SystemEvents.DoBeforeInfo", ex)
        End Try
    End Sub
    Public Event AfterInfo(sender As Object, e As InfoEventArgs)
    Public Sub DoAfterInfo(e As InfoEventArgs)
        Try
            RaiseEvent AfterInfo(Me, e)
        Catch ex As Exception
            [Do].Msg("SystemEvents.DoAfterInfo", ex)
        End Try

    End Sub
End Class
End Namespace
