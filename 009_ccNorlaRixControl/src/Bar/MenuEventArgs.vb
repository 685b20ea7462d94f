' Event data for menu notifications. The base class carries the menu that raised the event, and
' the derived class adds the specific bar involved. Both values are set once in constructors and
' are read-only afterward.
Imports System

Namespace Bar
    Public Class MenuEventArgs
        Inherits EventArgs

        Private mMenu As IMenu

        Sub New(ByVal Menu As IMenu)
            mMenu = Menu
        End Sub

        Public ReadOnly Property Menu As IMenu
            Get
                Return mMenu
            End Get
        End Property
    End Class

    Public Class MenuBarEventArgs
        Inherits MenuEventArgs

        Private mBar As IBar

        Sub New(ByVal Menu As IMenu, ByVal Bar As IBar)
            ' Menu storage is delegated to the base class, so the Menu property works the same on
            ' both types.
            MyBase.New(Menu)
            mBar = Bar
        End Sub

        Public ReadOnly Property Bar As IBar
            Get
                Return mBar
            End Get
        End Property
    End Class
End Namespace
