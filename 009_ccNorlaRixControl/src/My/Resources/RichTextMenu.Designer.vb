Namespace My.Resources

    ''' <summary>
    ''' The images of the controls (RichTextMenu.resx beside this file; blank placeholders).
    ''' </summary>
    Friend Class RichTextMenu

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("cc.NorlaRix.Control.RichTextMenu", GetType(RichTextMenu).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property Copy16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Cut16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cut16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend Shared ReadOnly Property Paste32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paste32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Class
End Namespace
