' Event argument classes describing a panel's expand state, its collapse direction from the
' DevComponents DotNetBar library, or a SectionPanel orientation change. Each pair has a base
' class whose fields are read-only and set once in the constructor, and a Before subclass that
' adds a public Cancel flag that event handlers can set.
Namespace cc.NorlaRix.Control

#Region " Events "

Public Class ExpandablePanelEventArgs : Inherits EventArgs
    Public ReadOnly Panel As ExpandablePanel
    Public ReadOnly IsExpanded As Boolean
    Public Sub New(ByVal Panel As ExpandablePanel, ByVal IsExpanded As Boolean)
        Me.Panel = Panel
        Me.IsExpanded = IsExpanded
    End Sub
End Class
''' <summary>
''' Cancel starts as False and, unlike the inherited fields, stays writable after construction so a
''' handler can change it.
''' </summary>
Public Class ExpandablePanelBeforeEventArgs : Inherits ExpandablePanelEventArgs
    Public Cancel As Boolean
    Public Sub New(ByVal Panel As ExpandablePanel, ByVal IsExpanded As Boolean)
        MyBase.New(Panel, IsExpanded)
    End Sub
End Class

Public Class ExpandablePanelDirectionEventArgs : Inherits EventArgs
    Public ReadOnly OldState As DevComponents.DotNetBar.eCollapseDirection
    Public ReadOnly NewState As DevComponents.DotNetBar.eCollapseDirection
    Public Sub New(ByVal OldState As DevComponents.DotNetBar.eCollapseDirection, _
                   ByVal NewState As DevComponents.DotNetBar.eCollapseDirection)
        Me.OldState = OldState
        Me.NewState = NewState
    End Sub
End Class

Public Class ExpandablePanelDirectionBeforeEventArgs : Inherits ExpandablePanelDirectionEventArgs
    Public Cancel As Boolean
    Public Sub New(ByVal OldState As DevComponents.DotNetBar.eCollapseDirection, _
                   ByVal NewState As DevComponents.DotNetBar.eCollapseDirection)
        MyBase.New(OldState, NewState)
    End Sub
End Class
Public Class SectionPanelOrientationEventArgs : Inherits EventArgs
    Public ReadOnly OldState As SectionPanel.Orientations
    Public ReadOnly NewState As SectionPanel.Orientations
    Public ReadOnly IsNewHorizontal As Boolean
    Public Sub New(ByVal OldState As SectionPanel.Orientations, _
                   ByVal NewState As SectionPanel.Orientations)
        Me.OldState = OldState : Me.NewState = NewState
        ' Derived once from NewState alone; for example NewState HorizontalBottom gives True
        ' whatever OldState is, while any value other than Horizontal or HorizontalBottom gives
        ' False.
        IsNewHorizontal = NewState = SectionPanel.Orientations.Horizontal OrElse NewState = SectionPanel.Orientations.HorizontalBottom
    End Sub
End Class
''' <summary>
''' The base constructor computes IsNewHorizontal, so this class gets it without extra code.
''' </summary>
Public Class SectionPanelOrientationBeforeEventArgs : Inherits SectionPanelOrientationEventArgs
    Public Cancel As Boolean
    Public Sub New(ByVal OldState As SectionPanel.Orientations, _
                   ByVal NewState As SectionPanel.Orientations)
        MyBase.New(OldState, NewState)
    End Sub
End Class

#End Region


End Namespace
