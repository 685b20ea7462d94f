' One component node in the text tree; components nest to any depth through the indexer, and each
' child, whether component or language, gets this node as its Parent so type marking climbs back
' up.
Option Compare Text

Namespace NorlaRix.Text.Texts
Public Class Components
    Inherits TextProviderBaseClass

    Friend Sub New(ByVal Parent As TextProviderBaseClass, ByVal TextProvider As TextProvider, ByVal Box As cc.NorlaRix.Data.DataBox, ByVal Id As String)
        MyBase.New(Parent, TextProvider, Box, Id)
    End Sub

    Default Public ReadOnly Property Component(ByVal Id As String) As Components
        Get
            If Id = "" Then Id = "Component"
            Return New Components(Me, TextProvider, Box.Box(Id), Id)
        End Get
    End Property

    Public ReadOnly Property Language(ByVal Id As String) As Languages
        Get
            ' An empty key selects the "Default" language box.
            If Id = "" Then Id = "Default"
            Return New Languages(Me, TextProvider, Box.Box(Id), Id)
        End Get
    End Property

End Class
End Namespace
