' A text field holds a file path and adds two buttons: one picks a file through a dialog, the
' other runs the named file. The path lives only in the base Text. SelectedFile builds or updates
' a cached file object from that text on each read, and HasValidFile caches whether the file
' exists until the text changes or is cleared. SelectFile chooses a start folder from the current
' file, DefaultDir or MasterLinkDir, and lets BeforeSelection cancel. It then writes the path,
' stores the folder and filter index under LayoutName, and raises AfterSelection. Focus events
' pass the text before and after editing to an undo master when one is assigned.
Imports System
Imports NorlaRix
Imports cc.NorlaRix.Data
Imports System.IO
Imports cc.NorlaRix.Control.UnDo
Imports System.ComponentModel

Namespace cc.NorlaRix.Control
<System.ComponentModel.DefaultEvent("AfterSelection")> _
Partial Public Class FileField
    Inherits TextField
    Implements IUndoableObject

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' DisplayPosition 0 and 1 put the open button before the select button. The drop-down
        ' button is hidden here and again in Fill.
        ButtonCustom.DisplayPosition = 0
        ButtonCustom2.DisplayPosition = 1
        ButtonDropDown.Visible = False
        If DesignMode Then LicenseKey = "JALMETO.Data.Developer"
        ' TextBox1 is a WithEvents alias for the inherited TextBox, so this class can handle its
        ' PreviewKeyDown and TextChanged events.
        TextBox1 = TextBox
    End Sub

#End Region
    Private WithEvents TextBox1 As System.Windows.Forms.TextBox

    Public Overloads Sub Fill()
        ' Each tooltip is given in German, with Italian and English alternatives passed to
        ' Language.
        ButtonCustom.Tooltip = "Die Datei öffnen".Language("Apri il file", "Open the file")
        ButtonCustom2.Tooltip = "Datei auswählen".Language("Seleziona file", "Select file")
        ButtonDropDown.Visible = False
    End Sub

    Private mSelectedFile As cc.NorlaRix.Data.File
    Private mIsReadOnly As Boolean
    Private mIsAllowOpen As Boolean
    Dim mDefaultDir As cc.NorlaRix.Data.Dir
    ''' <summary>
    ''' mHasValidFile caches the existence check. HasValidFileDone says whether that cache is
    ''' current, and any text change or clear resets it.
    ''' </summary>
    Dim mHasValidFile, HasValidFileDone As Boolean
    ''' <summary>
    ''' When MasterLinkDir is set, DefaultDir and SelectFile keep browsing inside this folder. They
    ''' compare paths by a case-insensitive prefix.
    ''' </summary>
    Public MasterLinkDir As Data.Dir

    Private mFilter As Data.FileFilter
    Private mLayoutName As String

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
      Public Property SelectedFileName() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property SelectedFile() As cc.NorlaRix.Data.File
        Get
            ' A path ending in "\" or ":" names a folder or drive rather than a file, so it yields
            ' Nothing. For example, "C:\Data\" gives Nothing, while "C:\Data\a.txt" gives a file
            ' object.
            If MyBase.Text > "" AndAlso Not MyBase.Text.EndsWith("\") AndAlso Not MyBase.Text.EndsWith(":") Then
                If DesignMode Then LicenseKey = "JALMETO.Data.Developer"
                ' The same File instance is reused and only its LongName is updated, so repeated
                ' reads return the same object.
                If mSelectedFile Is Nothing Then
                    mSelectedFile = New cc.NorlaRix.Data.File(MyBase.Text)
                Else
                    mSelectedFile.LongName = MyBase.Text
                End If
                Return mSelectedFile
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As cc.NorlaRix.Data.File)
            If Value Is Nothing Then
                MyBase.Text = ""
            Else
                MyBase.Text = Value.LongName
            End If
        End Set
    End Property

    <Browsable(True), System.ComponentModel.Category("Advanced")> _
      Public Property IsReadOnly() As Boolean
        Get
            Return mIsReadOnly
        End Get
        Set(ByVal Value As Boolean)
            mIsReadOnly = Value
            MyBase.ReadOnly = Value
            ButtonCustom2.Enabled = Not Value
            ' Read-only mode also disables the select button and keeps the normal window
            ' background instead of the greyed read-only colour.
            If Value Then TextBox1.BackColor = System.Drawing.SystemColors.Window
        End Set
    End Property
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Property IsAllowOpen() As Boolean
        Get
            Return mIsAllowOpen
        End Get
        Set(ByVal Value As Boolean)
            mIsAllowOpen = Value
            ButtonCustom.Visible = Value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property DefaultDir() As cc.NorlaRix.Data.Dir
        Get
            If MasterLinkDir IsNot Nothing Then
                ' With a master folder, the stored layout folder is used only if its path starts
                ' with MasterLinkDir's path. Otherwise a clone of the master folder is returned,
                ' so a stored "D:\Other" under master "C:\Work" yields "C:\Work". This branch is
                ' never cached in mDefaultDir.
                Dim H As Data.Dir = cc.My.LayoutMaster.DefaultDirValue(LayoutName)
                If Not H.LongName.ToLower.StartsWith(MasterLinkDir.LongName.ToLower) Then H = MasterLinkDir.Clone
                Return H
            End If
            ' Without a master folder, the default is computed once: from the selected file's
            ' folder if there is one, otherwise from the layout store. Setting LayoutName clears
            ' it so it is recomputed.
            If mDefaultDir Is Nothing Then
                If SelectedFile Is Nothing Then
                    If DesignMode Then LicenseKey = "JALMETO.Data.Developer"
                    mDefaultDir = cc.My.LayoutMaster.DefaultDirValue(LayoutName)
                Else
                    mDefaultDir = New Data.Dir(SelectedFile.Dir)
                End If
            End If
            Return mDefaultDir
        End Get
        Set(ByVal Value As cc.NorlaRix.Data.Dir)
            If DesignMode Then LicenseKey = "JALMETO.Data.Developer"
            mDefaultDir = Value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return (Me.Text.Trim = "")
        End Get
    End Property

    Private Sub TextBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextBox1.PreviewKeyDown
        ' Pressing Enter in the text box opens the selection dialog.
        If e.KeyCode = Keys.Enter Then SelectFile()
    End Sub

    Private Sub TextBox1_TextChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        HasValidFileDone = False
    End Sub

    Private Sub FileField_ButtonCustom2Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ButtonCustom2Click
        SelectFile()
    End Sub

    Public ReadOnly Property HasValidFile() As Boolean
        Get
            ' Empty text is invalid and bypasses the cache. Otherwise the existence check runs
            ' only once per text change.
            If TextBox1.Text = String.Empty Then Return False
            If Not HasValidFileDone Then
                HasValidFileDone = True
                mHasValidFile = SelectedFile IsNot Nothing AndAlso SelectedFile.Exists
            End If
            Return mHasValidFile
        End Get
    End Property

    Private Sub FileField_ButtonCustomClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ButtonCustomClick
        ' Runs the named file when the text isn't blank.
        If Not IsEmpty Then SelectedFile.Run()
    End Sub

    Public ReadOnly Property Filter() As Data.FileFilter
        Get
            ' The filter is created lazily. Until Filter is read, mFilter stays Nothing, so
            ' SelectFile passes Nothing to the dialog and skips filter-index persistence.
            If mFilter Is Nothing Then mFilter = New cc.NorlaRix.Data.FileFilter
            Return mFilter
        End Get
    End Property

    Public Sub SelectFile()
        Dim selDir As Data.Dir = Nothing
        Dim selFile As Data.File = Me.SelectedFile
        ' A current file outside MasterLinkDir is discarded, so the dialog starts from DefaultDir
        ' instead.
        If selFile IsNot Nothing AndAlso MasterLinkDir IsNot Nothing Then
            selDir = selFile.Dir
            If Not selDir.LongName.ToLower.StartsWith(Me.MasterLinkDir.LongName.ToLower) Then selFile = Nothing
        End If
        ' Restores the filter index last saved under "<LayoutName>.FIndex" before the dialog
        ' opens.
        If LayoutName > String.Empty AndAlso mFilter IsNot Nothing Then mFilter.FilterIndex = cc.My.LayoutMaster.IntegerValue(LayoutName & ".FIndex")
        If selFile Is Nothing Then
            ' With no usable current file, the dialog opens in DefaultDir. Otherwise it opens from
            ' the current file.
            selFile = Data.File.OpenFile(DefaultDir, String.Empty, String.Empty, mFilter)
        Else
            selFile = selFile.OpenFile(mFilter)
        End If
        If selFile IsNot Nothing Then
            Dim Args As New Data.FileBeforeEventArgs(selFile)
            RaiseEvent BeforeSelection(Me, Args)
            ' A BeforeSelection handler can cancel here, which leaves the text and the stored
            ' settings unchanged.
            If Not Args.Cancel Then
                Dim nam As String = selFile.LongName
                If nam > "" Then
                    ' The chosen folder and filter index are stored under LayoutName so the next
                    ' dialog reopens there. DefaultDir also receives a clone of that folder.
                    If LayoutName <> String.Empty Then
                        cc.My.LayoutMaster.DirValue(LayoutName) = selFile.Dir
                        If mFilter IsNot Nothing Then cc.My.LayoutMaster.IntegerValue(LayoutName & ".FIndex") = mFilter.FilterIndex
                        DefaultDir = selFile.Dir.Clone
                    End If
                    ' Text is set before DoChange and AfterSelection, so handlers read the new
                    ' path through SelectedFile.
                    MyBase.Text = nam
                    DoChange(True)
                    RaiseEvent AfterSelection(Me, New Data.FileEventArgs(SelectedFile))
                    EnableButton()
                End If
            End If
        End If
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property LayoutName() As String
        Get
            ' Falls back to the control's Name when no layout name is set, so stored settings are
            ' keyed by that Name by default.
            If mLayoutName = "" Then Return MyBase.Name
            Return mLayoutName
        End Get
        Set(ByVal Value As String)
            mLayoutName = Value
            mDefaultDir = Nothing
        End Set
    End Property

    Private Sub FileField_AfterTextChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AfterTextChange
        EnableButton()
    End Sub
    Public Event BeforeSelection(ByVal sender As System.Object, ByVal e As cc.NorlaRix.Data.FileBeforeEventArgs)
    Public Event AfterSelection(ByVal sender As System.Object, ByVal e As cc.NorlaRix.Data.FileEventArgs)

    Private Sub EnableButton()
        ' The open button is enabled only for non-blank text that names an existing file.
        ButtonCustom.Enabled = Not IsEmpty AndAlso HasValidFile
    End Sub

    Sub UnDo(ByVal Item As IUnDoInfo) Implements IUndoableObject.UnDo
        ' Undo restores the recorded text value.
        Text = CStr(Item.Value)
    End Sub

    Private mUnDoText As String
    Public Shadows Property UnDoText() As String Implements IUndoableObject.UnDoText
        Get
            Return mUnDoText
        End Get
        Set(ByVal Value As String)
            mUnDoText = Value
        End Set
    End Property

    Private mUnDoMaster As UnDoMaster
    Dim HasUnDo As Boolean
    Public Shadows Property UnDoMaster() As UnDoMaster Implements IUndoableObject.UnDoMaster
        Get
            Return mUnDoMaster
        End Get
        Set(ByVal Value As UnDoMaster)
            mUnDoMaster = Value
            ' HasUnDo mirrors whether a master is assigned, so the focus handlers skip undo work
            ' when none is.
            HasUnDo = Value IsNot Nothing
        End Set
    End Property

    Private Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' The text on entering focus is recorded as the before value. The LostFocus handler
        ' records the after value, bracketing the edit between focus in and focus out.
        If HasUnDo Then If UnDoMaster IsNot Nothing Then UnDoMaster.SetBefore(Me, MyBase.Text)
    End Sub

    Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        If HasUnDo Then If UnDoMaster IsNot Nothing Then UnDoMaster.SetAfter(Me, MyBase.Text)
    End Sub

    Private Sub FileField_ButtonClearClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.ButtonClearClick
        ' Invalidates the existence cache before clearing the text.
        HasValidFileDone = False
        Clear()
    End Sub

End Class
End Namespace
