' Event argument types that carry a read-only command name, plus a subclass that adds a public
' Cancel flag handlers can set.
Imports DevComponents.DotNetBar


Namespace cc.NorlaRix.Control
    Public Class CommandEventArgs
        Inherits EventArgs
        Public ReadOnly Name As String
        Public Sub New(Name As String)
            Me.Name = Name
        End Sub
    End Class
    Public Class CommandBeforeEventArgs
        Inherits CommandEventArgs
        ''' <summary>
        ''' Starts as False by Boolean field default, since the constructor never sets it.
        ''' </summary>
        Public Cancel As Boolean
        Public Sub New(Name As String)
            MyBase.New(Name)
        End Sub
    End Class
End Namespace
