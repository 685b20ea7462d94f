' Shared helpers returning a platform newline, two newlines in a row, or one double-quote
' character.
Namespace NorlaRix
Public Class Chars
    Public Shared Function NL() As String
        Return vbNewLine
    End Function
    Public Shared Function NLnl() As String
        Return vbNewLine & vbNewLine
    End Function
    Public Shared Function QM() As String
        Return """"
    End Function
End Class
End Namespace
