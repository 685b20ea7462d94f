Imports System.ComponentModel

Namespace cc.NorlaRix.Control
''' <summary>
''' Number field: takes digits, sign and decimal separator; on leaving, the number is limited to
''' MinValue..MaxValue and shown with DecimalPlaces (always that many with IsFixedDecimals). A zero
''' shows as empty unless IsKeepZero.
''' </summary>
Public Class DecimalField
    Inherits TextField

    Public Sub New()
        MyBase.New()
        TextAlign = HorizontalAlignment.Right
        AllowedChars = "0123456789-" & Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
    End Sub

    <Browsable(True), Category("Advanced")> Public Property MinValue() As Decimal = Decimal.MinValue
    <Browsable(True), Category("Advanced")> Public Property MaxValue() As Decimal = Decimal.MaxValue
    <Browsable(True), Category("Advanced")> Public Property DecimalPlaces() As Integer
    <Browsable(True), Category("Advanced")> Public Property IsFixedDecimals() As Boolean
    <Browsable(True), Category("Advanced")> Public Property IsKeepZero() As Boolean
    ''' <summary>Only stored.</summary>
    <Browsable(True), Category("Advanced")> Public Property UnitText() As String

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property Value() As Decimal
        Get
            Dim d As Decimal
            Decimal.TryParse(Text, d)
            Return Math.Min(Math.Max(d, MinValue), MaxValue)
        End Get
        Set(ByVal value As Decimal)
            MyBase.Value = Format(value)
        End Set
    End Property

    Private Shadows Function Format(ByVal Value As Decimal) As String
        Value = Math.Round(Math.Min(Math.Max(Value, MinValue), MaxValue), DecimalPlaces)
        If Value = 0 AndAlso Not IsKeepZero Then Return String.Empty
        Return Value.ToString(If(IsFixedDecimals, "N", "#,##0.") & If(IsFixedDecimals, CStr(DecimalPlaces), New String("#"c, DecimalPlaces)))
    End Function

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        Text = Format(Value)
        MyBase.OnLostFocus(e)
    End Sub
End Class
End Namespace
