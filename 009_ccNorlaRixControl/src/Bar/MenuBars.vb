' A list of bars tied to the single menu that owns them; that menu is fixed at construction and
' exposed read-only. Clear and both Sort overloads are shadowed only to hide them from code
' completion, and each simply forwards to the base list.
Imports System
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Diagnostics.Debug

Namespace Bar
    Public Class MenuBars
        Inherits Cln.GenericList(Of IBar)

        Private mMenu As IMenu

        Sub New(ByVal Menu As IMenu)
            mMenu = Menu
        End Sub

        Public ReadOnly Property Menu As IMenu
            Get
                Return mMenu
            End Get
        End Property

        ''' <summary>
        ''' Shadowing here changes no behavior. A call through a base-typed reference reaches the
        ''' same base method.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Shadows Sub Clear()
            MyBase.Clear()
        End Sub

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Shadows Sub Sort()
            MyBase.Sort()
        End Sub

        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Shadows Sub Sort(ByVal Comparer As IComparer(Of IBar))
            MyBase.Sort(Comparer)
        End Sub
    End Class
End Namespace
