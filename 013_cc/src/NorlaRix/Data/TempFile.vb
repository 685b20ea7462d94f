' Builds File objects with random names in the application temp directory, optionally assigning an
' extension.
Namespace NorlaRix.Data

	Public Class TempFile : Inherits File
		Sub New
			' GetRandomFileName returns a name that already has a random extension.
			MyBase.New(Application.Directories.TempDir.File(System.IO.Path.GetRandomFileName).LongName)
		End Sub
		Sub New(Ext As String)
			MyBase.New(Application.Directories.TempDir.File(System.IO.Path.GetRandomFileName).LongName)
			Me.Ext = Ext
		End Sub
	End Class

End Namespace
