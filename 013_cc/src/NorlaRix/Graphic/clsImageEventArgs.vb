' Event arguments carrying one image, where the before-variant adds a public Cancel flag that
' handlers can set.
Imports System.Drawing
Namespace NorlaRix.Graphic
Public Class ImageEventArgs
  Inherits System.EventArgs
  Public ReadOnly Image As Image

  Public Sub New(ByVal Image As Image)
    Me.Image = Image
  End Sub

End Class
Public Class ImageBeforeEventArgs
  Inherits ImageEventArgs
  Public Cancel As Boolean
  Public Sub New(ByVal Image As Image)
    MyBase.New(Image)
  End Sub
End Class
End namespace
