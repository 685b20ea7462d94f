Imports TXTextControl
Imports TXTextControl.Windows.Forms.Ribbon

Namespace Control
''' <summary>
''' The word processor of WordEditorForm: the save button beside a ribbon (file tab with open and
''' save as, start tab with the button bar, view tab with the toolbars group whose toggles
''' WordEditorContext looks up by name), the rulers, the TextControl and its status bar. Fill shows
''' the tabs that are switched on and takes the stored ruler and status-bar choices; Quit stores them.
''' </summary>
Public Class WordEditor
    Inherits WordEditorBase

    Public ReadOnly Context As WordEditorContext
    Private mFormats As WordEditorFormats
    Public ReadOnly Ribbon As New TabControl
    Private ReadOnly pnRibbon As New Panel
    Public ReadOnly tabFile As New RibbonTab, tabStart As New RibbonTab, tabView As New RibbonTab
    Private ReadOnly mRulerBarH As New RulerBar, mRulerBarV As New RulerBar
    Private ReadOnly mButtonBar As New ButtonBar
    Private WithEvents bOpen As New Button, bSaveAs As New Button
    Private mIsRulerBarH As Boolean = True, mIsRulerBarV As Boolean
    Public IsCloseAfterSave As Boolean
    Public IsFileMenu As Boolean = True
    Public IsTabStart As Boolean = True
    Public IsTabView As Boolean = True
    ''' <summary>Only stored: the stand-in's ribbon has no insert, layout, proofing, permissions or
    ''' reporting tab.</summary>
    Public IsTabInsert As Boolean, IsTabLayout As Boolean, IsTabProofing As Boolean, IsTabPermissions As Boolean, IsTabReporting As Boolean

    Public Sub New()
        Context = New WordEditorContext(Me)
        tabFile.Text = "Datei".Language("File", "File")
        tabStart.Text = "Start"
        tabView.Text = "Ansicht".Language("Visualizza", "View")
        bOpen.Text = cc.My.Texts.Open
        bSaveAs.Text = cc.My.Texts.SaveAs
        bOpen.AutoSize = True
        bSaveAs.AutoSize = True
        tabFile.RibbonGroups.Add(NewGroup("TXITEM_FileGroup", tabFile.Text, bOpen, bSaveAs))
        mButtonBar.Dock = DockStyle.None
        mButtonBar.AutoSize = True
        tabStart.RibbonGroups.Add(NewGroup("TXITEM_FormatGroup", "Format", mButtonBar))
        tabView.RibbonGroups.Add(NewGroup("TXITEM_ToolbarsGroup", "Toolbars",
            NewToggle("TXITEM_HorizontalRuler", "Lineal".Language("Righello", "Ruler")),
            NewToggle("TXITEM_VerticalRuler", "Vertikales Lineal".Language("Righello verticale", "Vertical ruler")),
            NewToggle("TXITEM_StatusBar", "Statusleiste".Language("Barra di stato", "Status bar"))))
        Ribbon.Dock = DockStyle.Fill
        bSave.Dock = DockStyle.Right
        pnRibbon.Dock = DockStyle.Top
        pnRibbon.Height = 92
        pnRibbon.Controls.Add(Ribbon)
        pnRibbon.Controls.Add(bSave)
        mRulerBarH.Dock = DockStyle.Top
        mRulerBarV.Dock = DockStyle.Left
        mRulerBarV.Width = 24
        mRulerBarV.Visible = False
        TextControl.ButtonBar = mButtonBar
        TextControl.RulerBar = mRulerBarH
        TextControl.VerticalRulerBar = mRulerBarV
        Controls.Add(TextControl)
        Controls.Add(mRulerBarV)
        Controls.Add(mRulerBarH)
        Controls.Add(StatusBar)
        Controls.Add(pnRibbon)
    End Sub

    Private Shared Function NewGroup(Name As String, Text As String, ParamArray Items As System.Windows.Forms.Control()) As RibbonGroup
        Dim Group As New RibbonGroup With {.Name = Name, .Text = Text}
        Group.RibbonItems.AddRange(Items)
        Return Group
    End Function
    Private Shared Function NewToggle(Name As String, Text As String) As RibbonToggleButton
        Return New RibbonToggleButton With {.Name = Name, .Text = Text}
    End Function

    Public ReadOnly Property Formats As WordEditorFormats
        Get
            If mFormats Is Nothing Then mFormats = New WordEditorFormats(Context)
            Return mFormats
        End Get
    End Property

    Public Sub Fill()
        Ribbon.TabPages.Clear()
        If IsFileMenu Then Ribbon.TabPages.Add(tabFile)
        If IsTabStart Then Ribbon.TabPages.Add(tabStart)
        If IsTabView Then Ribbon.TabPages.Add(tabView)
        Ribbon.Visible = Ribbon.TabPages.Count > 0
        If IsTabStart Then Ribbon.SelectedTab = tabStart
        Context.SetDefaults()
    End Sub

    Public Overrides Sub Quit()
        Context.GetDefaults()
        MyBase.Quit()
    End Sub

#Region "Rulers"
    Public ReadOnly Property RulerBarH As RulerBar
        Get
            Return mRulerBarH
        End Get
    End Property
    Public ReadOnly Property RulerBarV As RulerBar
        Get
            Return mRulerBarV
        End Get
    End Property
    Public Property IsRulerBarH As Boolean
        Get
            Return mIsRulerBarH
        End Get
        Set(value As Boolean)
            mIsRulerBarH = value
            mRulerBarH.Visible = value
        End Set
    End Property
    Public Property IsRulerBarV As Boolean
        Get
            Return mIsRulerBarV
        End Get
        Set(value As Boolean)
            mIsRulerBarV = value
            mRulerBarV.Visible = value
        End Set
    End Property
#End Region

    ''' <summary>A RichTextBox wraps its text at its width, so the page fits the window as it is.</summary>
    Public Sub FitToWindow()
        TextControl.ZoomFactor = 1
    End Sub
    Public Sub FitToWidth()
        TextControl.ZoomFactor = 1
    End Sub

#Region "File"
    Public Overrides Sub SetData(File As Data.File, StreamFormat As StreamType)
        MyBase.SetData(File, StreamFormat)
        Formats.SetDefaultVals(File)
    End Sub
    Public Overrides Function GetData(File As Data.File, StreamFormat As StreamType) As Boolean
        If Not MyBase.GetData(File, StreamFormat) Then Return False
        Formats.SetDefaultVals(File)
        Return True
    End Function

    Private Sub bOpen_Click(sender As Object, e As EventArgs) Handles bOpen.Click
        Dim File As Data.File = Data.File.OpenFile(Formats.DefaultDir, Formats.DefaultFileName, Formats.DefaultFileExt, Formats.FileFilter)
        If File IsNot Nothing Then SetData(File, Formats.GetStreamType(File))
    End Sub
    Private Sub bSaveAs_Click(sender As Object, e As EventArgs) Handles bSaveAs.Click
        Dim File As Data.File = Data.File.SaveAs(Formats.DefaultDir, Formats.DefaultFileName, Formats.DefaultFileExt, Formats.FileFilter, cc.My.Texts.SaveAs)
        If File IsNot Nothing AndAlso GetData(File, Formats.GetStreamType(File)) Then SetSaved()
    End Sub
#End Region
End Class
End Namespace
