' Checks this library's license by passing a fixed key to the shared generic validator.
Namespace NorlaRix.Data
	Public Class Licenser
		Inherits cc.NorlaRix.License.Licenser(Of Licenser)

		''' <summary>
		''' Shadows hides every inherited Validate overload, so callers see only this form, which
		''' takes no argument.
		''' </summary>
		Public Shared Shadows Function Validate() As Boolean
			Return cc.NorlaRix.License.Licenser(Of Licenser).Validate("JALMETO.Data.Developer")
		End Function
	End Class
End Namespace
