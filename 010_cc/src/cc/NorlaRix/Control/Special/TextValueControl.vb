' Wraps a TextField with its drop-down button shown and passes its value through unchanged.
' Validation comes only from the base AddErrors. Focus changes of the inner text box are re-raised
' as this control's own GotFocus and LostFocus events, with the control as sender.
Imports cc.Country.Italy
Namespace cc.NorlaRix.Control.Special
Public Class TextValueControl
    Implements IValidationControl

    ''' <summary>
    ''' These events are raised by the inner box's focus handlers, so subscribers see this control
    ''' rather than the inner TextBox.
    ''' </summary>
    Public Event GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    Public valMustBeValid As Boolean = True

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.TextField.ButtonDropDown.Visible = True
        ' The WithEvents reference connects the inner box's focus events to the forwarding
        ' handlers below.
        MyText = TextBox

    End Sub
    Private WithEvents MyText As System.Windows.Forms.TextBox

    Public Overrides Sub Fill()
    End Sub
    Public Overrides Sub Clear()
        MyBase.Clear()
        ' The background reset follows the base clear, so no highlight colour survives clearing.
        TextBox.BackColor = System.Drawing.SystemColors.Window
    End Sub


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
Public Overrides Property Value() As String
        Get
            ' No space stripping or validation here, unlike the tax-number controls.
            Return MyBase.Value
        End Get
        Set(ByVal value As String)
            MyBase.Value = value

        End Set
    End Property
    Public Overloads Overrides Function AddErrors(ByVal Parent As cc.NorlaRix.Control.Validation) As cc.NorlaRix.Control.Validation
        Dim Val As Validation
        Val = MyBase.AddErrors(Parent)

        ' The result comes only from the base validation, whether or not it holds an error.
        If Val IsNot Nothing AndAlso Val.HasError() Then Return Val

        If valMustBeValid = True AndAlso TextBox.Text.Trim <> "" Then
        End If

        Return Val
    End Function


    Private Sub TextValueControl_AfterChange(ByVal sender As System.Object, ByVal e As cc.NorlaRix.Control.ChangeEventArgs) Handles Me.AfterChange

    End Sub

    Private Sub MyText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyText.GotFocus
        ' Forwards the focus event with this control as sender and the original arguments.
        RaiseEvent GotFocus(Me, e)

    End Sub

    Private Sub MyText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyText.LostFocus
        RaiseEvent LostFocus(Me, e)
    End Sub

End Class
End Namespace
