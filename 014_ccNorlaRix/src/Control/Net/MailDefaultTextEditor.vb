' Edits one mail default text: a name field plus a nested mail texts editor. SetData loads the
' name, records it as the baseline and hands the nested texts to the child editor. GetData writes
' both back into the supplied object. Edits in either child are re-raised as AfterChange, and
' IsChanged combines the child's change state with a comparison against the baseline. Fill sets
' the labels and fills the child; Quit releases the child before disposing this control.
Imports cc.NorlaRix.Net
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles

Namespace Control.Net
<System.ComponentModel.DefaultEvent("AfterChange")> _
Public Class MailDefaultTextEditor

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    Dim mIsReadOnly As Boolean = False
    ''' <summary>
    ''' Baseline for IsChanged, set only in SetData from the field's own reading after assignment,
    ''' so the later comparison is between two values taken from the field.
    ''' </summary>
    Dim mOriginalText As String = ""

    Public Sub Fill()
        lbText.Text = [To].Language("Name des Email Textes", "Nome del Testo Email", "Name of the Email text")
        txText.LabelText = cc.My.Texts.Name
        lbInfo.Text = [To].Language("Email Betreff und Text", "Mail oggetto e testo", "Mail subject and text")
        MailTextsEditor.Fill()
    End Sub

    Public ReadOnly Property Context As WordMailEditorContext
        Get
            Return MailTextsEditor.Context
        End Get
    End Property

    Public Sub Clear()
        txText.Clear()
    End Sub

    Public Sub SetData(Value As NorlaRix.Net.MailDefaultText)
        Clear()
        txText.Value = Value.Text
        mOriginalText = txText.Value
        MailTextsEditor.SetData(Value.MailTexts)
    End Sub

    Public Sub GetData(Value As NorlaRix.Net.MailDefaultText)
        Value.Text = txText.Value
        MailTextsEditor.GetData(Value.MailTexts)
    End Sub

    Public Sub Quit()
        MailTextsEditor.Quit()
        Me.Dispose()
    End Sub

    <Browsable(True), Category("Advanced")>
    Public Property IsReadOnly As Boolean
        Get
            Return mIsReadOnly
        End Get
        Set(value As Boolean)
            ' Skips forwarding to the nested editor when the value is unchanged.
            If mIsReadOnly = value Then Exit Property
            mIsReadOnly = value
            MailTextsEditor.IsReadOnly = value
        End Set
    End Property

    Public Function Validate() As Boolean
        ' True only if the name has a non-blank character: "Offer" > "" is True, while "   " trims
        ' to "" and fails; the nested texts are not checked here.
        Return txText.Value.Trim > ""
    End Function

    Public ReadOnly Property IsChanged As Boolean
        Get
            Return MailTextsEditor.IsChanged OrElse txText.Value <> mOriginalText
        End Get
    End Property

    ''' <summary>
    ''' One handler serves both children, so an edit to the name or to the texts raises AfterChange
    ''' with this control as sender.
    ''' </summary>
    Private Sub MailTextsEditor_AfterValueChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles MailTextsEditor.AfterValueChange, txText.AfterValueChange
        RaiseEvent AfterChange(Me, e)
    End Sub

    Public Event AfterChange(Sender As Object, e As EventArgs)

    Private Sub MailTextsEditor_Load(sender As Object, e As EventArgs)

    End Sub
End Class
End Namespace
