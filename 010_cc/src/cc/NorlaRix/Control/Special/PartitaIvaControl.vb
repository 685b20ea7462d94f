' A text input for an Italian VAT number that checks the entry through Country.Italy.PartitaIva.
' Setting Value or PartitaIva, and leaving the box, run ValidateVatId, which tints a failing
' 11-character number gold and rewrites a passing one in its formatted form. Value reads back with
' spaces removed. AddErrors reports an invalid number into a parent Validation, and the public
' valMustBeValid flag switches both checks off.
Imports cc.NorlaRix.Common

Namespace cc.NorlaRix.Control.Special
Partial Public Class PartitaIvaControl
    Inherits TextControl
    Implements IValidationControl

    Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Me.TextField.ButtonDropDown.Visible = False
        ' Holds the base TextBox in a WithEvents field so its focus events reach the handlers
        ' below.
        Me.MyText = MyBase.TextBox
    End Sub

    Private WithEvents MyText As System.Windows.Forms.TextBox

    Public Overloads Overrides Sub Fill()

    End Sub
    Public Overloads Overrides Sub Clear()
        MyBase.Clear()
        ' Removes the gold warning tint that ValidateVatId may have left.
        TextBox.BackColor = SystemColors.Window
    End Sub

    Private mDefaultText As String

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property DefaultText() As String
        Get
            ' Without an explicit value, the caption comes from [To].Language in three language
            ' variants; AddErrors uses it when the control's Text is empty.
            If mDefaultText Is Nothing Then Return [To].Language("MwSt. Nummer", "Partita IVA", "Italian VAT reg. number")
            Return mDefaultText
        End Get

        Set(ByVal Value As String)
            mDefaultText = Value
        End Set

    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Overloads Overrides Property Value() As String
        Get
            ' Spaces are dropped on read, so a shown "123 456" returns "123456".
            Return MyBase.Value.Replace(" ", String.Empty)
        End Get
        Set(ByVal Value As String)
            MyBase.Value = Value
            ValidateVatId()
        End Set
    End Property

    Private mPartitaIva As Country.Italy.PartitaIva

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
    Public Property PartitaIva() As Country.Italy.PartitaIva
        Get
            If mPartitaIva Is Nothing Then
                mPartitaIva = New Country.Italy.PartitaIva
            End If
            ' The cached object is reloaded from the current text on every read, so it follows
            ' typing, and the same instance is returned each time.
            mPartitaIva.FromString(TextBox.Text)
            Return mPartitaIva
        End Get
        Set(ByVal Value As Country.Italy.PartitaIva)
            mPartitaIva = Value

            ' Nothing empties the box rather than failing on ToString.
            If Value Is Nothing Then
                TextBox.Text = ""
            Else
                TextBox.Text = Value.ToString
            End If
            ValidateVatId()
        End Set
    End Property

    Public Overloads Overrides Function AddErrors(ByVal Parent As Validation) As Validation
        Dim tVal As Validation = MyBase.AddErrors(Parent)
        ' A base error takes precedence, so the VAT check only runs when the base reported none.
        If Not tVal Is Nothing AndAlso tVal.HasError Then Return tVal
        If Not valMustBeValid Then Return tVal

        ' Blank or whitespace-only text is not an error here; only non-empty text that fails
        ' Validate is.
        If TextBox.Text.Trim <> "" AndAlso Not New Country.Italy.PartitaIva(TextBox.Text).Validate Then
            ' When the base created no child validation, one is added under Parent and stored in
            ' mValidation so later calls find it.
            If tVal Is Nothing Then
                Dim tText As String = Me.Text
                If tText = "" Then tText = DefaultText
                tVal = Parent.ChildValidations.Add(Me, tText)
                MyBase.mValidation = tVal
            End If
            tVal.SetError([To].Language("MwSt. Nummer ungültig", "Partita IVA non valida", "VAT Registration Number not valid"))
        End If
        Return tVal
    End Function

    Private Function ValidateVatId() As Boolean
        If Not valMustBeValid Then Return True

        ' The colour is reset first, so a corrected number loses the tint.
        TextBox.BackColor = SystemColors.Window
        If TextBox.Text > "" Then
            Dim tIva As New Country.Italy.PartitaIva(TextBox.Text)
            ' Only complete 11-character numbers are judged, so a 10-character entry still being
            ' typed stays uncoloured.
            If tIva.ToString.Length = 11 Then
                If Not tIva.Validate Then
                    TextBox.BackColor = Color.Gold
                Else
                    ' Writing through MyBase.Value avoids the overridden setter, which would call
                    ' this method again.
                    MyBase.Value = tIva.ToFormat
                End If
            End If
        End If
    End Function

    Public valMustBeValid As Boolean = True

    Private Sub PartitaIvaControl_AfterChange(ByVal sender As Object, ByVal e As ChangeEventArgs) Handles Me.AfterChange
    End Sub

    Private Sub MyText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyText.GotFocus
        ' On focus the box shows the space-stripped Value, so the user edits bare digits;
        ' ValidateVatId reformats on leaving.
        MyBase.Value = Value
        RaiseEvent GotFocus(Me, e)
    End Sub

    Private Sub MyText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyText.LostFocus
        ValidateVatId()
        RaiseEvent LostFocus(Me, e)
    End Sub

    Public Event GotFocus(ByVal sender As Object, ByVal e As EventArgs)
    Public Event LostFocus(ByVal sender As Object, ByVal e As EventArgs)
End Class
End Namespace
