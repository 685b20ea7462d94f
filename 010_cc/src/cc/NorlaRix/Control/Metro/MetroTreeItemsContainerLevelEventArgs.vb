' Event arguments that carry an old and a new integer level, plus a derived type that adds a
' writable Cancel flag.
Imports DevComponents.DotNetBar

Namespace cc.NorlaRix.Control.Metro

#Region "Events Args"

    Public Class MetroTreeItemsContainerLevelEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Both levels are ReadOnly, so they are fixed once the constructor assigns them.
        ''' </summary>
        Public ReadOnly OldLevel As Integer
        Public ReadOnly NewLevel As Integer

        Public Sub New(OldLevel As Integer, NewLevel As Integer)
            Me.OldLevel = OldLevel
            Me.NewLevel = NewLevel
        End Sub
    End Class

    Public Class MetroTreeItemsContainerLevelBeforeEventArgs
        Inherits MetroTreeItemsContainerLevelEventArgs
        ''' <summary>
        ''' Cancel starts as False and is the only writable member, so a handler can set it and the
        ''' code that raised the event can read it back.
        ''' </summary>
        Public Cancel As Boolean

        Public Sub New(OldLevel As Integer, NewLevel As Integer)
            MyBase.New(OldLevel, NewLevel)
        End Sub
    End Class
#End Region

End Namespace
