' Maps language ids to two-letter codes and display names, and keeps the process-wide current
' language. LanguageMaster lazily builds one Language entry per enum value and opens the picker
' dialog. Language converts between ids, ISO codes and names, and renders names in the current
' language by default. Current holds shared state that resolves the active language from the
' registry, then the system culture, then English, and saves changes back to the registry. Option
' Compare Text makes string comparisons here case-insensitive.
Option Compare Text
Option Explicit On 
Option Strict On

Imports cc.NorlaRix
Imports Microsoft.VisualBasic

Namespace Country.Language
Public Class LanguageMaster

  Private Shared mLanguages As LanguageCollection
  Public Shared ReadOnly Property Languages() As LanguageCollection
    Get
      ' The list is built only on the first read; every later caller gets the same shared list, so
      ' changes made by one caller are seen by all.
      If mLanguages Is Nothing Then
        mLanguages = New LanguageCollection
        For Each Item As LanguageIds In cc.NorlaRix.Cln.Enum.Items(Of LanguageIds)
          ' Each entry gets only its id; its Text is resolved lazily on first read, in whatever
          ' language is current at that moment.
          Dim Add As New Language(Item)
          mLanguages.Add(Add)
        Next
      End If
      Return mLanguages
    End Get
  End Property

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: NorlaRix.SelectLanguage
  ' Code........: codeLanguageSelect
  ' Description.: asks for a Language
  '-------------------------------------------------------------------------------------------------------------------
  Public Shared Function SelectLanguage() As LanguageIds
    ' A new dialog is created on every call, and Fill must run before ShowDialog so that the
    ' current language is preselected. If the user cancels, the preselected value is returned.
    Dim Dialog As New LanguageDialog
    Dialog.Fill()
    Dialog.ShowDialog()
    Return Dialog.GetData
  End Function
End Class

Public Class LanguageCollection
  Inherits List(Of Language)

  Public Function ToStringCollection() As String()
    ' An empty list yields an empty array rather than Nothing.
    If Me.Count = 0 Then Return New String() {}
    ToStringCollection = New String(Me.Count - 1) {}
    For i As Integer = 0 To Me.Count - 1
      ' Reading Text triggers the lazy ToText lookup, so this fixes each entry's name to the
      ' language current at the time of the call.
      ToStringCollection(i) = Me(i).Text
    Next
  End Function

End Class

Public Class Language

  ''' <summary>
  ''' Leaves the id at the enum's default numeric value.
  ''' </summary>
  Public Sub New()
  End Sub

  Public Sub New(ByVal LanguageId As LanguageIds)
    mLanguageId = LanguageId
  End Sub

  'LanguageId
  Private mLanguageId As LanguageIds
  Public Property LanguageId() As LanguageIds
    Get
      Return mLanguageId
    End Get
    Set(ByVal Value As LanguageIds)
      mLanguageId = Value
    End Set
  End Property

  'LanguageISO
  Public Property LanguageISO() As String
    Get
      ' Derived from the id on every read rather than stored.
      Return ToISO(LanguageId)
    End Get
    Set(ByVal Value As String)
      ' Unknown codes store Empty; for example "xx" gives Empty, while "lb" gives German.
      mLanguageId = FromISO(Value)
    End Set
  End Property

  'Text
  Private mText As String
  Public Property Text() As String
    Get
      ' An empty cache is filled once from the id. Later changes to LanguageId or to the current
      ' language do not update it, unless Text is first set back to "".
      If mText = "" Then mText = ToText(LanguageId)
      Return mText
    End Get
    Set(ByVal Value As String)
      mText = Value
    End Set
  End Property

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: ToISO
  ' Code........: codeToISO
  '-------------------------------------------------------------------------------------------------------------------
  Public Shared Function ToISO(ByVal LanguageId As LanguageIds) As String

    ' Ids outside the six named cases fall back to their enum member name.
    Select Case LanguageId
      Case LanguageIds.German : Return "DE"
      Case LanguageIds.Italian : Return "IT"
      Case LanguageIds.English : Return "EN"
      Case LanguageIds.French : Return "FR"
      Case LanguageIds.Spanish : Return "ES"
      Case LanguageIds.Portuguese : Return "PT"
      Case LanguageIds.Empty : Return String.Empty
      Case Else : Return LanguageId.ToString
    End Select
  End Function

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: FromISO
  ' Code........: codeFromISO
  '-------------------------------------------------------------------------------------------------------------------
  Public Shared Function FromISO(ByVal ISOCode As String) As LanguageIds

    ' ToUpper is called on ISOCode, so it must not be Nothing. Several codes fold into one id, so
    ' ToISO(FromISO("MT")) gives "IT", while round trips through the six main codes are exact.
    Select Case ISOCode.ToUpper
      Case "DE", "LB" : Return LanguageIds.German
      Case "EN" : Return LanguageIds.English
      Case "IT", "MT", "SC" : Return LanguageIds.Italian
      Case "FR" : Return LanguageIds.French
      Case "ES" : Return LanguageIds.Spanish
      Case "PT" : Return LanguageIds.Portuguese
      Case Else : Return LanguageIds.Empty
    End Select
  End Function

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: SystemCultureId
  ' Code........: codeSystemCultureId
  '-------------------------------------------------------------------------------------------------------------------
  Public Shared ReadOnly Property SystemCultureId() As String
    Get
      ' For example, a culture code of "de" becomes "DE".
      Return System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName.ToUpper
    End Get
  End Property

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: ToText
  ' Code........: codeToText
  '-------------------------------------------------------------------------------------------------------------------
  Public Shared Function ToText(ByVal ISOCode As String) As String
    ' An unknown code maps to Empty and so yields an empty string.
    Return ToText(FromISO(ISOCode))
  End Function
  Public Shared Function ToText(ByVal LanguageId As LanguageIds) As String
    ' Renders the name in the current application language, read from Current.
    Return ToText(LanguageId, Current.LanguageId)
  End Function
  Public Shared Function ToText(ByVal LanguageId As LanguageIds, ByVal TargetLanguage As LanguageIds) As String
    ' Only German and Italian targets have translation tables; any other target, English included,
    ' returns the enum member name, so ToText(Italian, English) gives "Italian".
    Select Case TargetLanguage
      Case LanguageIds.German
        Select Case LanguageId
          Case LanguageIds.German : Return "Deutsch"
          Case LanguageIds.English : Return "Englisch"
          Case LanguageIds.Italian : Return "Italienisch"
          Case LanguageIds.French : Return "Französisch"
          Case LanguageIds.Spanish : Return "Spanisch"
          Case LanguageIds.Portuguese : Return "Portugiesisch"
          Case LanguageIds.Empty : Return String.Empty
          Case Else : Return LanguageId.ToString
        End Select
      Case LanguageIds.Italian
        Select Case LanguageId
          Case LanguageIds.German : Return "Tedesco"
          Case LanguageIds.English : Return "Inglese"
          Case LanguageIds.Italian : Return "Italiano"
          Case LanguageIds.French : Return "Francese"
          Case LanguageIds.Spanish : Return "Spagnolo"
          Case LanguageIds.Portuguese : Return "Portoghese"
          Case LanguageIds.Empty : Return String.Empty
          Case Else : Return LanguageId.ToString
        End Select
      Case Else
        Return LanguageId.ToString
    End Select
  End Function


  Public Function [To](ByVal DE As String,
                       ByVal IT As String,
                       ByVal EN As String
                       ) As String
    ' Picks one of the three strings according to this instance's id, cast by numeric value to the
    ' application enum.
    Return [cc].To.CLanguage(CType(Me.LanguageId, World.LanguageIds), DE, IT, EN)
  End Function
End Class

''' <summary>
''' Every member of Current is Shared, so the active language is a single process-wide value rather
''' than a per-instance one.
''' </summary>
Public Class Current
  Inherits Language

  Private Shared mCultureId As String
  Private Shared Property CultureId As String
    Get
      ' For a String, comparing with Nothing is also True for "", so the culture is read on first
      ' use and cached afterwards.
      If mCultureId = Nothing Then mCultureId = System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName.ToUpper
      Return mCultureId
    End Get
    Set(ByVal Value As String)
      mCultureId = Value
    End Set
  End Property

  Private Shared mLanguageISO As String
  Public Shared Property LanguageISO() As String
    Get
      ' Resolution order: stored registry value, then the culture code if FromISO recognizes it,
      ' then "EN". For example, with nothing stored, culture "fr" keeps "FR", while culture "ja"
      ' maps to Empty and becomes "EN".
      If mLanguageISO = "" Then
        ' The registry is consulted only when a registry path is configured, since any non-empty
        ' path compares greater than "".
        If cc.NorlaRix.Application.RegistryPath > "" Then mLanguageISO = Registry.Get(cc.NorlaRix.Application.RegistryPath, "Language", "")
        If mLanguageISO = "" Then
          If Language.FromISO(CultureId) = LanguageIds.Empty Then
            mLanguageISO = "EN"
          Else
            mLanguageISO = CultureId
          End If
        End If
      End If
      Return mLanguageISO
    End Get
    Set(ByVal ISO As String)
      ' Stored uppercased and saved to the registry when a path is configured; a Nothing value
      ' would throw on ToUpper.
      mLanguageISO = ISO.ToUpper
      If cc.NorlaRix.Application.RegistryPath > "" Then Registry.Set(cc.NorlaRix.Application.RegistryPath, "Language", mLanguageISO)
    End Set
  End Property
  Public Shared Property LanguageId() As LanguageIds
    Get
      Return Language.FromISO(LanguageISO)
    End Get
    Set(ByVal LanguageId As LanguageIds)
      ' Setting Empty stores "" and saves it, so the next read resolves the language again from
      ' the registry and the culture.
      LanguageISO = Language.ToISO(LanguageId)
    End Set
  End Property

  Private Shared mDefaultLanguageId As LanguageIds
  Public Shared Property DefaultLanguageId() As LanguageIds
    Get
      ' Empty means unset, so the default follows the current language until a value is assigned
      ' explicitly.
      If mDefaultLanguageId = LanguageIds.Empty Then Return LanguageId
      Return mDefaultLanguageId
    End Get
    Set(ByVal value As LanguageIds)
      mDefaultLanguageId = value
    End Set
  End Property

End Class
End Namespace
