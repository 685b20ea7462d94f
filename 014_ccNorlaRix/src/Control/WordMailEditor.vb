Imports System.ComponentModel
Imports cc.NorlaRix.Net
Imports DevComponents.DotNetBar

Namespace Control
''' <summary>
''' The subject and body of a mail in German, Italian and English, a tab each; DefaultLanguage's tab
''' is shown first. In the PlainText mode only the plain body is kept, else the RTF body too.
''' </summary>
<DefaultEvent("AfterValueChange")>
Public Class WordMailEditor
    Inherits UserControl

    Public ReadOnly Context As New WordMailEditorContext
    Private ReadOnly lbLabel As New Label
    Private ReadOnly TabControl As New SuperTabControl
    Private ReadOnly Languages As cc.World.LanguageIds() = {cc.World.LanguageIds.German, cc.World.LanguageIds.Italian, cc.World.LanguageIds.English}
    Private ReadOnly Subjects As New Dictionary(Of cc.World.LanguageIds, TextControl)
    Private ReadOnly Bodies As New Dictionary(Of cc.World.LanguageIds, SimpleWordEditor)
    Private mIsReadOnly As Boolean
    Public DefaultLanguage As cc.World.LanguageIds
    ''' <summary>Only stored.</summary>
    Public IsDefaultTabColors As Boolean

    Public Event AfterValueChange(sender As Object, e As EventArgs)

    Public Sub New()
        lbLabel.Dock = DockStyle.Top
        TabControl.Dock = DockStyle.Fill
        Controls.Add(TabControl)
        Controls.Add(lbLabel)
    End Sub

    Public Sub Fill()
        For Each Language As cc.World.LanguageIds In Languages
            Dim Subject As New TextControl With {.Dock = DockStyle.Top, .Name = "txSubject" & Language.ToString,
                .LabelText = "Betreff".Language("Oggetto", "Subject"), .IsReadOnly = mIsReadOnly}
            Dim Body As New SimpleWordEditor With {.Dock = DockStyle.Fill, .Name = "Body" & Language.ToString, .IsShowSaveButton = False}
            Body.Context.Name = Context.Name & "." & Language.ToString
            Body.Fill()
            Body.IsReadOnly = mIsReadOnly
            AddHandler Subject.AfterValueChange, AddressOf Text_AfterValueChange
            AddHandler Body.AfterValueChange, AddressOf Text_AfterValueChange
            Subjects(Language) = Subject
            Bodies(Language) = Body
            Dim Panel As New SuperTabControlPanel With {.Dock = DockStyle.Fill}
            Panel.Controls.Add(Body)
            Panel.Controls.Add(Subject)
            Dim Tab As New SuperTabItem With {.Name = Language.ToString, .Text = cc.World.Language.ToText(Language), .AttachedControl = Panel}
            TabControl.Controls.Add(Panel)
            TabControl.Tabs.Add(Tab)
            If Language = DefaultLanguage OrElse TabControl.SelectedTab Is Nothing Then TabControl.SelectedTab = Tab
        Next
    End Sub

    Public Sub Quit()
        For Each Body As SimpleWordEditor In Bodies.Values
            Body.Quit()
        Next
        Dispose()
    End Sub

    Public Sub SetData(Value As MailTexts)
        For Each Language As cc.World.LanguageIds In Languages
            Dim MailText As MailText = Value(Language)
            Subjects(Language).Value = MailText.Subject
            If MailText.BodyRtf > String.Empty Then
                Bodies(Language).RtfValue = MailText.BodyRtf
            Else
                Bodies(Language).TxtValue = MailText.Body
            End If
            Subjects(Language).SetSaved()
            Bodies(Language).SetSaved()
        Next
    End Sub

    Public Sub GetData(Value As MailTexts)
        For Each Language As cc.World.LanguageIds In Languages
            Dim MailText As MailText = Value(Language)
            MailText.Subject = Subjects(Language).Value
            MailText.Body = Bodies(Language).TxtValue
            MailText.BodyRtf = If(Context.Mode = WordMailEditorModes.PlainText OrElse Bodies(Language).IsEmpty, Nothing, Bodies(Language).RtfValue)
        Next
    End Sub

    Public ReadOnly Property IsChanged As Boolean
        Get
            Return Subjects.Values.Any(Function(c) c.IsChanged) OrElse Bodies.Values.Any(Function(c) c.IsChanged)
        End Get
    End Property

    <Browsable(True), Category("Advanced")>
    Public Property IsReadOnly As Boolean
        Get
            Return mIsReadOnly
        End Get
        Set(value As Boolean)
            mIsReadOnly = value
            For Each Subject As TextControl In Subjects.Values
                Subject.IsReadOnly = value
            Next
            For Each Body As SimpleWordEditor In Bodies.Values
                Body.IsReadOnly = value
            Next
        End Set
    End Property

    Public Property LabelText As String
        Get
            Return lbLabel.Text
        End Get
        Set(value As String)
            lbLabel.Text = value
        End Set
    End Property
    Public Property IsLabelVisible As Boolean
        Get
            Return mIsLabelVisible
        End Get
        Set(value As Boolean)
            mIsLabelVisible = value
            lbLabel.Visible = value
        End Set
    End Property
    Private mIsLabelVisible As Boolean = True
    Public Property IsLabelBorder As Boolean
        Get
            Return lbLabel.BorderStyle <> BorderStyle.None
        End Get
        Set(value As Boolean)
            lbLabel.BorderStyle = If(value, BorderStyle.FixedSingle, BorderStyle.None)
        End Set
    End Property
    Public Property TabStyle As eSuperTabStyle
        Get
            Return TabControl.TabStyle
        End Get
        Set(value As eSuperTabStyle)
            TabControl.TabStyle = value
        End Set
    End Property

    Private Sub Text_AfterValueChange(sender As Object, e As EventArgs)
        RaiseEvent AfterValueChange(Me, e)
    End Sub
End Class

Public Class WordMailEditorContext
    Public Mode As WordMailEditorModes
    Private mName As String
    ''' <summary>
    ''' Its layout keys start with this name; unset, "WordMailEditor".
    ''' </summary>
    Public Property Name As String
        Get
            If mName = String.Empty Then Return "WordMailEditor"
            Return mName
        End Get
        Set(value As String)
            mName = value
        End Set
    End Property
End Class
End Namespace
