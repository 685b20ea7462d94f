' Event data that wraps a single Dir or a Dirs collection in read-only fields. Each Before variant
' adds a public Cancel flag that a handler may set, and the code raising the event reads it
' afterwards.
Namespace NorlaRix.Data
Public Class DirEventArgs
    Inherits EventArgs
    Public ReadOnly Dir As Dir

    Public Sub New(Dir As Dir)
        Me.Dir = Dir
    End Sub
End Class

Public Class DirBeforeEventArgs
    Inherits DirEventArgs
    Public Cancel As Boolean

    Public Sub New(Dir As Dir)
        MyBase.New(Dir)
    End Sub
End Class

Public Class DirsEventArgs
    Inherits EventArgs
    Public ReadOnly Dirs As Dirs

    Public Sub New(Dirs As Dirs)
        Me.Dirs = Dirs
    End Sub
End Class

Public Class DirsBeforeEventArgs
    Inherits DirsEventArgs
    Public Cancel As Boolean
    Public Sub New(Dirs As Dirs)
        MyBase.New(Dirs)
    End Sub
End Class
End Namespace
