' Holds the application's current language state as shared members of a class derived from
' Language. LanguageISO resolves a two-letter code once and caches it, trying the registry, then
' the OS culture, then fixed fallbacks. LanguageId and DefaultLanguageId are derived from that
' code. LanguageSettingsDir and IsUseOwnDictionary are tied to persisted settings, and changing
' the directory clears the lazily created Translation object. Option Compare Text makes every
' string comparison here case-insensitive.
Option Compare Text

Namespace World
    Public Class Current
        Inherits Language
        Private Shared mIsUseOwnDictionary As Boolean
        Public Shared Property IsUseOwnDictionary As Boolean
            Get
                Return mIsUseOwnDictionary
            End Get
            Set(value As Boolean)
                ' Returns early when the value is unchanged, so the setting is written only on a
                ' real change.
                If mIsUseOwnDictionary = value Then Exit Property
                mIsUseOwnDictionary = value
                SetSettingsBooleanValue("UseOwnDictionary", value)
            End Set
        End Property
        Private Shared mLanguageSettingsDir As NorlaRix.Data.Dir
        Public Shared Property LanguageSettingsDir As NorlaRix.Data.Dir
            Get
                Return mLanguageSettingsDir
            End Get
            Set(value As NorlaRix.Data.Dir)
                If mLanguageSettingsDir = value Then Exit Property
                mLanguageSettingsDir = value
                If value Is Nothing = False Then
                    ' Reads the stored flag straight into the field, bypassing the property setter
                    ' so the value just read is not written back.
                    mIsUseOwnDictionary = GetSettingsBooleanValue("UseOwnDictionary")
                End If
                ' Runs on every change, including a change to Nothing, so nothing held by
                ' Translation carries over from the previous directory.
                Translation.Clear()
            End Set
        End Property
        Private Shared mTranslation As LanguageTranslation
        Public Shared ReadOnly Property Translation As LanguageTranslation
            Get
                ' Created on first access and reused afterwards.
                If mTranslation Is Nothing Then
                    mTranslation = New LanguageTranslation
                End If
                Return mTranslation
            End Get
        End Property
        Private Shared mCultureId As String
        Private Shared Property CultureId As String
            Get
                ' Comparing a String with = Nothing is also true for an empty string, so an empty
                ' value is recomputed from the current culture; for example, it-IT gives IT.
                If mCultureId = Nothing Then
                    mCultureId = Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName.ToUpper
                End If
                Return mCultureId
            End Get
            Set(value As String)
                mCultureId = value
            End Set
        End Property
        Private Shared mLanguageISO As String
        Public Shared Property LanguageISO As String
            Get
                Try
                    ' With no application name, an empty string is returned without caching, so
                    ' resolution runs again once a name exists.
                    If NorlaRix.Application.Name = String.Empty Then Return String.Empty
                    ' Tries the registry value under the application's path first, then the
                    ' culture code if FromISO recognises it, and otherwise EN. For example, with
                    ' no registry entry and culture de-CH, CultureId is DE and is used when
                    ' FromISO knows it. The result is cached until the setter replaces it.
                    If mLanguageISO = "" Then
                        If NorlaRix.Application.RegistryPath > "" Then
                            mLanguageISO = NorlaRix.Registry.Get(NorlaRix.Application.RegistryPath, "Language", "")
                        End If
                        If mLanguageISO = "" Then
                            If Language.FromISO(CultureId) = LanguageIds.Empty Then
                                mLanguageISO = "EN"
                            Else
                                mLanguageISO = CultureId
                            End If
                        End If
                    End If
                    If mLanguageISO = "" Then
                        mLanguageISO = "IT"
                    End If
                Catch ex As Exception
                    ' Any exception during resolution leaves IT as the cached code.
                    mLanguageISO = "IT"
                End Try
                Return mLanguageISO
            End Get
            Set(value As String)
                ' Stored in upper case and persisted only when the application has a registry
                ' path; otherwise the choice lasts only for the running process.
                mLanguageISO = value.ToUpper
                If NorlaRix.Application.RegistryPath > "" Then
                    NorlaRix.Registry.Set(NorlaRix.Application.RegistryPath, "Language", mLanguageISO)
                End If
            End Set
        End Property
        Public Shared Property LanguageId As LanguageIds
            Get
                Dim R As LanguageIds = FromISO(LanguageISO)
                ' An unrecognised code falls back on the first two letters of the culture name.
                ' Under Option Compare Text, de and DE both match German; any other culture
                ' returns Empty, and exceptions are swallowed.
                If R = LanguageIds.Empty Then
                    Try
                        Select Case Left(Globalization.CultureInfo.CurrentCulture.Name, 2)
                            Case "de"
                                Return LanguageIds.German
                            Case "it"
                                Return LanguageIds.Italian
                        End Select
                    Catch ex As Exception
                    End Try
                End If
                Return R
            End Get
            Set(value As LanguageIds)
                ' Converts the id back to its code, so the registry write and caching in
                ' LanguageISO apply.
                LanguageISO = ToISO(value)
            End Set
        End Property
        Private Shared mDefaultLanguageId As LanguageIds
        Public Shared Property DefaultLanguageId As LanguageIds
            Get
                ' While no default has been set, or after it is set back to Empty, the current
                ' LanguageId is returned instead.
                If mDefaultLanguageId = LanguageIds.Empty Then
                    Return LanguageId
                Else
                    Return mDefaultLanguageId
                End If
            End Get
            Set(value As LanguageIds)
                mDefaultLanguageId = value
            End Set
        End Property
    End Class
End Namespace
