' Dialog that hosts a SimpleWordEditor and passes data transfer, format values and quitting
' straight on to it. The caller fills the shared context, calls Fill, and moves content with
' SetData/GetData or the value properties. DialogResult OK marks saved content, and closing with
' unsaved changes goes through AskForSave.
Namespace Control
Public Class SimpleWordEditorForm
    Public ReadOnly Context As SimpleWordEditorContext

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Context = SimpleWordEditor.Context
    End Sub

    ''' <summary>
    ''' Set Context first. The save button is switched on before the editor's Fill and read-only is
    ''' applied after it. An unset name gives the layout name "SimpleWordEditorForm".
    ''' </summary>
    Public Sub Fill()
        Text = Context.Text
        SimpleWordEditor.IsShowSaveButton = True
        SimpleWordEditor.Fill()
        SimpleWordEditor.IsReadOnly = Context.IsReadOnly
        LayoutName = Context.Name & "Form"
    End Sub

    Public Sub SetData(WordData As cc.NorlaRix.Text.WordData)
        SimpleWordEditor.SetData(WordData)
    End Sub
    Public Sub GetData(WordData As cc.NorlaRix.Text.WordData)
        SimpleWordEditor.GetData(WordData)
    End Sub


    ''' <summary>
    ''' The form ends closed and disposed, so it cannot be shown again.
    ''' </summary>
    Public Sub Quit()
        SimpleWordEditor.Quit()

        Close()
        Dispose()
    End Sub

    Public Property WordValue As String
        Get
            Return SimpleWordEditor.WordValue
        End Get
        Set(value As String)
            SimpleWordEditor.WordValue = value
        End Set
    End Property
    Public Property PdfValue As String
        Get
            Return SimpleWordEditor.PdfValue
        End Get
        Set(value As String)
            SimpleWordEditor.PdfValue = value
        End Set
    End Property
    Public Property RtfValue As String
        Get
            Return SimpleWordEditor.RtfValue
        End Get
        Set(value As String)
            SimpleWordEditor.RtfValue = value
        End Set
    End Property
    Public Property TxtValue As String
        Get
            Return SimpleWordEditor.TxtValue
        End Get
        Set(value As String)
            SimpleWordEditor.TxtValue = value
        End Set
    End Property
    Public Property HtmlValue As String
        Get
            Return SimpleWordEditor.HtmlValue
        End Get
        Set(value As String)
            SimpleWordEditor.HtmlValue = value
        End Set
    End Property

    ''' <summary>
    ''' Prompts only while the result isn't OK and the editor reports changes. When AskForSave
    ''' returns True, the result becomes OK, so the repeated Close passes this check without asking
    ''' again.
    ''' </summary>
    Private Sub SimpleWordEditorForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _
            DialogResult <> DialogResult.OK _
           AndAlso SimpleWordEditor.IsChanged AndAlso AskForSave(e.Cancel, String.Empty) _
           Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub SimpleWordEditor_AfterSaveClick(sender As Object, e As EventArgs) _
        Handles SimpleWordEditor.AfterSaveClick
        ' Setting OK before Close makes the closing handler skip the unsaved-changes prompt.
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
End Namespace
