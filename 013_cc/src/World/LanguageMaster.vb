' Provides a shared list of every language and a modal dialog for picking one.
Namespace World
Public Class LanguageMaster

  Private Shared mLanguages As LanguageCollection
  Public Shared ReadOnly Property Languages As LanguageCollection
    Get
      ' Built on first read with one Language per LanguageIds value, then reused for all later
      ' reads.
      If mLanguages Is Nothing Then
        mLanguages = New LanguageCollection
        For Each nr In NorlaRix.Cln.[Enum].Items(Of LanguageIds)()
          Dim l As New Language(nr)
          mLanguages.Add(l)
        Next
      End If
      Return mLanguages
    End Get
  End Property

  Public Shared Function SelectLanguage() As LanguageIds
    Dim D As New Country.Language.LanguageDialog
    D.Fill()
    D.ShowDialog()
    Return D.GetData
  End Function

End Class

Public Class LanguageCollection : Inherits List(Of Language)

  Public Function ToStringCollection() As String()
    ' An empty collection gives an empty array rather than Nothing.
    If Count = 0 Then Return New String() {}
    Dim res(Count - 1) As String
    For i = 0 To Count - 1
      res(i) = Item(i).Text
    Next
    Return res
  End Function
End Class

End Namespace
