' Declares an enum with two task kinds, executable and backup.
Namespace Scheduler

#Region " Task Type "

  Public Enum TaskTypes
    Executable
    Backup
  End Enum

#End Region

End Namespace
