' A file-path input control in which a text box holds the path, and either a click on the image
' label or the Enter key opens a file dialog through SelectFile. The rest of the file supplies
' event-argument classes and state structures for editors and list sorting. The text box text is
' the only stored path: Value, FileName and IsEmpty all read it, and Value wraps it in a cached
' File object. Programmatic writes set OnSet or OnClear around the text change so that DoChange
' ignores it, while user edits mark the control changed. Focus events hand the text before and
' after editing to an attached UnDoMaster.
Option Explicit On
Imports cc.NorlaRix.Control
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Control.UnDo

Namespace Global.cc.NorlaRix.Control
<System.ComponentModel.DefaultEvent("AfterFileBoxSelection")>
Partial Public Class FileSelectionBox
Implements IUndoableObject, IChangeableControl
    ''' <summary>
    ''' Set at the end of the constructor, so Value returns Nothing while InitializeComponent runs
    ''' and no File is built during construction.
    ''' </summary>
    Dim IsInitialized As Boolean
    Public Event BeforeFileBoxSelection(sender As Object, e As FileBoxBeforeEventArgs)
    Public Event AfterFileBoxSelection(sender As Object, e As FileBoxEventArgs)
    Public Event AfterFileBoxChange(sender As Object, e As FileBoxEventArgs)
    Public Event AfterChange(sender As Object, e As ChangeEventArgs) Implements IChangeableControl.AfterChange
    Public Event AfterValueChange(sender As Object, e As EventArgs) Implements IChangeableControl.AfterValueChange

    ''' <summary>
    ''' While either flag is true, DoChange ignores its calls, so the TextChanged fired by a
    ''' programmatic write does not mark the control as changed.
    ''' </summary>
    Public OnClear As Boolean
    Public OnSet As Boolean
    Public LayoutName As String

    Public Sub New()
        InitializeComponent()
        IsInitialized = True
    End Sub

    Public Sub Fill()
    End Sub
    ''' <summary>
    ''' Clearing is not a user edit. The TextChanged from TextBox1.Clear is ignored under OnClear,
    ''' then DoChange(False) resets the changed flag, raising AfterChange(False) only if the control
    ''' had been marked changed.
    ''' </summary>
    Public Sub [Clear]()
        OnClear = True
        TextBox1.Clear()
        OnClear = False
        DoChange(False)
    End Sub
    ''' <summary>
    ''' Loads a file without marking the control changed, and a Nothing file empties the box,
    ''' because the assignment goes through the Value setter.
    ''' </summary>
    Public Sub SetData(Value As File)
        OnSet = True
        Me.Value = Value
        OnSet = False
    End Sub
    ''' <summary>
    ''' Copies the path into the given File only when the box holds non-whitespace text; otherwise
    ''' the target is left untouched.
    ''' </summary>
    Public Sub GetData(Value As File)
        If Not IsEmpty Then Value.LongName = Me.Value.LongName
    End Sub
    Public Sub Quit()
        Dispose()
    End Sub
    Public Sub FromName(FileName As String)
        Me.FileName = FileName
    End Sub
    ''' <summary>
    ''' Shadows the base Text so that reads and writes go to the inner text box; writes set OnSet
    ''' and so leave the changed flag alone.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
   Public Shadows Property Text() As String
        Get
            Return TextBox1.Text
        End Get
        Set(ByVal Value As String)
            OnSet = True
            TextBox1.Text = Value
            OnSet = False
        End Set
    End Property
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property TextBox() As System.Windows.Forms.TextBox
        Get
            Return TextBox1
        End Get
    End Property
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ImageLabel() As System.Windows.Forms.Label
        Get
            Return ImageLabel1
        End Get
    End Property
    ''' <summary>
    ''' Shares storage with Text, and setting it is how the other members change the path without
    ''' touching the changed flag.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property FileName() As String
        Get
            Return TextBox1.Text
        End Get
        Set(ByVal Value As String)
            OnSet = True
            TextBox1.Text = Value
            OnSet = False
        End Set
    End Property
    Dim mValue As File
    Dim mFile As File
    ''' <summary>
    ''' Builds a File from the text only at run time, after construction, and only when the text is
    ''' non-empty; the &gt; "" comparison also treats Nothing as empty. The same File instance is
    ''' reused and its LongName updated, so a reference taken earlier follows later edits. For
    ''' example, text "a.txt" then "b.txt" returns one object whose LongName becomes "b.txt".
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Value As File
        Get
            If FileName > "" AndAlso IsInitialized AndAlso Not DesignMode Then
                If mValue Is Nothing Then
                    mValue = New File(FileName)
                Else : mValue.LongName = FileName
                End If
                Return mValue
            End If
            Return Nothing
        End Get
        Set(ByVal Value As File)
            If Value Is Nothing Then
                FileName = ""
            Else : FileName = Value.LongName
            End If
        End Set
    End Property
    ''' <summary>
    ''' Marked obsolete with the error flag set to True, so code that refers to it does not compile;
    ''' it only forwards to Value.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), Obsolete("Use Value instead", True)> _
    Public Property File() As File
        Get
            Return Value
        End Get
        Set(ByVal Value As File)
            Me.Value = Value
        End Set
    End Property
    Dim mDefaultDir As Dir
    ''' <summary>
    ''' Resolved once, on first read: from the layout's stored default when LayoutName is set,
    ''' otherwise the desktop. The result is cached, so setting LayoutName afterwards has no effect
    ''' until DefaultDir is set back to Nothing.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property DefaultDir() As Dir
        Get
            If mDefaultDir Is Nothing Then
                If LayoutName IsNot Nothing Then
                    mDefaultDir = cc.My.LayoutMaster.DefaultDirValue(LayoutName)
                Else : mDefaultDir = Dir.SpecialDirs.DesktopDirectory
                End If
            End If
            Return mDefaultDir
        End Get
        Set(ByVal Value As Dir)
            mDefaultDir = Value
        End Set
    End Property
    ''' <summary>
    ''' Handlers of BeforeFileBoxSelection receive the current file, the defaults and the filter,
    ''' and may edit them or set Cancel. The dialog then opens with whatever the arguments hold, not
    ''' with the control's own properties.
    ''' </summary>
    Public Sub SelectFile()
        Dim FileBoxBeforeEventArgs As New FileBoxBeforeEventArgs(Value)
        FileBoxBeforeEventArgs.DefaultDir = DefaultDir
        FileBoxBeforeEventArgs.DefaultName = DefaultName
        FileBoxBeforeEventArgs.FilterItems = Filter
        FileBoxBeforeEventArgs.LayoutName = LayoutName
        RaiseEvent BeforeFileBoxSelection(Me, FileBoxBeforeEventArgs)
        If FileBoxBeforeEventArgs.Cancel Then Return
        Dim File As File
        ' Nothing here means the dialog produced no file, and the control keeps its text and its
        ' changed state.
        File = File.OpenFile(FileBoxBeforeEventArgs.DefaultDir, FileBoxBeforeEventArgs.DefaultName, "", FileBoxBeforeEventArgs.FilterItems)
        If File IsNot Nothing Then
            FileName = File.LongName
            ' With a layout name, the chosen file's directory and name are stored in that layout's
            ' registry setting bag under DefaultDir and DefaultName.
            If FileBoxBeforeEventArgs.LayoutName > "" Then
                Dim Bag = New Bag
                Bag.DirValue("DefaultDir") = CType(File, FileId).Dir
                Bag.TextValue("DefaultName") = File.Name
                cc.My.LayoutMaster.RegistrySettingBag(FileBoxBeforeEventArgs.LayoutName) = Bag
            End If

            ' The FileName setter suppressed change tracking, so the selection is marked as a
            ' change explicitly here before the events go out.
            DoChange(True)
            RaiseEvent AfterValueChange(Me, New EventArgs)
            RaiseEvent AfterFileBoxSelection(Me, New FileBoxEventArgs(File))
        End If
    End Sub
    Dim mDefaultName As String
    ''' <summary>
    ''' When no name was set, the current file's name is taken and cached on first read. Later path
    ''' changes do not update it until it is set back to empty.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Property DefaultName() As String
        Get
            If mDefaultName = "" AndAlso Value IsNot Nothing Then
                mDefaultName = Value.Name
            End If
            Return mDefaultName
        End Get
        Set(ByVal Value As String)
            mDefaultName = Value
        End Set
    End Property
    Dim mFilter As FileFilter
    ''' <summary>
    ''' Created on first access and then kept, so callers configure it in place; SelectFile passes
    ''' this same instance to the before-selection arguments.
    ''' </summary>
    Public ReadOnly Property Filter() As FileFilter
        Get
            If mFilter Is Nothing Then mFilter = New FileFilter
            Return mFilter
        End Get
    End Property
    ''' <summary>
    ''' Keeps the window background when the box is made read-only, so it does not take the greyed
    ''' colour WinForms gives read-only text boxes. Turning read-only off leaves the colour as it
    ''' is.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
Public Property IsReadOnly As Boolean
        Get
            Return TextBox1.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            TextBox1.ReadOnly = Value
            If Value Then TextBox1.BackColor = SystemColors.Window
        End Set
    End Property
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return TextBox1.Text.Trim = ""
        End Get
    End Property
    ''' <summary>
    ''' Falls through to the Boolean default, False, when there is no file.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.Browsable(False)> _
    Public ReadOnly Property ExitsFile() As Boolean
        Get
            If Value IsNot Nothing Then Return Value.Exists
        End Get
    End Property
    ''' <summary>
    ''' True only at run time, for a non-empty path whose file exists; Validate applies the same
    ''' test.
    ''' </summary>
    Public ReadOnly Property HasValidFile As Boolean
        Get
            Return Value IsNot Nothing AndAlso Value.Exists()
        End Get
    End Property
    Public Function Validate() As Boolean
        Return Value IsNot Nothing AndAlso Value.Exists()
    End Function
    Private Sub TextBox1_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles TextBox1.PreviewKeyDown
        If e.KeyCode = Keys.Enter Then
            If e.Modifiers = Keys.None Then
            End If
        End If
    End Sub
    Private Sub ImageLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImageLabel1.Click
        SelectFile()
    End Sub
    ''' <summary>
    ''' Fires for user typing and programmatic writes alike. AfterValueChange and AfterFileBoxChange
    ''' are raised either way, while DoChange(True) only counts when OnSet and OnClear are false.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        RaiseEvent AfterValueChange(Me, e)
        DoChange(True)
        Dim Changed As New FileBoxEventArgs(Value)
        RaiseEvent AfterFileBoxChange(Me, Changed)
    End Sub

    ''' <summary>
    ''' Lets the control master reset the child controls first, then clears this control's own flag,
    ''' raising AfterChange(False) if it had been set.
    ''' </summary>
    Public Sub SetSaved() Implements IChangeableControl.SetSaved
        My.ControlMaster.SetSavedToChildren(Me)
        DoChange(False)
    End Sub
    ''' <summary>
    ''' Raises AfterChange only when the flag actually flips. Two edits in a row give one
    ''' AfterChange(True), and a save after them gives one AfterChange(False).
    ''' </summary>
    Protected Overloads Sub DoChange(Value As Boolean)
        If OnClear OrElse OnSet Then Exit Sub
        If mIsChanged <> Value Then
            mIsChanged = Value
            DoAfterChange()
        End If
    End Sub
    Dim mIsChanged As Boolean
    Public ReadOnly Property IsChanged As Boolean Implements IChangeableControl.IsChanged
        Get
            Return mIsChanged
        End Get
    End Property
    Public Sub DoAfterChange() Implements IChangeableControl.DoAfterChange
        RaiseEvent AfterChange(Me, New ChangeEventArgs(IsChanged))
    End Sub
    Dim mUnDoText As String
    Public Property UnDoText As String Implements IUndoableObject.UnDoText
        Get
            Return mUnDoText
        End Get
        Set(ByVal Value As String)
            mUnDoText = Value
        End Set
    End Property
    ''' <summary>
    ''' Writes the text box directly rather than through FileName, so OnSet stays false and the
    ''' restored text is counted as a change.
    ''' </summary>
    Public Sub UnDo(ByVal Item As IUnDoInfo) Implements IUndoableObject.UnDo
        TextBox1.Text = CStr(Item.Value)
    End Sub
    Dim HasUnDo As Boolean
    Dim mUnDoMaster As UnDoMaster
    ''' <summary>
    ''' HasUnDo mirrors whether a master is attached, and the focus handlers check both.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property UnDoMaster() As UnDoMaster Implements IUndoableObject.UnDoMaster
        Get
            Return mUnDoMaster
        End Get
        Set(ByVal Value As UnDoMaster)
            mUnDoMaster = Value
            HasUnDo = Value IsNot Nothing
        End Set
    End Property

    ''' <summary>
    ''' Records the text on entry, and the LostFocus handler records it on exit, so the master
    ''' receives both values for one editing session.
    ''' </summary>
    Private Sub FileSelectionBox_GotFocus(sender As Object, e As EventArgs) Handles MyBase.GotFocus
        If HasUnDo AndAlso UnDoMaster IsNot Nothing Then
            UnDoMaster.SetBefore(Me, TextBox1.Text)
        End If
    End Sub

    ''' <summary>
    ''' Enter without modifiers opens the file dialog, just as clicking the image label does.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.None Then
            SelectFile()
        End If
    End Sub

    Private Sub FileSelectionBox_LostFocus(sender As Object, e As EventArgs) Handles MyBase.LostFocus
        If HasUnDo AndAlso UnDoMaster IsNot Nothing Then
            UnDoMaster.SetAfter(Me, TextBox1.Text)
        End If
    End Sub
End Class

''' <summary>
''' Carries the file, which may be Nothing when the text is empty; HasFile tests for that.
''' </summary>
Public Class FileBoxEventArgs
    Inherits EventArgs
    Public ReadOnly File As File
    Public Sub New(ByVal File As File)
        Me.File = File
    End Sub
    Public ReadOnly Property HasFile As Boolean
        Get
            Return File IsNot Nothing
        End Get
    End Property
End Class

''' <summary>
''' Writable arguments handed to handlers before the dialog opens. SelectFile reads DefaultDir,
''' DefaultName, FilterItems, LayoutName and Cancel back after raising the event.
''' </summary>
Public Class FileBoxBeforeEventArgs
    Inherits FileBoxEventArgs
    Dim mDefaultDir As Dir
    Public Property DefaultDir As Dir
        Get
            Return mDefaultDir
        End Get
        Set(ByVal Value As Dir)
            mDefaultDir = Value
        End Set
    End Property
    Dim mDefaultName As String
    Public Property DefaultName As String
        Get
            Return mDefaultName
        End Get
        Set(ByVal Value As String)
            mDefaultName = Value
        End Set
    End Property
    ''' <summary>
    ''' A text view of FilterItems: reading formats the filter as a string, and writing assigns to
    ''' the Filter property of the current FilterItems, creating one first if needed.
    ''' </summary>
    Public Property Filter As String
        Get
            Return FilterItems.ToString
        End Get
        Set(ByVal NewValue As String)
            FilterItems.Filter = NewValue
        End Set
    End Property
    Dim mFilterItems As FileFilter
    ''' <summary>
    ''' Setting it stores the new instance, then writes its string form back through Filter. Setting
    ''' Nothing leaves a fresh FileFilter with an empty filter, because the getter creates one
    ''' before Filter assigns "".
    ''' </summary>
    Public Property FilterItems As FileFilter
        Get
            If mFilterItems Is Nothing then
                mFilterItems = New FileFilter
            End If
            Return mFilterItems
     End Get
     Set(NewValue As FileFilter)
            mFilterItems = NewValue
            If NewValue Is Nothing then
                Filter = ""
            Else : Filter = NewValue.ToString
            End If
        End Set
    End Property

    ''' <summary>
    ''' An empty or Nothing value makes SelectFile skip storing the chosen directory and name.
    ''' </summary>
    Friend LayoutName As String
    Public Shadows Cancel As Boolean
    Public Sub New(ByVal File As File)
        MyBase.New(File)
    End Sub
End Class

Public Class ControlCancelEventArgs
    Inherits System.EventArgs
    Public Cancel As Boolean
End Class


''' <summary>
''' A flag set passed by value inside the state-change arguments; Clear resets all five flags to
''' False.
''' </summary>
Public Structure ItemsEditorStates
    Public Changed As Boolean
    Public CanAdd As Boolean
    Public CanEdit As Boolean
    Public CanDelete As Boolean
    Public CanCopy As Boolean
    Public Sub Clear()
        Changed = False
        CanDelete = False
        CanAdd = False
        CanCopy = False
        CanEdit = False
    End Sub
End Structure

Public Structure ItemEditorStates
    Public Changed As Boolean
    Public CanSave As Boolean
    Public Sub Clear()
        ' Nothing assigned to a Boolean is False, so this clears the flag just as the next line
        ' clears CanSave.
        Changed = Nothing
        CanSave = False
    End Sub
End Structure

''' <summary>
''' Holds a copy of the states behind a read-only property; the Before variant exposes States as a
''' writable field instead.
''' </summary>
Public Class ItemsEditorStateChangeEventArgs
    Inherits EventArgs
    Private mStates As ItemsEditorStates
    Public Sub New(ByVal States As ItemsEditorStates)
        mStates = States
    End Sub
    Public ReadOnly Property States As ItemsEditorStates
        Get
            Return mStates
        End Get
    End Property
End Class

Public Class ItemsEditorBeforeStateChangeEventArgs
    Inherits EventArgs
    Public States As ItemsEditorStates
    Public Sub New(ByVal States As ItemsEditorStates)
        Me.States = States
    End Sub
End Class

Public Class ItemEditorStateChangeEventArgs
    Inherits EventArgs
    Private mStates As ItemEditorStates
    Public Sub New(ByVal States As ItemEditorStates)
        mStates = States
    End Sub
    Public ReadOnly Property States As ItemEditorStates
        Get
            Return mStates
        End Get
    End Property
End Class
Public Class ItemEditorBeforeStateChangeEventArgs
    Inherits EventArgs
    Public States As ItemEditorStates
    Public Sub New(ByVal States As ItemEditorStates)
        Me.States = States
    End Sub
End Class

Public Class ItemsEditorActionEventArgs
    Inherits EventArgs
    Private mEditAction As EditItemsActions
    Public Sub New(ByVal EditAction As EditItemsActions)
        mEditAction = EditAction
    End Sub
    Public ReadOnly Property EditAction As EditItemsActions
        Get
            Return mEditAction
        End Get
    End Property
End Class
Public Class ItemEditorActionEventArgs
    Inherits EventArgs
    Private mEditAction As EditItemActions
    Public Sub New(ByVal EditAction As EditItemActions)
        mEditAction = EditAction
    End Sub
    Public ReadOnly Property EditAction As EditItemActions
        Get
            Return mEditAction
        End Get
    End Property
End Class
''' <summary>
''' IsAscending is a Boolean view of SortOrder: setting False selects Descending, and reading gives
''' True only for Ascending.
''' </summary>
Public Class ListSortEventArgs
    Inherits EventArgs
    Private mColumnIndex As Integer
    Public DataType As ColumnDataTypes
    Private mSortOrder As SortOrder
    Public Sub New(ByVal ColumnIndex As Integer)
        mColumnIndex = ColumnIndex
    End Sub
    Public ReadOnly Property ColumnIndex As Integer
        Get
            Return mColumnIndex
        End Get
    End Property
    Public Property IsAscending As Boolean
        Get
            Return SortOrder = cc.NorlaRix.Control.SortOrder.Ascending
        End Get
        Set(ByVal Value As Boolean)
            If Value Then mSortOrder = cc.NorlaRix.Control.SortOrder.Ascending Else mSortOrder = cc.NorlaRix.Control.SortOrder.Descending
        End Set
    End Property
    Public Property SortOrder As SortOrder
        Get
            Return mSortOrder
        End Get
        Set(ByVal Value As SortOrder)
            mSortOrder = Value
        End Set
    End Property
End Class
''' <summary>
''' Adds a Cancel field to the sort arguments.
''' </summary>
Public Class ListSortingEventArgs
    Inherits ListSortEventArgs
    Public Cancel As Boolean
    Public Sub New(ByVal ColumnIndex As Integer)
        MyBase.New(ColumnIndex)
    End Sub
End Class

End Namespace
