' A folder-picker control that wraps a text box and two labels, one to browse for a folder and one
' to open it. The typed or chosen path is turned on demand into a Dir object. A changed flag is
' kept in step through DoChange, which is skipped while the OnSet or OnClear flags mark a change
' made by code. Undo snapshots are recorded on focus entry and exit, and the before/after
' selection events let a host cancel or react to a browse.
Imports cc.NorlaRix.Control.UnDo
Imports cc.NorlaRix.Data

<System.ComponentModel.DefaultEvent("AfterDirBoxSelection")> _
Partial Public Class DirSelectionBox
    Implements IUndoableObject
    Implements IChangeableControl

    ''' <summary>
    ''' Set only while Clear empties the text box, so the TextChanged handler's DoChange(True) is
    ''' ignored and a clear never counts as a user edit.
    ''' </summary>
    Public OnClear As Boolean

    ''' <summary>
    ''' Set around changes made by code (Text, DirName, SetData); TextChanged still raises its
    ''' events, but the changed flag stays as it was.
    ''' </summary>
    Public OnSet As Boolean

    ''' <summary>
    ''' Cached Dir handed out by Value; it is reused and its LongName rewritten on later reads, so
    ''' every caller holding it sees the latest path.
    ''' </summary>
    Dim mValue As cc.NorlaRix.Data.Dir

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If DesignMode Then cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Tooltips are set only here, not in the constructor, so a host must call this to get them;
    ''' each call passes German, Italian and English wording.
    ''' </summary>
    Public Sub Fill()
        Me.ToolTip.SetToolTip(Me.lbSelect, cc.To.Language("Verzeichnis auswählen", "Seleziona cartella", "Select folder"))
        Me.ToolTip.SetToolTip(Me.lbOpen, cc.To.Language("Verzeichnis öffnen", "Apri cartella", "Open folder"))

    End Sub

    ''' <summary>
    ''' OnClear hides the text change from DoChange; the explicit DoChange(False) afterwards resets
    ''' the changed flag and raises AfterChange if it was set.
    ''' </summary>
    Public Sub Clear()
        OnClear = True
        Me.TextBox1.Clear()
        OnClear = False
        Me.DoChange(False)
    End Sub


    Public Sub SetData(ByVal Value As Dir)
        OnSet = True
        Me.Value = Value
        OnSet = False
    End Sub
    ''' <summary>
    ''' Copies this control's path into the caller's Dir; when the box is empty the argument is left
    ''' untouched.
    ''' </summary>
    Public Sub GetData(ByVal Value As Dir)
        If Not Me.Value Is Nothing Then Value.LongName = Me.Value.LongName
    End Sub
    Public Sub FromName(ByVal DirName As String)
        Me.DirName = DirName
    End Sub

    ''' <summary>
    ''' Shadows the inherited Text so reads and writes go to the inner text box, and writes are
    ''' treated as changes made by code.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Shadows Property Text() As String
        Get
            Return Me.TextBox1.Text
        End Get
        Set(ByVal Value As String)
            OnSet = True
            Me.TextBox1.Text = Value
            OnSet = False
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property TextBox() As System.Windows.Forms.TextBox
        Get
            Return Me.TextBox1
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ImageLabel() As System.Windows.Forms.Label
        Get
            Return Me.lbSelect
        End Get
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property DirName() As String
        Get
            Return Me.TextBox1.Text
        End Get
        Set(ByVal Value As String)
            OnSet = True
            Me.TextBox1.Text = Value
            OnSet = False
        End Set
    End Property

    ''' <summary>
    ''' Built from the text on each read: an empty text gives Nothing, otherwise the cached Dir is
    ''' created or updated. Text of only spaces still yields a Dir here, although IsEmpty reports
    ''' True for it.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property Value() As Dir
        Get
            If Me.DirName > "" Then
                If Me.DesignMode Then cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
                If Me.mValue Is Nothing Then
                    Me.mValue = New Dir(Me.DirName)
                Else
                    Me.mValue.LongName = Me.DirName
                End If
                Return Me.mValue
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Dir)
            ' Setting Nothing clears the text; either branch goes through DirName, so the edit is
            ' not marked as a change.
            If Value Is Nothing Then
                Me.DirName = ""
            Else
                Me.DirName = Value.LongName
            End If
        End Set
    End Property


    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")> _
    Public Property IsReadOnly() As Boolean
        Get
            Return Me.TextBox1.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            ' Turning read-only on forces the normal window back colour; turning it off leaves the
            ' colour as it is.
            Me.TextBox1.ReadOnly = Value
            If Value Then Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        End Set
    End Property
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Advanced")> _
    Public Property IsAllowOpen() As Boolean
        Get
            Return Me.lbOpen.Visible
        End Get
        Set(ByVal Value As Boolean)
            ' Both labels are sent to the back, lbOpen last, so after a visibility change lbOpen
            ' ends up behind lbSelect in the z-order.
            If Me.lbOpen.Visible <> Value Then
                Me.lbOpen.Visible = Value
                Me.lbSelect.SendToBack()
                Me.lbOpen.SendToBack()
            End If
        End Set
    End Property

    Dim mDefaultDir As Dir

    ''' <summary>
    ''' Worked out once and cached: from the current Value if there is one, else the layout default
    ''' when LayoutName is set, else the desktop. Later edits to Value do not refresh it; setting
    ''' Nothing makes the next read work it out again.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property DefaultDir() As Dir
        Get
            If mDefaultDir Is Nothing Then
                If (Me.Value Is Nothing) Then
                    If Me.DesignMode Then cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
                    If LayoutName > String.Empty Then
                        mDefaultDir = cc.My.LayoutMaster.DefaultDirValue(LayoutName)
                    Else
                        mDefaultDir = Dir.SpecialDirs.DesktopDirectory
                    End If
                Else
                    mDefaultDir = New Dir(Me.Value.LongName)
                End If
            End If
            Return mDefaultDir

        End Get
        Set(ByVal Value As Dir)
            If Me.DesignMode Then cc.NorlaRix.License.Licenser(Of cc.NorlaRix.Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
            mDefaultDir = Value
        End Set
    End Property

    ''' <summary>
    ''' When set, selects a per-layout default folder and receives each folder chosen through
    ''' SelectDir.
    ''' </summary>
    Public LayoutName As String


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return Me.TextBox1.Text.Trim() = ""
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Exists() As Boolean
        Get
            ' With no Value the getter returns without a value, so VB yields False.
            If Not Me.Value Is Nothing Then Return Me.Value.Exists
        End Get
    End Property

    ''' <summary>
    ''' Pressing Enter in the box opens the folder dialog instead of accepting the typed text.
    ''' </summary>
    Private Sub TextBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextBox1.PreviewKeyDown
        If e.KeyCode = Keys.Enter Then Me.SelectDir()
    End Sub

    Private Sub lbSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbSelect.Click
        Me.SelectDir()
    End Sub

    Private Sub lbOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbOpen.Click
        If Not Me.IsEmpty Then Me.Value.Show()
    End Sub

    Public ReadOnly Property HasValidDir() As Boolean
        Get
            Return Not Me.Value Is Nothing AndAlso Me.Value.Exists
        End Get
    End Property

    ''' <summary>
    ''' Same test as HasValidDir: the path must be non-empty and exist on disk.
    ''' </summary>
    Public Function Validate() As Boolean
        Return Not Me.Value Is Nothing AndAlso Me.Value.Exists
    End Function

    Public Sub SelectDir()
        ' Handlers may set Cancel; the Dir they receive is not read back afterwards.
        Dim mResult As New DirBoxBeforeEventArgs(Me.DefaultDir)
        RaiseEvent BeforeDirBoxSelection(Me, mResult)

        If mResult.Cancel = False Then
            Dim mDir As Dir = Me.Value
            ' Starting folder for the dialog falls back from the current value to DefaultDir, then
            ' to the desktop.
            If mDir Is Nothing Then mDir = Me.DefaultDir
            If mDir Is Nothing Then mDir = Dir.SpecialDirs.DesktopDirectory
            Dim mDirData As String = mDir.ChooseDirName(cc.To.Language("Ordner", "Cartella", "Folder"), True)
            ' An empty result from the dialog leaves the text, flags and events untouched.
            If mDirData > "" Then
                If Me.LayoutName > String.Empty Then cc.My.LayoutMaster.TextValue(Me.LayoutName) = mDirData
                ' DirName runs under OnSet, so TextChanged cannot mark the change. DoChange(True)
                ' is therefore called explicitly, and AfterValueChange is raised here as well as
                ' from TextChanged when the text differs.
                Me.DirName = mDirData
                Me.DoChange(True)
                RaiseEvent AfterValueChange(Me, New EventArgs)

                RaiseEvent AfterDirBoxSelection(Me, New DirBoxEventArgs(Me.Value))
            End If
        End If
    End Sub

    Public Event BeforeDirBoxSelection(ByVal sender As System.Object, ByVal e As DirBoxBeforeEventArgs)
    Public Event AfterDirBoxSelection(ByVal sender As System.Object, ByVal e As DirBoxEventArgs)
    Public Event AfterDirBoxChange(ByVal sender As System.Object, ByVal e As DirBoxEventArgs)
    ''' <summary>
    ''' Runs for typing and for changes made by code alike; only DoChange looks at the OnSet and
    ''' OnClear flags, so both events still fire during those changes.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        RaiseEvent AfterValueChange(Me, e)

        Me.DoChange(True)
        Dim mResult As New DirBoxEventArgs(Me.Value)
        RaiseEvent AfterDirBoxChange(Me, mResult)
    End Sub

    ''' <summary>
    ''' The open label is enabled only when the path exists; this runs on every DoChange, whatever
    ''' the flags.
    ''' </summary>
    Private Sub EnableButton()
        Me.lbOpen.Enabled = Me.HasValidDir

    End Sub

    ''' <summary>
    ''' DoChange(False) clears the flag and raises AfterChange only if the control was marked
    ''' changed.
    ''' </summary>
    Public Sub SetSaved() Implements IChangeableControl.SetSaved
        My.ControlMaster.SetSavedToChildren(Me)
        Me.DoChange(False)
    End Sub

    Dim mIsChanged As Boolean
    ''' <summary>
    ''' AfterChange fires only when the flag actually flips, so repeated edits raise it once until
    ''' the next save or clear.
    ''' </summary>
    Protected Sub DoChange(ByVal Value As Boolean)
        If Not (OnClear) Then
            If Not OnSet Then
                If Me.mIsChanged <> Value Then
                    Me.mIsChanged = Value
                    Me.DoAfterChange()
                End If
            End If
        End If
        Me.EnableButton()

    End Sub

    Public ReadOnly Property IsChanged() As Boolean Implements IChangeableControl.IsChanged
        Get
            Return Me.mIsChanged
        End Get
    End Property
    Public Sub DoAfterChange() Implements IChangeableControl.DoAfterChange
        RaiseEvent AfterChange(Me, New ChangeEventArgs(Me.IsChanged))
    End Sub
    Public Event AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs) Implements IChangeableControl.AfterChange
    Public Event AfterValueChange(ByVal sender As Object, ByVal e As System.EventArgs) Implements IChangeableControl.AfterValueChange

#Region "UnDO"

    ''' <summary>
    ''' Writes the text box directly rather than under OnSet, so restoring an undo value marks the
    ''' control changed.
    ''' </summary>
    Public Sub UnDo(ByVal Item As cc.NorlaRix.Control.UnDo.IUnDoInfo) Implements cc.NorlaRix.Control.UnDo.IUndoableObject.UnDo
        Me.TextBox1.Text = Item.Value
    End Sub


    Private mUnDoText As String
    Public Property UnDoText() As String Implements cc.NorlaRix.Control.UnDo.IUndoableObject.UnDoText
        Get
            Return mUnDoText
        End Get
        Set(ByVal Value As String)
            mUnDoText = Value
        End Set
    End Property

    ''' <summary>
    ''' Mirrors whether UnDoMaster is non-null and is kept in step by that property's setter.
    ''' </summary>
    Private HasUnDo As Boolean
    Dim mUnDoMaster As UnDoMaster

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property UnDoMaster() As UnDoMaster Implements cc.NorlaRix.Control.UnDo.IUndoableObject.UnDoMaster
        Get
            Return Me.mUnDoMaster
        End Get
        Set(ByVal Value As UnDoMaster)
            Me.mUnDoMaster = Value
            HasUnDo = Not Value Is Nothing
        End Set
    End Property


    ''' <summary>
    ''' Text on entering the control is recorded as the before state; the LostFocus handler records
    ''' the after state, giving one undo step per focus visit.
    ''' </summary>
    Private Sub DirSelectionBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If HasUnDo Then
            If Not Me.UnDoMaster Is Nothing Then Me.UnDoMaster.SetBefore(Me, Me.TextBox1.Text)
        End If

    End Sub

    Private Sub DirSelectionBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        If HasUnDo Then
            If Not Me.UnDoMaster Is Nothing Then Me.UnDoMaster.SetAfter(Me, Me.TextBox1.Text)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Dir may be Nothing, because it is taken from Value, which is Nothing for an empty box.
''' </summary>
Public Class DirBoxEventArgs
    Inherits EventArgs
    Public ReadOnly Dir As Dir
    Public Sub New(ByVal Dir As Dir)
        Me.Dir = Dir
    End Sub
End Class

Public Class DirBoxBeforeEventArgs
    Inherits DirBoxEventArgs
    ''' <summary>
    ''' False by default; a BeforeDirBoxSelection handler sets it to skip the dialog.
    ''' </summary>
    Public Cancel As Boolean
    Public Sub New(ByVal Dir As Dir)
        MyBase.New(Dir)
    End Sub
End Class
