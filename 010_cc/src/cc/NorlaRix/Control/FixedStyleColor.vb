' Holds a list of colors, each paired with an integer style value and an optional name;
' AddStyleColor builds an entry and appends it. The two event-argument classes carry one chosen
' entry, and the Before variant adds a Cancel flag.
Imports cc.NorlaRix.Text

Namespace cc.NorlaRix.Control
Public Class FixedStyleColors
	Inherits System.Collections.Generic.List(Of FixedStyleColor)

	Public DefaultText As String

	Public Sub New()
		DefaultText = cc.To.Language("Farbe", "Colore", "Color")
	End Sub

	Public Function AddStyleColor(Color As System.Drawing.Color, StyleValue As Integer, StyleName As String) As FixedStyleColor
		AddStyleColor = New FixedStyleColor(Color, StyleValue, StyleName)
		MyBase.Add(AddStyleColor)
	End Function

End Class

Public Class FixedStyleColor
	Inherits TextValue

	Public Color As System.Drawing.Color
	Public StyleValue As Integer
	Public StyleName As String

	Public Sub New(Color As System.Drawing.Color, StyleValue As Integer, StyleName As String)
		' VB string comparison treats Nothing as an empty string, so a missing or empty StyleName
		' falls back to the number: (Red, 3, "") gets Name "3".
		If StyleName > String.Empty Then
			MyBase.Name = StyleName
		Else
			MyBase.Name = StyleValue.ToString
		End If
		Me.Color = Color
		Me.StyleValue = StyleValue
		Me.StyleName = StyleName
	End Sub

End Class

Public Class FixedStyleColorEventArgs
	Inherits System.EventArgs

	Public ReadOnly StyleColor As FixedStyleColor

	Public Sub New(StyleColor As FixedStyleColor)
		Me.StyleColor = StyleColor
	End Sub

End Class

Public Class FixedStyleColorBeforeEventArgs
	Inherits FixedStyleColorEventArgs

	Public Cancel As Boolean

	Public Sub New(StyleColor As FixedStyleColor)
		MyBase.New(StyleColor)
	End Sub

End Class
End Namespace
