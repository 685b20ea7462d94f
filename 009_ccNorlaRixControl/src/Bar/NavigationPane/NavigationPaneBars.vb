' Navigation pane versions of the bar, bar item and bar-item-item collections. Each constructor
' only narrows its owner parameter to the matching navigation pane interface and passes that owner
' unchanged to the base constructor, which stores it.
Imports System.Diagnostics.Debug

Namespace Bar.NavigationPane
    Public Class NavigationPaneBars
        Inherits MenuBars

        Sub New(ByVal NavigationPaneBarTabItem As INavigationPanePanel)
            MyBase.New(NavigationPaneBarTabItem)
        End Sub
    End Class

    Public Class NavigationPaneBarItems
        Inherits BarItems

        Sub New(ByVal NavigationPaneBar As INavigationPaneBar)
            MyBase.New(NavigationPaneBar)
        End Sub
    End Class

    Public Class NavigationPaneBarItemItems
        Inherits BarItemItems

        Sub New(ByVal NavigationPaneBarItem As INavigationPaneBarItem)
            MyBase.New(NavigationPaneBarItem)
        End Sub
    End Class
End Namespace
