' Holds one piece of text tagged with a language and moves it into and out of a DataBox, whose
' name is the language code and whose "Text" value holds the string. FromBox and ToBox(Box) both
' remember the box they used, so the parameterless ToBox writes back into that same box instead of
' creating a new one.
Option Compare Text
Option Explicit On 
Option Strict On

Imports cc.NorlaRix.Data

Namespace NorlaRix.Text
Public Class TextItem

  Public Sub New()
  End Sub

  Public Sub New(ByVal Text As String)
    Me.Text = Text
  End Sub

  Public Sub New(ByVal Text As String, ByVal LanguageId As Country.Language.LanguageIds)
    Me.Text = Text
    Me.Language = New Country.Language.Language(LanguageId)
  End Sub

  Public Sub New(ByVal Box As DataBox)
    FromBox(Box)
  End Sub

  'Text
  Private mText As String
  Public Property Text() As String
    Get
      Return mText
    End Get
    Set(ByVal Text As String)
      mText = Text
    End Set
  End Property

  'Language
  Private mLanguage As Country.Language.Language
  Public Property Language() As Country.Language.Language
    Get
      ' Never returns Nothing; a default Language is created on first read.
      If mLanguage Is Nothing Then mLanguage = New Country.Language.Language
      Return mLanguage
    End Get
    Set(ByVal Language As Country.Language.Language)
      mLanguage = Language
    End Set
  End Property

#Region " Box "
  Private Box As DataBox

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: FromBox
  ' Code........: codeFromBox
  '-------------------------------------------------------------------------------------------------------------------
  Public Sub FromBox(ByVal Box As DataBox)
    Me.Box = Box
    mText = Box.TextValue("Text")
    ' The box name is read as an ISO code, so an unrecognized name gives a language of Empty.
    mLanguage = New Country.Language.Language(Country.Language.Language.FromISO(Box.Name))
  End Sub


  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: ToBox
  ' Code........: codeToBox
  '-------------------------------------------------------------------------------------------------------------------
  Public Function ToBox() As DataBox
    ' A box is created only on the first call; later changes to Language do not rename an existing
    ' box.
    If Box Is Nothing Then
      Dim ISO As String = Me.Language.LanguageISO
      ' An empty code, as for an Empty language, falls back to the application's language code so
      ' the new box still gets a name.
      If ISO = "" Then ISO = Application.LanguageISO
      Box = New DataBox(ISO)
    End If
    Return ToBox(Box)
  End Function

  '-------------------------------------------------------------------------------------------------------------------
  ' Name........: ToBox
  ' Code........: codeToBox
  '-------------------------------------------------------------------------------------------------------------------
  Public Function ToBox(ByVal Box As DataBox) As DataBox
    ' Replaces the remembered box, so later parameterless ToBox calls write into this one.
    Me.Box = Box
    Me.Box.TextValue("Text") = Me.Text
    Return Me.Box
  End Function
#End Region

End Class
End Namespace
