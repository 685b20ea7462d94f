Namespace cc.NorlaRix.Backup

	Public Class Licenser
		Inherits License.Licenser(Of Licenser)

		''' <summary>
		''' Validates through the base Licenser, passing the fixed developer key string.
		''' </summary>
		Overloads Shared Function Validate() As Boolean
			Validate = Validate("JALMETO.Backup.Developer")
		End Function

	End Class

End Namespace
