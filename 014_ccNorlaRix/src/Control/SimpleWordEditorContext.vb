' Carries the settings that a SimpleWordEditor and its form read: a name and a caption that fall
' back to built-in defaults, plus font, read-only, font-button and print-job values.
Namespace Control
Public Class SimpleWordEditorContext
    Public ReadOnly SimpleWordEditor As SimpleWordEditor
    Public Sub New(SimpleWordEditor As SimpleWordEditor)
        Me.SimpleWordEditor = SimpleWordEditor
    End Sub
    Private mName As String
    Property [Name] As String
        Get
            ' VB compares Nothing as equal to String.Empty, so an unset name also yields the
            ' default.
            If mName = String.Empty Then Return "SimpleWordEditor" Else Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property
    Private mText As String
    Property [Text] As String
        Get
            If mText = String.Empty Then Return "Simple Word Editor" Else Return mText
        End Get
        Set(value As String)
            mText = value
        End Set
    End Property

    ''' <summary>
    ''' For example, an unset name and Id "Grid" give "SimpleWordEditor.Grid".
    ''' </summary>
    Friend Function LayoutKeyOf(Id As String) As String
        Return Name & "." & Id
    End Function

    Public PrintJobText As String

    Public Font As Font
    Public IsReadOnly As Boolean
    Public IsShowFontSettingButtons As Boolean
    Public IsExtendedFontSetting As Boolean
End Class
End Namespace
