' Holds the child items of one bar item and keeps a reference to that owning item in Bar.
Imports System.ComponentModel
Imports cc.NorlaRix.Cln

Namespace Bar
Public Class BarItemItems
  Inherits GenericList(Of IBarItem)

#Region "Privates"
	Private mBar As IBarItem
#End Region

#Region "Constructor"
  Public Sub New(ByVal Bar As IBarItem)
    mBar = Bar
  End Sub

#End Region

#Region "Properties"
  Public ReadOnly Property Bar As IBarItem
    Get
      Return mBar
    End Get
  End Property

  ''' <summary>
  ''' Clear and both Sort overloads only pass through to GenericList; the attribute hides them from
  ''' IntelliSense without changing their behaviour.
  ''' </summary>
  <EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Sub Clear()
    MyBase.Clear()
	End Sub

  <EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Sub Sort()
    MyBase.Sort()
  End Sub

  <EditorBrowsable(EditorBrowsableState.Never)>
	Public Overloads Sub Sort(ByVal Comparer As Collections.Generic.IComparer(Of IBarItem))
    MyBase.Sort(Comparer)
  End Sub
#End Region

End Class

End Namespace
