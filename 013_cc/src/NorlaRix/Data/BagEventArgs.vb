' Event arguments that carry a Bag to handlers; the before-event variant adds a public Cancel flag
' that handlers can set.
Imports System
Namespace NorlaRix.Data
    Public Class BagEventArgs : Inherits EventArgs

        Public ReadOnly Bag As Bag

        Public Sub New(ByVal Bag As Bag)
            Me.Bag = Bag
        End Sub
    End Class

    Public Class BagBeforeEventArgs : Inherits BagEventArgs
        Public Cancel As Boolean
        Public Sub New(ByVal Bag As Bag)
            MyBase.New(Bag)
        End Sub
    End Class
End Namespace
