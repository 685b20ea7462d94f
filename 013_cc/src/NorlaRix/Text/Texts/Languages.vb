' Holds the texts of one language, each text id being a child box whose "User" value overrides its
' "Text" value. Lookups go through Text, which falls back to the same id in the default language's
' sibling box. The Assign and Get helpers build on it to fill Windows Forms controls or return
' strings, leaving a control unchanged or returning a fallback when nothing is found.
Option Compare Text

Namespace NorlaRix.Text.Texts
Public Class Languages
    Inherits TextProviderBaseClass

    Friend Sub New(ByVal Parent As TextProviderBaseClass, ByVal TextProvider As TextProvider, ByVal Box As cc.NorlaRix.Data.DataBox, ByVal Id As String)
        MyBase.New(Parent, TextProvider, Box, Id)
    End Sub

    Private mDefaultLanguage As String
    ''' <summary>
    ''' An own value wins; otherwise the provider's value is used, which is kept in the master box.
    ''' </summary>
    Public Property DefaultLanguage() As String
        Get
            If mDefaultLanguage > "" Then
                Return mDefaultLanguage
            Else
                Return TextProvider.DefaultLanguage
            End If
        End Get
        Set(ByVal Value As String)
            mDefaultLanguage = Value
        End Set
    End Property

    Public Sub Assign(ByVal Control As System.Windows.Forms.Control)
        Assign(Control, Control.Name)
    End Sub
    Public Sub Assign(ByVal Control As System.Windows.Forms.Control, ByVal TextId As String)
        Dim DefText As String = Text(TextId)
        If DefText > "" Then Control.Text = DefText
    End Sub

    Public Sub Assign(ByVal ColumnHeader As System.Windows.Forms.ColumnHeader, ByVal TextId As String)
        Dim DefText As String = Text(TextId)
        If DefText > "" Then ColumnHeader.Text = DefText
    End Sub

    Public Sub Assign(ByVal ToolStripItem As System.Windows.Forms.ToolStripItem)
        Assign(ToolStripItem, ToolStripItem.Name)
    End Sub
    ''' <summary>
    ''' The tooltip is read from the id plus "TT", e.g. "SaveButton" then "SaveButtonTT", and only
    ''' when the main text was found.
    ''' </summary>
    Public Sub Assign(ByVal ToolStripItem As System.Windows.Forms.ToolStripItem, ByVal TextId As String)
        Dim DefText As String = Text(TextId)
        If DefText > "" Then
            ToolStripItem.Text = DefText
            DefText = Text(TextId & "TT")
            If DefText > "" Then ToolStripItem.ToolTipText = DefText
        End If
    End Sub


    Public Sub Assign(ByVal Control As System.Windows.Forms.Control, ByVal TextId As String, ByVal [Default] As String)
        Dim DefText As String = Text(TextId)
        If DefText > "" Then
            Control.Text = DefText
        Else
            Control.Text = [Default]
        End If
    End Sub

    ''' <summary>
    ''' Returns the id itself when no text exists, so missing entries show their key.
    ''' </summary>
    Public Function [Get](ByVal TextId As String) As String
        Dim DefText As String = Text(TextId)
        If DefText > "" Then
            Return DefText
        Else
            Return TextId
        End If
    End Function

    Public Function [Get](ByVal TextId As String, ByVal [Default] As String) As String
        Dim DefText As String = Text(TextId)
        If DefText > "" Then
            Return DefText
        Else
            Return [Default]
        End If
    End Function

    Public Function ShortCutText() As String
        Return SystemTexts.Texts("Texts").Get("Language")
    End Function

    ''' <summary>
    ''' Raw stored text only: ignores the user override and the default-language fallback.
    ''' </summary>
    Default Public ReadOnly Property DefText(ByVal Id As String) As String
        Get
            Return Box.Box(Id).Value("Text")
        End Get
    End Property

    Public Property UserText(ByVal Id As String) As String
        Get
            Return Box.Box(Id).Value("User")
        End Get
        Set(ByVal value As String)
            ' A user override is stored only for ids that already have a base text.
            If Box.Box(Id).Value("Text") > "" Then Box.Box(Id).Value("User") = value
        End Set
    End Property

    Public ReadOnly Property Text(ByVal Id As String) As String
        Get
            'This function gets the User Text
            Dim Result As String = Box.Box(Id).Value("User")
            If Result = "" Then Result = Box.Box(Id).Value("Text")
            ' Example: this box is "de", the default is "en", and id "Ok" has neither value here,
            ' so the result is the "en" sibling's User or else Text for "Ok". The fallback is one
            ' step only: the private overload does not fall back again, and when the default
            ' equals this box's name (compared case-insensitively) the empty result is returned.
            If Result = "" Then
                Dim Default_Language As String = DefaultLanguage
                If Default_Language > "" Then
                    If Default_Language <> Box.Name Then Return Text(Box.Parent.Box(Default_Language), Id)
                End If
            End If
            Return Result
        End Get
    End Property

    Private ReadOnly Property Text(ByVal Box As cc.NorlaRix.Data.DataBox, ByVal Id As String) As String
        Get
            'This function gets the User Text
            Dim Result As String = Box.Box(Id).Value("User")
            If Result = "" Then Result = Box.Box(Id).Value("Text")
            Return Result
        End Get
    End Property

    Public Property TextProperty(ByVal Id As String) As String
        Get
            ' The value is kept in the id's box under a key equal to the id itself; the setter has
            ' the same base-text guard as UserText.
            Return Box.Box(Id).Value(Id)
        End Get
        Set(ByVal Value As String)
            If Box.Box(Id).Value("Text") > "" Then Box.Box(Id).Value(Id) = Value
        End Set
    End Property

    Public Overloads Sub Add(ByVal Type As TextUsages, ByVal Id As String, ByVal Text As String)
        ' SetType runs first so this box and its ancestors are marked, then the Type value is
        ' overwritten with the enum name.
        SetType()
        Box.Box(Id).Value("Text") = Text
        Box.Box(Id).Value("Type") = Type.ToString
    End Sub

End Class
End Namespace
