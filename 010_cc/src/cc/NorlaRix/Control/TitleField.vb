' A panel control that carries a text value, a bold-font flag and field-info events. Setting
' IsFontBold stores the flag and passes it to My.ControlMaster. Moving the mouse onto the panel
' raises BeforeFieldInfo, and moving it off raises AfterFieldInfo.
Imports System.ComponentModel

Namespace cc.NorlaRix.Control
Public Class TitleField
    Inherits DevComponents.DotNetBar.PanelEx
    Implements IInfoTextControl, IControlMaster

    Public Overridable Shadows Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property

    Public ReadOnly Property IsEmpty() As Boolean
        Get
            ' VB string equality treats Nothing as equal to "", so an unset text also counts as
            ' empty.
            Return Text = ""
        End Get
    End Property

    Private mIsFontBold As Boolean
    <Category("Advanced"), Browsable(True)> _
    Public Property IsFontBold() As Boolean Implements IControlMaster.IsFontBold
        Get
            Return mIsFontBold
        End Get
        Set(ByVal value As Boolean)
            mIsFontBold = value
            ' The flag is stored first, so the getter returns the new value whatever SetFontBold
            ' does with it.
            My.ControlMaster.SetFontBold(Me, value)
        End Set
    End Property

    Public Event BeforeFieldInfo(ByVal obj As Object, ByVal e As FieldInfoBeforeEventArgs) Implements IInfoTextControl.BeforeFieldInfo
    Private Sub TextBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' The event carries the control name and three wordings of one label for cc.To.Language.
        RaiseEvent BeforeFieldInfo(Me, New FieldInfoBeforeEventArgs(Me.Name, cc.To.Language("Text Wert", "Valore testo", "Text value")))
    End Sub

    Public Event AfterFieldInfo(ByVal obj As Object, ByVal e As FieldInfoEventArgs) Implements IInfoTextControl.AfterFieldInfo
    Private Sub TextField_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        ' This pairs with the enter handler and passes only the control name.
        RaiseEvent AfterFieldInfo(Me, New FieldInfoEventArgs(Me.Name))
    End Sub
End Class
End Namespace
