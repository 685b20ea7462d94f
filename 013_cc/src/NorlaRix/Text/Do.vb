Namespace NorlaRix.Text
Public NotInheritable Class [Do]

    ''' <summary>
    ''' Replaces every Find in Text by Value, ignoring case, so "[Year]" also finds "[year]".
    ''' Empty text comes back as it is.
    ''' </summary>
    Public Shared Function Replace(ByVal Text As String, ByVal Find As String, ByVal Value As String) As String
        If Text = "" OrElse Find = "" Then Return Text
        Return Microsoft.VisualBasic.Strings.Replace(Text, Find, Value, 1, -1, CompareMethod.Text)
    End Function

    ''' <summary>
    ''' German umlauts and sharp s written out: "Größe" gives "Groesse".
    ''' </summary>
    Public Shared Function ReplaceUmlaute(ByVal Text As String) As String
        If Text = "" Then Return Text
        Return Text.Replace("ä", "ae").Replace("ö", "oe").Replace("ü", "ue") _
                   .Replace("Ä", "Ae").Replace("Ö", "Oe").Replace("Ü", "Ue").Replace("ß", "ss")
    End Function

End Class
End Namespace
