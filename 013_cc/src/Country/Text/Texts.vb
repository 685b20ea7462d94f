' Holds one text per language, keyed by language id, and picks the text to show for the user's
' language, falling back to a default language. Both languages are resolved lazily from the
' current language settings unless they are set explicitly or restored by FromBox. FromBox and
' ToBox move the texts and both language codes to and from a DataBox. ToBox reuses the box last
' read, so a round trip writes back into it. The shared [Of] helpers choose among German, Italian
' and English literals, and Option Compare Text makes the string comparisons here
' case-insensitive.
Option Compare Text

Imports cc.Country.Language
Imports cc.NorlaRix.Data


Namespace Country.Text
Public Class Texts
    Inherits Dictionary(Of LanguageIds, cc.NorlaRix.Text.TextItem)

    Private mLanguage As Language.Language
    Private mDefaultLanguage As Language.Language
    Private Box As DataBox


    ''' <summary>
    ''' Builds the item from the text and language and keys it by the language id the item reports;
    ''' a second text for the same key throws, as Dictionary.Add does.
    ''' </summary>
    Public Overloads Function Add(ByVal LanguageId As LanguageIds, ByVal Text As String) As cc.NorlaRix.Text.TextItem

        ' Neues Element erzeugen
        Dim Item As New cc.NorlaRix.Text.TextItem(Text, LanguageId)

        ' Einfügen
        MyBase.Add(Item.Language.LanguageId, Item)

        ' Rückgabe
        Return Item

    End Function

    Public Overloads Sub Add(ByVal Item As cc.NorlaRix.Text.TextItem)

        ' Einfügen
        MyBase.Add(Item.Language.LanguageId, Item)

    End Sub


    Public ReadOnly Property Text() As String
        Get
            ' Fallback order is the user's language, then the default language, then empty. For
            ' example, an Italian user with only German and English stored and German as default
            ' gets the German text.
            If ContainsKey(Language.LanguageId) Then
                Return Me.Item(Language.LanguageId).Text
            Else
                If Language.LanguageId <> DefaultLanguage.LanguageId AndAlso ContainsKey(DefaultLanguage.LanguageId) Then
                    Return Me.Item(DefaultLanguage.LanguageId).Text
                Else
                    Return String.Empty
                End If
            End If
        End Get
    End Property

    Public Property Text(ByVal LanguageId As LanguageIds) As String
        Get
            If ContainsKey(LanguageId) Then
                Return Me.Item(LanguageId).Text
            Else
                Return String.Empty
            End If
        End Get

        Set(ByVal value As String)
            ' An existing item is updated in place, and a missing language gets a new item, so
            ' assigning to a new language never fails on a duplicate key.
            If ContainsKey(LanguageId) Then
                Me.Item(LanguageId).Text = value
            Else
                Add(LanguageId, New cc.NorlaRix.Text.TextItem(value, LanguageId))
            End If
        End Set
    End Property

    Public ReadOnly Property HasLanguage(ByVal LanguageId As LanguageIds) As Boolean
        Get
            Return ContainsKey(LanguageId)
        End Get
    End Property


    ' Aktuelle Sprache des Benutzers

    Public Property Language() As Language.Language
        Get
            If mLanguage Is Nothing Then
                ' Resolved once from the current language settings and cached, so later changes to
                ' those settings do not reach this instance.
                mLanguage = New cc.Country.Language.Language(cc.Country.Language.Current.LanguageId)
            End If
            Return mLanguage
        End Get

        Set(ByVal value As Language.Language)
            mLanguage = value
        End Set
    End Property

    Public Property DefaultLanguage() As Language.Language
        Get
            If mDefaultLanguage Is Nothing Then
                mDefaultLanguage = New cc.Country.Language.Language(cc.Country.Language.Current.DefaultLanguageId)
            End If
            Return mDefaultLanguage
        End Get
        Set(ByVal value As Language.Language)
            mDefaultLanguage = value
        End Set
    End Property

    Public Sub FromBox(ByVal Box As NorlaRix.Data.DataBox)
        ' Clear removes only the texts; Language and DefaultLanguage keep their values unless the
        ' box supplies codes below.
        Me.Clear()
        ' The box is kept so that ToBox writes back into the same box.
        Me.Box = Box
        For Each Bx As NorlaRix.Data.DataBox In Box.Boxes
            Dim Item As New NorlaRix.Text.TextItem(Bx)
            ' If two child boxes carry the same language, the first one wins and later ones are
            ' skipped.
            If Not Me.ContainsKey(Item.Language.LanguageId) Then
                Me.Add(Item.Language.LanguageId, Item)
            End If
        Next

        Dim Value As String
        Value = Box.TextValue("Language")
        If Value > "" Then
            Me.Language = New cc.Country.Language.Language(cc.Country.Language.Language.FromISO(Value))
        End If
        Value = Box.TextValue("DefLanguage")
        If Value > "" Then
            DefaultLanguage = New cc.Country.Language.Language(cc.Country.Language.Language.FromISO(Value))
        End If

    End Sub

    Public Function ToBox() As DataBox
        If Box Is Nothing Then Box = New DataBox("TextItems")
        ' Child boxes are cleared first so that texts removed from the dictionary do not survive
        ' in the box.
        Box.Boxes.Clear()
        For Each Item As cc.NorlaRix.Text.TextItem In Me.Values
            Box.Add(Item.ToBox(Box.Box(Item.Language.LanguageISO)))
        Next
        ' The field is tested before the property so that a language never read or set is saved as
        ' empty, instead of being created from the current settings just to be written.
        If Not mLanguage Is Nothing AndAlso Language.LanguageId <> cc.Country.Language.LanguageIds.Empty Then
            Box.TextValue("Language") = Language.LanguageISO
        Else
            Box.TextValue("Language") = ""
        End If
        If Not mDefaultLanguage Is Nothing AndAlso DefaultLanguage.LanguageId <> cc.Country.Language.LanguageIds.Empty Then
            Box.TextValue("DefLanguage") = DefaultLanguage.LanguageISO
        Else
            Box.TextValue("DefLanguage") = ""
        End If
        Return Box
    End Function

    Public Shared Function [Of](ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
        ' Any application language other than German or Italian, such as French, gets the English
        ' text.
        Select Case NorlaRix.Application.LanguageId
            Case cc.Country.Language.LanguageIds.German
                Return DE
            Case cc.Country.Language.LanguageIds.Italian
                Return IT
            Case Else
                Return EN
        End Select
    End Function

    Public Shared Function [Of](ByVal Language As cc.Country.Language.LanguageIds, ByVal DE As String, ByVal IT As String, ByVal EN As String) As String
        Select Case Language
            Case cc.Country.Language.LanguageIds.German
                Return DE
            Case cc.Country.Language.LanguageIds.Italian
                Return IT
            Case Else
                Return EN
        End Select
    End Function

End Class
End Namespace
