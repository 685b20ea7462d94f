' Enumerates where updates are installed and the states an update check can report, from no new
' files to a missing installer.
Namespace NorlaRix.Update
    Public Enum InstallMode
        PrivateUpdateDir
        SharedUpdateDir
        Install
    End Enum

    Public Enum UpdateStates
        NoNewFilesPresent
        DirNotExists
        DownLoadNotComplete
        NewFilesArePresent
        MissingInstallerExe
    End Enum
End Namespace
