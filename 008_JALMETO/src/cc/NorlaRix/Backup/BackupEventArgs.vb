Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Backup

	''' <summary>
	''' Raised before a directory is handled: Cancel skips this directory, Break stops the whole run.
	''' </summary>
	Public Class BackupDirBeforeEventArgs
		Inherits EventArgs
		Public ReadOnly Dir As Dir
		Public Cancel As Boolean
		Public Break As Boolean

		Public Sub New(ByVal Dir As Dir)
			Me.Dir = Dir
		End Sub
	End Class

	''' <summary>
	''' Raised after a directory was handled, with the result of its last file.
	''' </summary>
	Public Class BackupDirAfterEventArgs
		Inherits EventArgs
		Public ReadOnly Dir As Dir
		Friend mResult As BackupMaster.AddResults

		Public Sub New(ByVal Dir As Dir)
			Me.Dir = Dir
		End Sub
	End Class

	''' <summary>
	''' Raised before a file is handled or added: Cancel skips this file, Break stops the whole run.
	''' </summary>
	Public Class BackupFileBeforeEventArgs
		Inherits EventArgs
		Public ReadOnly File As File
		Public Cancel As Boolean
		Public Break As Boolean

		Public Sub New(ByVal File As File)
			Me.File = File
		End Sub
	End Class

	''' <summary>
	''' Raised after a file was handled, added or failed, with its result.
	''' </summary>
	Public Class BackupFileAfterEventArgs
		Inherits EventArgs
		Public ReadOnly File As File
		Friend mResult As BackupMaster.AddResults

		Public Sub New(ByVal File As File)
			Me.File = File
		End Sub
	End Class

End Namespace
