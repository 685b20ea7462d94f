' Top level of one assembly's text tree: it hands out component and language nodes, each wrapping
' the child box of its own box under the given key.
Option Compare Text

Namespace NorlaRix.Text.Texts
Public Class Assemblies
    Inherits TextProviderBaseClass

    Friend Sub New(ByVal Parent As TextProviderBaseClass, ByVal TextProvider As TextProvider, ByVal Box As cc.NorlaRix.Data.DataBox, ByVal Id As String)
        MyBase.New(Nothing, TextProvider, Box, Id)
    End Sub

    Default Public ReadOnly Property Component(ByVal Id As String) As Components
        Get
            ' An empty or Nothing key maps to the child box named "Component".
            If Id = "" Then Id = "Component"
            Return New Components(Me, TextProvider, Box.Box(Id), Id)
        End Get
    End Property

    Public ReadOnly Property Language(ByVal Id As String) As Languages
        Get
            If Id = "" Then Id = "Default"
            Return New Languages(Me, TextProvider, Box.Box(Id), Id)
        End Get
    End Property
End Class
End Namespace
