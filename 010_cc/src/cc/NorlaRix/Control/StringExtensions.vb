Namespace cc.NorlaRix.Control
''' <summary>
''' "German text".Language("Italian text", "English text") picks the text of the application's
''' language, as cc.To.Language does.
''' </summary>
Public Module StringExtensions
    <System.Runtime.CompilerServices.Extension()> _
    Public Function Language(ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
        Return cc.To.Language(DE, IT, EN)
    End Function
End Module
End Namespace
