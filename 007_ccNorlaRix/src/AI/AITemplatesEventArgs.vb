' Event argument types that pass an AITemplates object to handlers. The Before variant adds a
' public Cancel field that a handler may set.
Namespace AI
    Public Class AITemplatesEventArgs
        Inherits EventArgs
        Public ReadOnly AITemplates As AITemplates
        Public Sub New(AITemplates As AITemplates)
            Me.AITemplates = AITemplates
        End Sub
    End Class
    Public Class AITemplatesBeforeEventArgs
        Inherits AITemplatesEventArgs
        Public Cancel As Boolean
        Public Sub New(AITemplates As AITemplates)
            MyBase.New(AITemplates)
        End Sub
    End Class
End Namespace
