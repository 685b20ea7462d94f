Namespace My.Resources

    ''' <summary>
    ''' The images of the controls (Resources.resx beside this file; blank placeholders).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("cc.NorlaRix.Control.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Add16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Add24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Add32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Copy16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Copy24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Copy32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Copy32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ok16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ok16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ok24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ok24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ok32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ok32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Paste16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paste16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Paste24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paste24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Paste32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paste32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Down16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Down16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ElemCopy16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ElemCopy16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ElemPaste16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ElemPaste16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Folder24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property New16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("New16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Up16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Up16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
