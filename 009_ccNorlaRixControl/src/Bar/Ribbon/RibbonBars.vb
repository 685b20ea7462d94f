' Ribbon versions of the bar and bar item collections. Their constructors only restrict the owner
' to ribbon interfaces and defer everything else to the base class.
Imports System.Diagnostics.Debug

Namespace Bar.Ribbon
    Public Class RibbonBars
        Inherits MenuBars

        Sub New(ByVal RibbonBarTabItem As IRibbonTabItem)
            MyBase.New(RibbonBarTabItem)
        End Sub
    End Class

    Public Class RibbonBarItems
        Inherits BarItems

        Sub New(ByVal RibbonBar As IRibbonBar)
            MyBase.New(RibbonBar)
        End Sub
    End Class
End Namespace
