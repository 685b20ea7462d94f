Namespace NorlaRix.Text
Public NotInheritable Class [String]

    Public Const Empty As String = ""

End Class
End Namespace
