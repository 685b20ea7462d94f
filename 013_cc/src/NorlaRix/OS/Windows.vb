' Reports the OS: IsWindowsVista is true for major version 6 or later, IsWinNT for the NT
' platform.
Namespace NorlaRix.OS
Public Class Windows
    Public Shared Function IsWindowsVista() As Boolean
        Return Environment.OSVersion.Version.Major >= 6
    End Function
    Public Shared Function IsWinNT() As Boolean
        Return (Environment.OSVersion.Platform = PlatformID.Win32NT)
    End Function
End Class
End Namespace
