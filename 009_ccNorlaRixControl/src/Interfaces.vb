''' <summary>
''' A control that keeps its layout (bounds, columns, split positions) in a bag under LayoutName.
''' </summary>
Public Interface ILayoutControl
    Event AfterLayout(ByVal sender As Object, ByVal e As LayoutEventArgs)
    Event BeforeLayout(ByVal sender As Object, ByVal e As LayoutBeforeEventArgs)
    Function GetLayout() As Data.Bag
    Sub SetLayout(ByVal LayoutName As String)
    Sub SetLayout(ByVal Value As Data.Bag)
    Sub SaveLayout()
    Property LayoutName() As String
    Property IsEnableLayout() As Boolean
End Interface

''' <summary>
''' A control whose value the user edits; IsChanged holds until SetSaved.
''' </summary>
Public Interface IChangeableControl
    Event AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs)
    Event AfterValueChange(ByVal sender As Object, ByVal e As EventArgs)
    ReadOnly Property IsChanged() As Boolean
    Sub DoAfterChange()
    Sub SetSaved()
End Interface

Public Interface ISuspendLayoutControl
    ReadOnly Property IsLayoutSuspended() As Boolean
End Interface

''' <summary>
''' A labelled field: a caption label beside its editor control.
''' </summary>
Public Interface IPanelControl
    Inherits IChangeableControl
    Sub Fill()
    Sub Clear()
    Property Value() As String
    Sub Quit()
    ReadOnly Property Control() As System.Windows.Forms.Control
    Property LabelWidth() As Integer
    Property MaxFieldWidth() As Integer
    Property Text() As String
    Property IsLabelBorder() As Boolean
    Property TextAlignment() As StringAlignment
    Property TextLineAlignment() As StringAlignment
    ReadOnly Property EditorControl() As System.Windows.Forms.Control
    ReadOnly Property LabelControl() As System.Windows.Forms.Control
End Interface

Public Enum SortOrder
    None
    Ascending
    Descending
End Enum

Public Enum ColumnDataTypes
    Text
    DateTime
    Number
End Enum

Public Enum EditItemsActions
    Add
    Edit
    Delete
    Copy
    Paste
End Enum

Public Enum EditItemActions
    Save
    AcceptReject
End Enum

Public Enum VerticalAlignment
    Top
    Center
    Bottom
End Enum

''' <summary>
''' The values are the shell's taskbar progress flags (TBPF_*).
''' </summary>
Public Enum IconProgressStates
    NoProgress = 0
    Indeterminate = 1
    Normal = 2
    [Error] = 4
    Paused = 8
End Enum
