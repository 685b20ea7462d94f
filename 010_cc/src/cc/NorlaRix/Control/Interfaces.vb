Namespace cc.NorlaRix.Control

''' <summary>
''' A control that tells its field information (help text) while the pointer is over it.
''' </summary>
Public Interface IInfoTextControl
    Event BeforeFieldInfo(ByVal sender As Object, ByVal e As FieldInfoBeforeEventArgs)
    Event AfterFieldInfo(ByVal sender As Object, ByVal e As FieldInfoEventArgs)
End Interface

''' <summary>
''' A control whose font weight is set through My.ControlMaster.
''' </summary>
Public Interface IControlMaster
    Property IsFontBold() As Boolean
End Interface

''' <summary>
''' A field that adds its errors as a child of the parent Validation.
''' </summary>
Public Interface IValidationControl
    Function AddErrors(ByVal Parent As Validation) As Validation
End Interface

''' <summary>
''' The work a ProgressionForm runs on Shown.
''' </summary>
Public Interface IProgressionWork
    Sub Run(ByVal WorkArgs As Object)
End Interface

''' <summary>
''' A menu item that a DCContextMenu shows as a clone of itself in place of the bar's copy.
''' </summary>
Public Interface IDCContextMenuItem
    Function GetClone() As DevComponents.DotNetBar.BaseItem
    Sub Quit()
End Interface

''' <summary>
''' An editor that a TabPanelItem adds to its tab on first expand (FillControl).
''' </summary>
Public Interface IControl
    ReadOnly Property Control() As System.Windows.Forms.Control
End Interface

Public Interface IFillControl
    Sub Fill()
End Interface

Public Enum TabPanelItemColorStates
    [Default]
    Normal
    Selected
End Enum

Public Class FoldingPanelItemEventArgs
    Inherits EventArgs
    Public ReadOnly FoldingPanelItem As FoldingPanelItem
    Public Sub New(ByVal FoldingPanelItem As FoldingPanelItem)
        Me.FoldingPanelItem = FoldingPanelItem
    End Sub
End Class

Public Class FoldingPanelItemBeforeEventArgs
    Inherits FoldingPanelItemEventArgs
    Public Cancel As Boolean
    Public Sub New(ByVal FoldingPanelItem As FoldingPanelItem)
        MyBase.New(FoldingPanelItem)
    End Sub
End Class

End Namespace

Namespace cc.NorlaRix.Control.Metro

''' <summary>
''' A keyboard or picker that a MetroKeyboardArgs shows for a field.
''' </summary>
Public Interface IMetroSelectorControl
    Sub Fill(ByVal Args As MetroKeyboardArgs)
    ReadOnly Property Control() As System.Windows.Forms.Control
    Property SelectedValue() As Object
    Sub SetBaseColor(ByVal Color As Color)
End Interface

Public Enum MetroKeyboardTypes
    UserDefined
    Text
    Numeric
    TextSelector
End Enum

''' <summary>
''' Where the keyboard opens beside its field; Floating opens it in its own window, Emtpy (unset)
''' at the bottom of the form.
''' </summary>
Public Enum MetroKeyboardAlignments
    Emtpy
    Bottom
    Right
    Top
    Left
    TopRight
    Floating
End Enum

End Namespace
