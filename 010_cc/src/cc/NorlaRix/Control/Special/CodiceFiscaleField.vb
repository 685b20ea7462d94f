' A TextField that types in upper case and checks an Italian tax code or, for entries below 13
' non-whitespace characters, a VAT number. Validation runs on focus loss and on assignment through
' Value or CodiceFiscale. An invalid entry turns the field gold, and a valid tax code is rewritten
' formatted. Value and the focus handler hand back the text without spaces.
Imports cc.Country.Italy
Namespace cc.NorlaRix.Control.Special
Public Class CodiceFiscaleField
    Inherits TextField
    Public valMustBeValid As Boolean = True
    Public Sub New()
        MyBase.New()

        TextBox1 = TextBox

        Me.ButtonDropDown.Visible = False
        TextBox1.CharacterCasing = CharacterCasing.Upper
    End Sub

    Private WithEvents TextBox1 As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'CodiceFiscaleField
        '
        Me.BackgroundStyle.Class = ""
        Me.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ButtonDropDown.Visible = False
        Me.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.Name = "Codice Fiscale"
        Me.Size = New System.Drawing.Size(110, 20)
        Me.ResumeLayout(False)

    End Sub

    Public Overrides Sub Clear()
        MyBase.Clear()
        ' Drops any gold warning colour after the base clears the text.
        Me.BackColor = System.Drawing.SystemColors.Window
    End Sub

    Private mCodiceFiscale As CodiceFiscale
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property CodiceFiscale() As CodiceFiscale
        Get
            If mCodiceFiscale Is Nothing Then mCodiceFiscale = New CodiceFiscale

            ' The cached instance is re-parsed from Text on every read.
            mCodiceFiscale.FromString(Me.Text)

            Return mCodiceFiscale
        End Get
        Set(ByVal value As CodiceFiscale)
            mCodiceFiscale = value

            If value Is Nothing Then
                Me.Text = ""
            Else
                ' The formatted text is written, and ValidateCF then colours the field if it is
                ' invalid.
                Me.Text = value.ToFormat()
            End If
            ValidateCF()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Overrides Property Value() As String
        Get
            Return MyBase.Value.Replace(" ", String.Empty)
        End Get
        Set(ByVal value As String)
            ' OnSet stays True while the base assignment and validation run, and is cleared once
            ' both finish.
            OnSet = True

            MyBase.Value = value
            ValidateCF()

            OnSet = False
        End Set
    End Property

    Private Function ValidateCF() As Boolean
        ' When False, validation and colouring are skipped entirely.
        If valMustBeValid = False Then Return True
        Me.BackColor = System.Drawing.SystemColors.Window

        Dim length As Integer

        ValidateCF = True

        ' The count ignores whitespace, so "123 456 789 01" counts 11 and is checked as a VAT
        ' number.
        length = CFLen()
        If length > 0 Then
            If length < 13 Then

                Dim VATID As New PartitaIva(Text.Trim)

                ' A valid VAT number is left as typed; only a valid tax code is reformatted below.
                If VATID.Validate() = False Then
                    Me.BackColor = Color.Gold
                    Return False
                Else
                End If
            Else
                Dim CF As New CodiceFiscale(Text.Trim)

                If CF.Validate() = False Then
                    Me.BackColor = Color.Gold
                    Return False
                Else
                    ' Replaces the text with the formatted tax code.
                    Text = CF.ToFormat
                End If
            End If
        Else
        End If
    End Function
    Private Function CFLen() As Integer
        Dim c As String
        Dim temp As String = ""
        For Each c In Text
            If c.Trim > "" Then temp = temp & c
        Next
        Return temp.Length
    End Function

    Private Sub CodiceFiscaleField_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' On entry the field shows the compact form, without spaces.
        Text = Value
    End Sub

    Private Sub CodiceFiscaleField_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ValidateCF()
    End Sub
End Class
End Namespace
