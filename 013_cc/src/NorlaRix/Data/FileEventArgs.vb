' Event argument types that hand a File to handlers; the derived one adds a Cancel flag that
' handlers can set.
Namespace NorlaRix.Data

	Public Class FileEventArgs
		Inherits EventArgs
		Public ReadOnly File As File
		Sub New(File As File)
			Me.File = File
		End Sub
	End Class

	Public Class FileBeforeEventArgs
		Inherits FileEventArgs
		Public Cancel As Boolean
		Sub New(File As File)
			MyBase.New(File)
		End Sub
	End Class

End Namespace
