Namespace cc.NorlaRix.Backup

	''' <summary>
	''' The period a backup file's name carries (BackupMaster.BackupFileName); stored in a task's
	''' backup folder box by name (DatePartOfFile) or by number (FileDatePart).
	''' </summary>
	Public Enum DateParts
		time
		[date]
		day
		monthWeek
		week
		month
		bimester
		quarter
		semester
		year
	End Enum

End Namespace
