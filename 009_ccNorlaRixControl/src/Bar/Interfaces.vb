Namespace Bar
    ''' <summary>
    ''' Where an item shows its image next to its text; the values follow the bound items' own.
    ''' </summary>
    Public Enum ImagePosition
        Left
        Right
        Top
        Bottom
    End Enum

    Public Enum ItemStyles
        [Default]
        ImageAndText
        TextOnlyAlways
    End Enum

    ''' <summary>
    ''' A command source such as a button: its Click can be cancelled through CommandItemArgs.
    ''' </summary>
    Public Interface ICommandItems
        Property Enabled() As Boolean
        Property Visible() As Boolean
        Event Click(ByVal sender As Object, ByVal e As CommandItemArgs)
    End Interface

    ''' <summary>
    ''' The state of one menu or toolbar item, pushed to its BoundItem on screen.
    ''' </summary>
    Public Interface IBarItem
        Property Checked() As Boolean
        Property Enabled() As Boolean
        Property Image() As Image
        ReadOnly Property Name() As String
        ReadOnly Property SubItems() As BarItemItems
        Property Text() As String
        Property Visible() As Boolean
        Property BeginGroup() As Boolean
        Property ImagePosition() As ImagePosition
        Property TipText() As String
        Property Control() As System.Windows.Forms.Control
        Property BoundItem() As Object
        Event ControlChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs)
        Event CheckedChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs)
        Event EnabledChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs)
        Event ImageChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs)
        Event TextChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs)
        Event VisibleChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs)
        Event ItemStyleChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs)
        Event BarAdded(ByVal Sender As Object, ByVal e As BarSubItemEventArgs)
        Event BarAssigned(ByVal Sender As Object, ByVal e As BarSubItemEventArgs)
        Event BarRemoved(ByVal Sender As Object, ByVal e As BarSubItemEventArgs)
    End Interface

    ''' <summary>
    ''' A bar (a group of items) of a menu, pushed to its BoundItem on screen.
    ''' </summary>
    Public Interface IBar
        Property Checked() As Boolean
        Property Enabled() As Boolean
        Property Image() As Image
        ReadOnly Property Name() As String
        ReadOnly Property Items() As BarItems
        Property Text() As String
        Property Visible() As Boolean
        Property BoundItem() As Object
        Event CheckedChanged(ByVal Sender As Object, ByVal Args As BarEventArgs)
        Event EnabledChanged(ByVal Sender As Object, ByVal Args As BarEventArgs)
        Event ImageChanged(ByVal Sender As Object, ByVal Args As BarEventArgs)
        Event TextChanged(ByVal Sender As Object, ByVal Args As BarEventArgs)
        Event VisibleChanged(ByVal Sender As Object, ByVal Args As BarEventArgs)
        Event BarAdded(ByVal Sender As Object, ByVal Args As BarItemsEventArgs)
        Event BarAssigned(ByVal Sender As Object, ByVal Args As BarItemsEventArgs)
        Event BarRemoved(ByVal Sender As Object, ByVal Args As BarItemsEventArgs)
    End Interface

    ''' <summary>
    ''' A menu page (ribbon tab, navigation pane panel) that holds bars.
    ''' </summary>
    Public Interface IMenu
        ReadOnly Property Name() As String
        Property Checked() As Boolean
        ReadOnly Property Bars() As MenuBars
        Property BoundItem() As Object
    End Interface
End Namespace

Namespace Bar.Dynamic
    Public Interface IBaseMenuControlItem
        Property Checked() As Boolean
        Property Image() As Image
        ReadOnly Property Name() As String
        Property Text() As String
    End Interface

    Public Interface INavigationPaneItem
        Inherits IBaseMenuControlItem
        Property PaneControl() As System.Windows.Forms.Control
    End Interface
End Namespace

Namespace Bar.NavigationPane
    Public Interface INavigationPanePanel
        Inherits IMenu
    End Interface

    Public Interface INavigationPaneBar
        Inherits IBar
    End Interface

    Public Interface INavigationPaneBarItem
        Inherits IBarItem
    End Interface
End Namespace

Namespace Bar.Ribbon
    Public Interface IRibbonTabItem
        Inherits IMenu
        ReadOnly Property RibbonBars() As RibbonBars
    End Interface

    Public Interface IRibbonBar
        Inherits IBar
    End Interface

    Public Interface IRibbonBarItem
        Inherits IBarItem
    End Interface

    ''' <summary>
    ''' A ribbon on screen that shows tab items built from the menu model.
    ''' </summary>
    Public Interface IRibbonControl
        Sub AddTabItem(ByVal Item As IRibbonTabItem)
        Sub AddTabItem(ByVal Item As IRibbonTabItem, ByVal Position As Integer)
        Sub RemoveTabItem(ByVal Item As IRibbonTabItem)
        Sub RemoveTabItem(ByVal Name As String)
    End Interface

    Public Class RibbonBar
        Inherits Bar
        Implements IRibbonBar
        Public Sub New(ByVal Name As String)
            MyBase.New(Name)
            SetBarItems(New RibbonBarItems(Me))
        End Sub
    End Class

    Public Class RibbonBarItem
        Inherits BarItem
        Implements IRibbonBarItem
        Public Sub New(ByVal Name As String)
            MyBase.New(Name)
            SetSubItems(New RibbonBarItemItems(Me))
        End Sub
    End Class
End Namespace
