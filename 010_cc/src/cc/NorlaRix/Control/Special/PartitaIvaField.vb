' A digit-only TextField for Italian VAT numbers. Every assignment through Text, Value or
' PartitaIva, and every focus loss, runs ValidateVatId. ValidateVatId checks only entries that
' parse to exactly 11 characters, colouring invalid ones gold and reformatting valid ones. Value
' returns the text without spaces, and focus entry restores that compact form.
Imports cc.Country.Italy

Namespace cc.NorlaRix.Control.Special
Public Class PartitaIvaField
    Inherits TextField
    Public valMustBeValid As Boolean = True
    Private WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public Sub New()
        MyBase.New()
        ' Restricts typing to the ten digits.
        AllowedChars = "0123456789"

        TextBox1 = TextBox

        Me.ButtonDropDown.Visible = False
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PartitaIvaField))
        Me.SuspendLayout()
        '
        'PartitaIvaField
        '
        Me.AllowedChars = "0123456789"
        Me.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
        Me.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.None
        Me.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ButtonClear.Image = CType(resources.GetObject("PartitaIvaField.ButtonClear.Image"), System.Drawing.Image)
        Me.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.Size = New System.Drawing.Size(110, 20)
        Me.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.ResumeLayout(False)

    End Sub

    Public Overrides Sub Clear()
        MyBase.Clear()
        Me.BackColor = System.Drawing.SystemColors.Window
    End Sub

    Private mPartitaIva As PartitaIva
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property PartitaIva() As PartitaIva
        Get
            If mPartitaIva Is Nothing Then mPartitaIva = New PartitaIva

            ' The cached instance is re-parsed from the current text on every read.
            mPartitaIva.FromString(MyBase.Text)

            Return mPartitaIva
        End Get
        Set(ByVal value As PartitaIva)
            mPartitaIva = value

            If value Is Nothing Then
                MyBase.Text = ""
            Else
                ' MyBase.Text skips this class's Text override; validation follows explicitly on
                ' the next line.
                MyBase.Text = value.ToFormat()
            End If
            ValidateVatId()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Overrides Property Value() As String
        Get
            Return MyBase.Value.Replace(" ", String.Empty)
        End Get
        Set(ByVal value As String)
            ' OnSet is raised for the duration of the base assignment and validation.
            OnSet = True

            MyBase.Value = value
            ValidateVatId()

            OnSet = False
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            ' Any assignment through this property is validated right away.
            OnSet = True

            MyBase.Text = value
            ValidateVatId()

            OnSet = False
        End Set
    End Property
    Private Function ValidateVatId() As Boolean
        If valMustBeValid = False Then Return True

        Me.BackColor = System.Drawing.SystemColors.Window

        ' The string comparison is True only for non-empty text.
        If Me.Text > "" Then
            Dim VATID As New PartitaIva(Me.Text)


            ' Only a parsed value of exactly 11 characters is checked. Shorter or longer input,
            ' such as 10 digits while typing, keeps the normal colour.
            If VATID.ToString.Length = 11 Then
                If VATID.Validate() = False Then
                    Me.BackColor = Color.Gold
                Else
                    ' Writing MyBase.Text bypasses the override, so storing the formatted number
                    ' does not re-enter ValidateVatId.
                    MyBase.Text = VATID.ToFormat
                End If
            End If
        End If
    End Function
    Private Sub TextBox1_GotFocus1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        ' On entry the text is replaced by its space-free Value for editing.
        MyBase.Value = Value
    End Sub
    Private Sub TextBox1_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        ValidateVatId()
    End Sub

End Class
End Namespace
