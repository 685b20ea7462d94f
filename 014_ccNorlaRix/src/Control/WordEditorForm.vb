' Dialog that hosts a WordEditor and passes data transfer, format values and quitting on to it,
' adding Data.File overloads that take a TX Text Control stream type. Fill takes the caption,
' read-only state and layout name from the editor's shared context, and keeps the editor's
' TextControl in a WithEvents field. Closing with unsaved changes goes through AskForSave. A save
' click closes with OK only when the context asks for it.
Imports System.Windows

Namespace Control
Public Class WordEditorForm
    Public ReadOnly Context As WordEditorContext

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Context = WordEditor.Context
    End Sub

    Public Sub Fill()
        Text = Context.Text
        ' Captured before WordEditor.Fill runs, so the field holds the control the editor exposes
        ' at that moment.
        TextControl = WordEditor.TextControl
        WordEditor.IsShowSaveButton = True
        WordEditor.Fill()
        WordEditor.IsReadOnly = Context.IsReadOnly
        LayoutName = Context.Name & "Form"
    End Sub

    Dim WithEvents TextControl As TXTextControl.TextControl

    Public Sub SetData(WordData As cc.NorlaRix.Text.WordData)
        WordEditor.SetData(WordData)
    End Sub

    Public Sub GetData(WordData As cc.NorlaRix.Text.WordData)
        WordEditor.GetData(WordData)
    End Sub

    Public Sub SetData(File As Data.File, StreamFormat As TXTextControl.StreamType)
        WordEditor.SetData(File, StreamFormat)
    End Sub

    ''' <summary>
    ''' Passes the editor's Boolean result back unchanged.
    ''' </summary>
    Public Function GetData(File As Data.File, StreamFormat As TXTextControl.StreamType) As Boolean
        Return WordEditor.GetData(File, StreamFormat)
    End Function

    ''' <summary>
    ''' The form ends closed and disposed, so it cannot be shown again.
    ''' </summary>
    Public Sub Quit()
        WordEditor.Quit()

        Close()
        Dispose()
    End Sub

    Public Property WordValue As String
        Get
            Return WordEditor.WordValue
        End Get
        Set(value As String)
            WordEditor.WordValue = value
        End Set
    End Property
    Public Property PdfValue As String
        Get
            Return WordEditor.PdfValue
        End Get
        Set(value As String)
            WordEditor.PdfValue = value
        End Set
    End Property
    Public Property RtfValue As String
        Get
            Return WordEditor.RtfValue
        End Get
        Set(value As String)
            WordEditor.RtfValue = value
        End Set
    End Property
    Public Property TxtValue As String
        Get
            Return WordEditor.TxtValue
        End Get
        Set(value As String)
            WordEditor.TxtValue = value
        End Set
    End Property
    Public Property HtmlValue As String
        Get
            Return WordEditor.HtmlValue
        End Get
        Set(value As String)
            WordEditor.HtmlValue = value
        End Set
    End Property

    ''' <summary>
    ''' Same guard as the simple form: once DialogResult is OK there is no prompt, so the repeated
    ''' Close after a confirmed save goes through.
    ''' </summary>
    Private Sub WordEditorForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _
            DialogResult <> DialogResult.OK _
            AndAlso WordEditor.IsChanged AndAlso AskForSave(e.Cancel, String.Empty) _
            Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub WordEditor_AfterSaveClick(sender As Object, e As EventArgs) Handles WordEditor.AfterSaveClick
        ' Without IsCloseAfterSave, the form stays open after saving and DialogResult is left
        ' unchanged.
        If Context.IsCloseAfterSave Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub WordEditorForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    End Sub
End Class
End Namespace
