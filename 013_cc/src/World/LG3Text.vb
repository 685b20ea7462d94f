' Holds German, Italian and English texts side by side and picks one by language. An LG3Texts
' object carries the display and print language that each LG3Text reads through its Parent, so
' changing those fields switches every text sharing that parent at once. LG3TextValues and
' LG3TextValue fit these texts into the base TextValues list, each value owning one LG3Text tied
' to the list's LG3Texts. When Current.IsUseOwnDictionary is set, Text and Print ignore those
' languages and ask Current.Translation with the application language instead.
Option Compare Text

Imports cc.NorlaRix

Namespace World
Public Class LG3TextValues : Inherits NorlaRix.Text.TextValues

  Public ReadOnly LG3Texts As LG3Texts
  ''' <summary>
  ''' Chooses which slot LG3TextValue.Text writes to, while reading goes through
  ''' LG3Texts.LanguageId, so the two can differ.
  ''' </summary>
  Public LanguageId As LanguageIds = NorlaRix.Application.LanguageId
  Public Sub New(LG3Texts As LG3Texts)
    Me.LG3Texts = LG3Texts
  End Sub

  Public Shadows Function Add(Name As String, DE As String, IT As String, EN As String) As LG3TextValue
    Dim T As New LG3TextValue(Me, DE, IT, EN)
    T.Name = Name
    Add(T)
    Return T
  End Function

  Public Shadows Sub Add(Item As LG3TextValue)
    MyBase.Add(Item)
  End Sub

  Public Shadows Function AddEmptyValue() As LG3TextValue
    Dim V = New LG3TextValue(Me, String.Empty, String.Empty, String.Empty)
    MyBase.Add(V)
    Return V
  End Function

  Public Shadows Function GetPrintText(Name As String) As String
    Return GetPrintText(Name, String.Empty)
  End Function

  ''' <summary>
  ''' Linear scan returning Print of the first value whose name matches; under Option Compare Text
  ''' the match ignores case, so "Title" finds "TITLE". Returns DefaultText when no name matches.
  ''' </summary>
  Public Shadows Function GetPrintText(Name As String, DefaultText As String) As String
    For Each V As LG3TextValue In Me
      If V.Name = Name Then
        Return V.LG3Text.Print
      End If
    Next
    Return DefaultText
  End Function

End Class

Public Class LG3TextValue : Inherits NorlaRix.Text.TextValue

  Private ReadOnly Parent As LG3TextValues
  Public Sub New(Parent As LG3TextValues, DE As String, IT As String, EN As String)
    MyBase.New(Parent)
    Me.Parent = Parent
    LG3Text = New LG3Text(Parent.LG3Texts, DE, IT, EN)
  End Sub

  Public ReadOnly LG3Text As LG3Text
  ''' <summary>
  ''' Reads from the owned LG3Text rather than the base; the setter fills only the slot for the
  ''' list's LanguageId, leaves the other two unchanged, then also stores the value in the base.
  ''' </summary>
  Public Overrides Property Text As String
    Get
      Return LG3Text.Text
    End Get
    Set(value As String)
      Select Case Parent.LanguageId
        Case LanguageIds.German : LG3Text.DE = value
        Case LanguageIds.Italian : LG3Text.IT = value
        Case Else : LG3Text.EN = value
      End Select
      MyBase.Text = value
    End Set
  End Property

End Class

Public Class LG3Texts
  Public LanguageId As LanguageIds
  Public PrintLanguageId As LanguageIds
  Public Sub New()
    Me.LanguageId = NorlaRix.Application.LanguageId
  End Sub

  Public Sub New(LanguageId As LanguageIds)
    Me.LanguageId = LanguageId
  End Sub

  Public Function Add(DE As String, IT As String, EN As String) As LG3Text
    Return New LG3Text(Me, DE, IT, EN)
  End Function

End Class

Public Class LG3Text
  Public Parent As LG3Texts
  Public DE As String
  Public IT As String
  Public EN As String

  Public Sub New(Parent As LG3Texts, DE As String, IT As String, EN As String)
    Me.Parent = Parent
    Me.DE = DE
    Me.IT = IT
    Me.EN = EN
  End Sub
  Public Sub New(Parent As LG3Texts)
    Me.New(Parent, String.Empty, String.Empty, String.Empty)
  End Sub

  Public ReadOnly Property Text As String
    Get
      ' Without the own dictionary, German and Italian pick their slot and any other language,
      ' such as French, falls to English.
      If Not Current.IsUseOwnDictionary Then
        Select Case Parent.LanguageId
          Case LanguageIds.German : Return DE
          Case LanguageIds.Italian : Return IT
          Case Else : Return EN
        End Select
      Else
        Return Current.Translation.GetTranslation(NorlaRix.Application.LanguageId, DE, IT, EN)
      End If
    End Get
  End Property

  Public ReadOnly Property Print As String
    Get
      Dim Result As String
      If Not Current.IsUseOwnDictionary Then
        ' An Empty print language means the display language is used. If the chosen slot is empty,
        ' Text is used instead: with PrintLanguageId Italian, LanguageId German and IT empty,
        ' Print returns DE.
        Dim PrintLanguageId = Parent.PrintLanguageId
        If PrintLanguageId = LanguageIds.Empty Then PrintLanguageId = Parent.LanguageId
        Select Case PrintLanguageId
          Case LanguageIds.German : Result = DE
          Case LanguageIds.Italian : Result = IT
          Case Else : Result = EN
        End Select
        If Result = String.Empty Then Result = Text
      Else
        Result = Current.Translation.GetTranslation(NorlaRix.Application.LanguageId, DE, IT, EN)
      End If
      Return Result
    End Get
  End Property

  ''' <summary>
  ''' Reads a slot directly, ignoring both the parent's languages and the own dictionary; languages
  ''' other than German and Italian give EN.
  ''' </summary>
  Default Public ReadOnly Property [To](LanguageId As LanguageIds) As String
    Get
      Select Case LanguageId
        Case LanguageIds.German : Return DE
        Case LanguageIds.Italian : Return IT
        Case Else : Return EN
      End Select
    End Get
  End Property

  Public WriteOnly Property SingleText As String
    Set(value As String)
      DE = value
      IT = value
      EN = value
    End Set
  End Property

  ''' <summary>
  ''' Passing Nothing clears all three slots.
  ''' </summary>
  Public Sub FromLG3Text(Value As LG3Text)
    If Value Is Nothing Then
      DE = String.Empty
      EN = String.Empty
      IT = String.Empty
    Else
      DE = Value.DE
      EN = Value.EN
      IT = Value.IT
    End If
  End Sub

  Public Sub FromLanguageText(Value As Country.LanguageText)
    If Value Is Nothing Then
      DE = String.Empty
      EN = String.Empty
      IT = String.Empty
    Else
      DE = Value.DE
      EN = Value.EN
      IT = Value.IT
    End If
  End Sub

  Public Function ToLanguageText() As Country.LanguageText
    Dim T As New Country.LanguageText
    T.EN = EN
    T.DE = DE
    T.IT = IT
    Return T
  End Function

  ''' <summary>
  ''' Each of DE, IT and EN must be non-Nothing here, since Replace is called on each string.
  ''' </summary>
  Public Sub Replace(OldValue As String, NewValue As String)
    DE = DE.Replace(OldValue, NewValue)
    IT = IT.Replace(OldValue, NewValue)
    EN = EN.Replace(OldValue, NewValue)
  End Sub

  ''' <summary>
  ''' The copy gets its own slots but shares the same Parent, so it follows that parent's languages.
  ''' </summary>
  Public Function Clone() As LG3Text
    Return New LG3Text(Parent, DE, IT, EN)
  End Function

  ''' <summary>
  ''' Under VB string comparison a Nothing slot also counts as empty.
  ''' </summary>
  Public Function IsEmpty() As Boolean
    Return DE = String.Empty AndAlso IT = String.Empty AndAlso EN = String.Empty
  End Function

  Public Shared Function Empty() As LG3Text
    ' Uses a fresh LG3Texts, whose language is the application language at the time of the call.
    Return Empty(New LG3Texts)
  End Function

  Public Shared Function Empty(Parent As LG3Texts) As LG3Text
    Return New LG3Text(Parent, String.Empty, String.Empty, String.Empty)
  End Function

  Public Sub FromBox(Box As NorlaRix.Data.DataBox)
    DE = Box.TextValue("DE")
    IT = Box.TextValue("IT")
    EN = Box.TextValue("EN")
  End Sub

  Public Sub ToBox(Box As NorlaRix.Data.DataBox)
    ' The box is cleared before the keys DE, IT and EN are written, the same keys FromBox reads
    ' back.
    Box.Clear()
    Box.TextValue("DE") = DE
    Box.TextValue("IT") = IT
    Box.TextValue("EN") = EN
  End Sub

End Class
End Namespace
