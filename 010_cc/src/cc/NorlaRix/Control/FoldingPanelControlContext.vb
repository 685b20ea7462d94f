' Wraps a FoldingPanel so callers can read its item collection and read or set its expansion and
' editor-disposal flags. Every property forwards directly to the panel, so this context keeps no
' state of its own and any change applies to the panel at once.
Namespace cc.NorlaRix.Control
    Public Class FoldingPanelControlContext
        Public ReadOnly FoldingPanel As FoldingPanel

        ''' <summary>
        ''' The panel passed here must not be Nothing, because each property dereferences it on
        ''' every get and set.
        ''' </summary>
        Public Sub New(ByVal FoldingPanel As FoldingPanel)
            Me.FoldingPanel = FoldingPanel
        End Sub

        Public ReadOnly Property FoldingPanelItems() As FoldingPanelItems
            Get
                Return FoldingPanel.FoldingPanelItems
            End Get
        End Property


        Public Property IsOnlyOneExpanded() As Boolean
            Get
                Return FoldingPanel.IsOnlyOneExpanded
            End Get
            Set(value As Boolean)
                FoldingPanel.IsOnlyOneExpanded = value
            End Set
        End Property

        Public Property IsAutoExpand() As Boolean
            Get
                Return FoldingPanel.IsAutoExpand
            End Get
            Set(value As Boolean)
                FoldingPanel.IsAutoExpand = value
            End Set
        End Property


        Public Property IsDoNotDisposeManageEditor() As Boolean
            Get
                Return FoldingPanel.IsDoNotDisposeManageEditor
            End Get
            Set(value As Boolean)
                FoldingPanel.IsDoNotDisposeManageEditor = value
            End Set
        End Property
    End Class
End Namespace
