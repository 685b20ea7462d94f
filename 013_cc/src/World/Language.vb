Option Compare Text

Namespace World
''' <summary>
''' The World form of Country.Language.Language: the same language, taken and given as
''' World.LanguageIds and named in the language of World.Current. It also keeps the language
''' settings (such as UseOwnDictionary) in Current.LanguageSettingsDir.
''' </summary>
Public Class Language
  Inherits Country.Language.Language

  Public Sub New()
  End Sub

  Public Sub New(LanguageId As LanguageIds)
    MyBase.New(CType(LanguageId, Country.Language.LanguageIds))
  End Sub

  Public Overloads Shared Function ToISO(LanguageId As LanguageIds) As String
    Return Country.Language.Language.ToISO(CType(LanguageId, Country.Language.LanguageIds))
  End Function

  ''' <summary>
  ''' Unknown codes give Empty (0).
  ''' </summary>
  Public Shadows Shared Function FromISO(ISOCode As String) As LanguageIds
    Return CType(Country.Language.Language.FromISO(ISOCode), LanguageIds)
  End Function

  Public Overloads Shared Function ToText(LanguageId As LanguageIds) As String
    Return ToText(LanguageId, Current.LanguageId)
  End Function

  Public Overloads Shared Function ToText(LanguageId As LanguageIds, TargetLanguage As LanguageIds) As String
    Return Country.Language.Language.ToText(CType(LanguageId, Country.Language.LanguageIds), CType(TargetLanguage, Country.Language.LanguageIds))
  End Function

  ''' <summary>
  ''' The file of the language settings in Current.LanguageSettingsDir.
  ''' </summary>
  Public Const SettingsFileName As String = "Language.Settings.Xml"

  ''' <summary>
  ''' False while no LanguageSettingsDir is set.
  ''' </summary>
  Protected Shared Function GetSettingsBooleanValue(Name As String) As Boolean
    If Current.LanguageSettingsDir Is Nothing Then Return False
    Using Box As New NorlaRix.Data.DataBox("Settings", Current.LanguageSettingsDir.File(SettingsFileName))
      Return Box.BooleanValue(Name)
    End Using
  End Function

  ''' <summary>
  ''' Nothing is kept while no LanguageSettingsDir is set.
  ''' </summary>
  Protected Shared Sub SetSettingsBooleanValue(Name As String, Value As Boolean)
    If Current.LanguageSettingsDir Is Nothing Then Exit Sub
    Using Box As New NorlaRix.Data.DataBox("Settings", Current.LanguageSettingsDir.File(SettingsFileName))
      Box.BooleanValue(Name) = Value
      Box.SaveToFile()
    End Using
  End Sub

End Class
End Namespace
