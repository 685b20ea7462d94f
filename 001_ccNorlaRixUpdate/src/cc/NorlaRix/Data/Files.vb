' A plain list of File objects with no members beyond List's.
Namespace cc.NorlaRix.Data
    Public Class Files
        Inherits List(Of File)

    End Class
End Namespace
