Namespace My.Resources

    ''' <summary>
    ''' The editor's own images (blank placeholders in Resources.resx).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property StartTask24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StartTask24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StopTask24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StopTask24"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
