Namespace Control
''' <summary>
''' A small word editor: the SimpleWordToolbar (big editor, button bar, plain copy and paste,
''' clear, translations) and the save button above the TextControl and its status bar.
''' </summary>
Public Class SimpleWordEditor
    Inherits WordEditorBase

    Public ReadOnly Context As SimpleWordEditorContext
    Public ReadOnly Toolbar As New SimpleWordToolbar
    Private ReadOnly pnTop As New Panel
    Private mIsHideToolBar As Boolean

    Public Sub New()
        Context = New SimpleWordEditorContext(Me)
        bSave.Dock = DockStyle.Right
        Toolbar.Dock = DockStyle.Fill
        pnTop.Dock = DockStyle.Top
        pnTop.Height = Toolbar.Height
        pnTop.Controls.Add(Toolbar)
        pnTop.Controls.Add(bSave)
        Controls.Add(TextControl)
        Controls.Add(StatusBar)
        Controls.Add(pnTop)
        TextControl.ButtonBar = Toolbar.ButtonBar
    End Sub

    Public Sub Fill()
        Toolbar.Fill(Context)
        Toolbar.IsShowWordEditorButton = True
        Toolbar.IsShowCopyPastePlainButtons = True
        Toolbar.IsShowCopyLanguageButton = True
        Toolbar.EnableButtons()
        AddHandler AfterValueChange, Sub() Toolbar.EnableButtons()
    End Sub

    Public Overrides Sub Quit()
        Toolbar.Quit()
        MyBase.Quit()
    End Sub

    Public Property IsHideToolBar As Boolean
        Get
            Return mIsHideToolBar
        End Get
        Set(value As Boolean)
            mIsHideToolBar = value
            pnTop.Visible = Not value
        End Set
    End Property
End Class
End Namespace
