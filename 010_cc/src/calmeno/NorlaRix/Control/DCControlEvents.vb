' Raises the before and after ribbon style change events for subscribers, and wraps each raise so
' that an exception from a handler is passed to [Do].Msg instead of reaching the caller. The
' before event carries arguments with a Cancel flag. The after step first copies the new style and
' tint into shared fields on My.DCControlMaster and then notifies the handlers.
Namespace cc.NorlaRix.Control
''' <summary>
''' Stellt alle Events bereit
''' </summary>
Public Class DCControlEvents

    ''' <summary>
    ''' Vor dem Ändern des StandartStyle des GUI's
    ''' </summary>
    Public Event BeforeRibbonStyleChange(ByVal sender As Object, ByVal e As RibbonStyleBeforeEventArgs)
    ''' <summary>
    ''' Nach dem Ändern des StandartStyle des GUI's
    ''' </summary>
    Public Event AfterRibbonStyleChange(ByVal sender As Object, ByVal e As RibbonStyleEventArgs)

    Public Class RibbonStyleEventArgs
        Inherits EventArgs
        Public ReadOnly RibbonStyle As DevComponents.DotNetBar.eStyle
        Public ReadOnly ColorTint As System.Drawing.Color
        Public Sub New(ByVal RibbonStyle As DevComponents.DotNetBar.eStyle, ByVal ColorTint As System.Drawing.Color)
            Me.RibbonStyle = RibbonStyle
            Me.ColorTint = ColorTint
        End Sub
    End Class

    Public Class RibbonStyleBeforeEventArgs
        Inherits RibbonStyleEventArgs
        ''' <summary>
        ''' Handlers can set this during BeforeRibbonStyleChange; nothing here reads it, and the
        ''' caller can check it once DoBeforeRibbonStyleChange returns.
        ''' </summary>
        Public Cancel As Boolean
        Public Sub New(ByVal RibbonStyle As DevComponents.DotNetBar.eStyle, ByVal ColorTint As System.Drawing.Color)
            MyBase.New(RibbonStyle, ColorTint)
        End Sub
    End Class

    Public Sub DoBeforeRibbonStyleChange(ByVal e As RibbonStyleBeforeEventArgs)
        Try

            RaiseEvent BeforeRibbonStyleChange(Me, e)

        Catch ex As Exception
            [Do].Msg("DoBeforeRibbonStyleChange", ex)
        End Try
    End Sub
    Public Sub DoAfterRibbonStyleChange(ByVal e As RibbonStyleEventArgs)
        Try
            ' The shared fields are written before the event is raised, so handlers already see
            ' the new style and tint; if a handler throws, the fields keep the new values anyway.
            Global.My.DCControlMaster.mRibbonStyle = e.RibbonStyle
            Global.My.DCControlMaster.mColorTint = e.ColorTint
            RaiseEvent AfterRibbonStyleChange(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterRibbonStyleChange", ex)
        End Try
    End Sub

End Class
End Namespace
