' Extends the item event data with the child item that was added, assigned or removed, while Bar
' holds the parent.
Namespace Bar
Public Class BarSubItemEventArgs
	Inherits BarItemEventArgs

	Private mItem As IBarItem

#Region "Constructor"
  Public Sub New(ByVal Bar As IBarItem, ByVal Item As IBarItem)
		MyBase.New(Bar)
		mItem = Item
  End Sub
#End Region

#Region "Properties"
  Public ReadOnly Property Item As IBarItem
    Get
      Return mItem
    End Get
  End Property
#End Region
End Class
End Namespace
