Namespace cc.NorlaRix.Control.Metro
''' <summary>
''' On-screen number pad for a field: digits, the decimal separator (with IsDecimals), backspace,
''' clear and Enter (with IsEnterKey). A key goes into the field's text box at its selection;
''' Enter moves to NextFocusControl and raises the args' AfterEnterKey.
''' </summary>
Public Class MetroNumberKeyboard
    Inherits UserControl
    Implements IMetroSelectorControl

    Public Args As MetroKeyboardArgs
    Private ReadOnly KeyPanel As New TableLayoutPanel

    Public Sub Fill(ByVal Args As MetroKeyboardArgs) Implements IMetroSelectorControl.Fill
        Me.Args = Args
        Size = New Size(270, 270)
        KeyPanel.Dock = DockStyle.Fill
        KeyPanel.ColumnCount = 3
        KeyPanel.RowCount = 5
        For i As Integer = 0 To 2
            KeyPanel.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.3F))
        Next
        For i As Integer = 0 To 4
            KeyPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 20.0F))
        Next
        Dim Sep As String = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        For Each k As String In New String() {"7", "8", "9", "4", "5", "6", "1", "2", "3", If(Args.IsDecimals, Sep, ""), "0", "{BACKSPACE}", "{Clear}", "", If(Args.IsEnterKey, "{ENTER}", "")}
            Dim b As New DevComponents.DotNetBar.ButtonX
            b.Dock = DockStyle.Fill
            b.Tag = k
            b.Text = k.Replace("{BACKSPACE}", ChrW(&H2190)).Replace("{Clear}", "C").Replace("{ENTER}", ChrW(&H21B5))
            b.Visible = k > ""
            AddHandler b.Click, AddressOf Key_Click
            KeyPanel.Controls.Add(b)
        Next
        Controls.Add(KeyPanel)
        Visible = False
    End Sub

    Private Sub Key_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Key As String = CStr(CType(sender, System.Windows.Forms.Control).Tag)
        Dim TextBox As System.Windows.Forms.TextBox = Args.TextBox
        Select Case Key
            Case "{ENTER}"
                Args.OnENTER = True
                If Args.NextFocusControl IsNot Nothing Then MetroKeyboardArgs.hNextFocusField(Args.NextFocusControl)
                Args.OnENTER = False
            Case "{Clear}"
                TextBox.Clear()
            Case "{BACKSPACE}"
                If TextBox.SelectionLength = 0 AndAlso TextBox.SelectionStart > 0 Then TextBox.Select(TextBox.SelectionStart - 1, 1)
                TextBox.SelectedText = ""
            Case Else
                TextBox.SelectedText = Key
        End Select
        Dim Args_ As New DevComponents.DotNetBar.Keyboard.KeyboardKeyEventArgs(Key)
        Args.doAfterSentKey(Me, Args_)
        If Key = "{ENTER}" Then Args.doAfterEnterKey(Me, Args_)
    End Sub

    Public ReadOnly Property Control() As System.Windows.Forms.Control Implements IMetroSelectorControl.Control
        Get
            Return Me
        End Get
    End Property

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property SelectedValue() As Object Implements IMetroSelectorControl.SelectedValue
        Get
            Return Args.TextBox.Text
        End Get
        Set(ByVal value As Object)
            Args.TextBox.Text = CStr(value)
        End Set
    End Property

    Public Sub SetBaseColor(ByVal Color As Color) Implements IMetroSelectorControl.SetBaseColor
        BackColor = Color.FromArgb(200, Color)
        For Each b As System.Windows.Forms.Control In KeyPanel.Controls
            b.BackColor = Color
        Next
    End Sub
End Class
End Namespace
