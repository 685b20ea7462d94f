Namespace NorlaRix.Text
''' <summary>
''' The separators of the current culture, as Application gives them.
''' </summary>
Public NotInheritable Class Number

    Public Shared ReadOnly Property DecimalSeparator() As Char
        Get
            Return cc.NorlaRix.Application.DecimalSeparator
        End Get
    End Property

    Public Shared ReadOnly Property GroupSeparator() As Char
        Get
            Return cc.NorlaRix.Application.GroupSeparator
        End Get
    End Property

End Class
End Namespace
