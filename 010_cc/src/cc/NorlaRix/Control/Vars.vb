' Keeps the current Office 2007 color table and lets callers replace it and announce the change,
' with the event args carrying the new table to handlers.
Namespace cc.NorlaRix.Control
Public Class DCColors
    Private mColorTable As DevComponents.DotNetBar.Rendering.Office2007ColorTable
    Public Sub New(ByVal ColorTable As DevComponents.DotNetBar.Rendering.Office2007ColorTable)
        mColorTable = ColorTable
    End Sub

    Public ReadOnly Property ColorTable() As DevComponents.DotNetBar.Rendering.Office2007ColorTable
        Get
            Return mColorTable
        End Get
    End Property

    ''' <summary>
    ''' The new table is stored before the event is raised, so handlers reading ColorTable already
    ''' see it. Exceptions, including those thrown by handlers, are passed to [Do].Msg instead of
    ''' propagating.
    ''' </summary>
    Public Sub DoAfterStyleChange(ByVal e As ColorTableEventArgs)
        Try
            mColorTable = e.ColorTable
            RaiseEvent AfterStyleChange(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterStyleChange", ex)
        End Try
    End Sub

    Public Event AfterStyleChange(ByVal sender As Object, ByVal e As ColorTableEventArgs)
End Class

Public Class ColorTableEventArgs
    ''' <summary>
    ''' Set only in the constructor.
    ''' </summary>
    Public ReadOnly ColorTable As DevComponents.DotNetBar.Rendering.Office2007ColorTable
    Public Sub New(ByVal ColorTable As DevComponents.DotNetBar.Rendering.Office2007ColorTable)
        Me.ColorTable = ColorTable
    End Sub
End Class
End Namespace
