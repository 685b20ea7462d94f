' Event data carrying the bar item that raised a change; BarItem creates one per event through its
' Args helper.
Namespace Bar
Public Class BarItemEventArgs
	Inherits EventArgs

	Private mBar As IBarItem

#Region "Construtor"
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

#End Region
End Class
End Namespace
