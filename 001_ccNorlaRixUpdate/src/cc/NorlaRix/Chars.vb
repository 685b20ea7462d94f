' Returns reusable string pieces: one newline sequence, two in a row, and a single double-quote
' character.
Namespace cc.NorlaRix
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
