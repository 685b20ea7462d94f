' Wraps the Windows Forms button so it can act as a Bar command item: Enabled and Visible pass
' straight through to the base control, and each base click is raised again as the interface Click
' event with CommandItemArgs.
Namespace Standard
 Public Class Button : Inherits Windows.Forms.Button : Implements Bar.ICommandItems
    Public Shadows Property Enabled() As Boolean Implements Bar.ICommandItems.Enabled
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property
    Public Shadows Property Visible() As Boolean Implements Bar.ICommandItems.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property
    Public Event Click(ByVal sender As Object, ByVal e As Bar.CommandItemArgs) Implements Bar.ICommandItems.Click

    ''' <summary>
    ''' The sender becomes this button and the original EventArgs is dropped.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click(Me, New Bar.CommandItemArgs)
    End Sub
    ''' <summary>
    ''' Triggers a click event (normally occuring when the user clicks the button).
    ''' </summary>
    Public Sub DoClick()
        ' Going through OnClick sends the click through Button_Click, so listeners of the
        ' interface Click event are notified too.
        MyBase.OnClick(New EventArgs)
    End Sub
 End Class
End Namespace
