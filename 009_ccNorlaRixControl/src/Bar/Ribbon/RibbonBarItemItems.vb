' A ribbon item collection whose constructor requires a ribbon bar item as its owner.
Namespace Bar.Ribbon
    Public Class RibbonBarItemItems
        Inherits BarItemItems

        Sub New(ByVal RibbonBarItem As IRibbonBarItem)
            MyBase.New(RibbonBarItem)
        End Sub
    End Class
End Namespace
