' Event arguments whose public Cancel field handlers may set; it starts False.
Imports System
Imports System.Diagnostics.Debug

Namespace Bar
    Public Class CommandItemArgs
        Inherits EventArgs

        Public Cancel As Boolean
    End Class
End Namespace
