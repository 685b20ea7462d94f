' Wraps a text box that accepts an Italian tax code, or a VAT number when the entry is short. It
' checks the entry on focus loss and on programmatic assignment, colouring the box gold when
' invalid and rewriting it in formatted form when valid. ValidateCF picks the check by the count
' of non-whitespace characters: PartitaIva below 13, CodiceFiscale otherwise. AddErrors adds a
' validation entry through Parent when the CodiceFiscale check fails. Value and the focus handler
' strip the formatting spaces again, so stored values stay compact.
Imports System.ComponentModel
Imports cc.Country.Italy

Namespace cc.NorlaRix.Control.Special
Public Class CodiceFiscaleControl
    Implements IValidationControl

    ''' <summary>
    ''' When False, ValidateCF returns at once and AddErrors skips the tax-code check, so only the
    ''' base validation applies.
    ''' </summary>
    Public valMustBeValid As Boolean = True
    ''' <summary>
    ''' When True, an entry whose length without spaces is neither 11 nor 16 is accepted unchecked
    ''' by both ValidateCF and AddErrors, e.g. a 9-character number.
    ''' </summary>
    Public valAllowOtherCountry As Boolean

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.TextField.ButtonDropDown.Visible = False
        TextBox.CharacterCasing = CharacterCasing.Upper
        ' The WithEvents reference lets the inner box's focus events reach MyText_GotFocus and
        ' MyText_LostFocus.
        MyText = TextBox

    End Sub
    Private WithEvents MyText As System.Windows.Forms.TextBox

    Public Overrides Sub Fill()
    End Sub
    Private mDefaultText As String
    Public Overrides Sub Clear()
        ' The base clears the content first, then the gold warning colour left by ValidateCF is
        ' removed.
        MyBase.Clear()
        TextBox.BackColor = System.Drawing.SystemColors.Window
    End Sub

    Public Property DefaultText() As String
        Get
            ' With no caption assigned, one of three language variants is returned; AddErrors uses
            ' it when the control's Text is empty.
            If mDefaultText Is Nothing Then Return cc.[To].Language("Steuer Nummer", "Codice fiscale", "Tax number")
            Return mDefaultText
        End Get
        Set(ByVal value As String)
            mDefaultText = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Overrides Property Value() As String

        Get
            ' Removes the spaces ToFormat inserts for display, so callers get the compact form.
            Return MyBase.Value.Replace(" ", String.Empty)
        End Get
        Set(ByVal value As String)
            MyBase.Value = value
            ' Every assignment is validated, so a valid value is rewritten formatted and an
            ' invalid one turns the box gold.
            ValidateCF()
        End Set
    End Property

    Private mCodiceFiscale As CodiceFiscale
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property CodiceFiscale() As CodiceFiscale
        Get
            ' One cached instance is reused and re-parsed from the current text on each read, so
            ' an instance fetched earlier changes on the next read.
            If mCodiceFiscale Is Nothing Then mCodiceFiscale = New CodiceFiscale

            mCodiceFiscale.FromString(TextBox.Text)

            Return mCodiceFiscale
        End Get
        Set(ByVal value As CodiceFiscale)
            mCodiceFiscale = value

            If value Is Nothing Then
                TextBox.Text = ""
            Else
                ' ValidateCF below replaces this text with the formatted form when it is valid.
                TextBox.Text = value.ToString
            End If
            ValidateCF()
        End Set
    End Property
    Public Overloads Overrides Function AddErrors(ByVal Parent As cc.NorlaRix.Control.Validation) As cc.NorlaRix.Control.Validation
        Dim Val As Validation
        Val = MyBase.AddErrors(Parent)

        ' Errors from the base, such as a required field, win; the tax-code check only runs on a
        ' clean result.
        If Val IsNot Nothing AndAlso Val.HasError() Then Return Val

        If valMustBeValid = True AndAlso TextBox.Text.Trim <> "" Then

            If valAllowOtherCountry Then
                Dim c As String = TextBox.Text.Trim.Replace(" ", String.Empty)
                Dim length As Integer = c.Length()
                ' The same length rule as ValidateCF: other lengths keep the base result
                ' unchanged.
                If length <> 11 And length <> 16 Then Return Val
            End If

            ' This check uses CodiceFiscale whatever the length, unlike ValidateCF.
            Dim CF As New CodiceFiscale(TextBox.Text)

            If CF.Validate() = False Then
                ' If the base made no entry, one is created under Parent, captioned by Text or
                ' else DefaultText, and kept in mValidation.
                If Val Is Nothing Then
                    Dim caption As String = Me.Text
                    If caption = "" Then caption = DefaultText

                    Val = Parent.ChildValidations.Add(Me, caption)
                    mValidation = Val
                End If

                Val.SetError(cc.[To].Language("Steuernummer ungültig", "Codice Fiscale non valido", "Tax Number not valid"))

            End If
        End If

        Return Val
    End Function
    Private Function ValidateCF() As Boolean
        If valMustBeValid = False Then Return True
        Dim length As Integer
        ' The reset comes first so an earlier gold warning goes away when the entry becomes valid
        ' or empty.
        TextBox.BackColor = System.Drawing.SystemColors.Window


        ValidateCF = True

        If valAllowOtherCountry Then
            Dim c As String = TextBox.Text.Trim.Replace(" ", String.Empty)
            length = c.Length()
            If length <> 11 And length <> 16 Then Return True
        End If

        ' The length ignores whitespace. For example, "123 456 789 01" gives 11 and takes the
        ' PartitaIva branch, while 13 or more characters use CodiceFiscale.
        length = CFLen()
        If length > 0 Then
            If length < 13 Then

                Dim vatId As New PartitaIva(TextField.Text.Trim)

                If vatId.Validate() = False Then
                    TextBox.BackColor = Color.Gold
                    Return False

                Else
                    ' Assigning MyBase.Value bypasses this class's Value setter, so storing the
                    ' formatted text does not run ValidateCF again.
                    MyBase.Value = vatId.ToFormat
                End If
            Else
                Dim CF As New CodiceFiscale(TextField.Text.Trim)

                If CF.Validate() = False Then
                    TextBox.BackColor = Color.Gold
                    Return False
                Else
                    MyBase.Value = CF.ToFormat
                End If
            End If
        Else
        End If


    End Function
    Private Function CFLen() As Integer
        Dim c As String
        Dim temp As String = ""
        For Each c In TextField.Text
            ' A one-character string trims to empty only if it is whitespace, so only visible
            ' characters are counted.
            If c.Trim > "" Then temp = temp & c
        Next
        Return temp.Length
    End Function


    Private Sub CodiceFiscaleControl_AfterChange(ByVal sender As System.Object, ByVal e As cc.NorlaRix.Control.ChangeEventArgs) Handles Me.AfterChange

    End Sub

    Private Sub MyText_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyText.GotFocus
        ' Writes the stripped Value back so the user edits the compact form without formatting
        ' spaces.
        MyBase.Value = Value
        MyBase.OnGotFocus(e)
    End Sub

    Private Sub MyText_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyText.LostFocus
        ' Leaving the box validates and reformats before the base focus handling runs.
        ValidateCF()
        MyBase.OnLostFocus(e)
    End Sub


End Class
End Namespace
