Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("cc.NorlaRix.Update.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property AI_Master() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("AI_Master", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property Anleitung() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Anleitung", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property DevComponents_DotNetBar_Keyboard() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("DevComponents_DotNetBar_Keyboard", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property DevComponents_DotNetBar2() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("DevComponents_DotNetBar2", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property EULA_AGB() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("EULA_AGB", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Friend ReadOnly Property FilesIndex() As String
            Get
                Return ResourceManager.GetString("FilesIndex", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property folder_into16i() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("folder_into16i", resourceCulture)
                Return CType(obj,Global.System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Icon48is() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Icon48is", resourceCulture)
                Return CType(obj,Global.System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property Markdig() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Markdig", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Friend ReadOnly Property Markdig_License() As String
            Get
                Return ResourceManager.GetString("Markdig_License", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property NorlaRix_AI() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NorlaRix_AI", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property NorlaRix_Build() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NorlaRix_Build", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property NorlaRix_Controls() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NorlaRix_Controls", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property NorlaRix_LicDCControls() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NorlaRix_LicDCControls", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property NorlaRix_Remoting() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NorlaRix_Remoting", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property NorlaRix_Remoting_XmlSerializers() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NorlaRix_Remoting_XmlSerializers", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property NorlaRix_System() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NorlaRix_System", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property NorlaRix_Threading() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NorlaRix_Threading", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property NorlaRix_TXTextControl() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("NorlaRix_TXTextControl", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property Microsoft_Bcl_AsyncInterfaces() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Microsoft_Bcl_AsyncInterfaces", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property netstandard() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("netstandard", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Buffers() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Buffers", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Configuration() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Configuration", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Data() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Data", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Deployment() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Deployment", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Drawing() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Drawing", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Memory() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Memory", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Net_Http() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Net_Http", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Numerics_Vectors() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Numerics_Vectors", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Runtime_CompilerServices_Unsafe() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Runtime_CompilerServices_Unsafe", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Text_Encodings_Web() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Text_Encodings_Web", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Text_Json() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Text_Json", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Threading_Tasks_Extensions() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Threading_Tasks_Extensions", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property System_Web_Extensions() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("System_Web_Extensions", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge.
        '''</summary>
        Friend ReadOnly Property Systemvoraussetzungen() As String
            Get
                Return ResourceManager.GetString("Systemvoraussetzungen", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property tx28_htm() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("tx28_htm", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property tx28_rtf() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("tx28_rtf", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property TXDocumentServer() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TXDocumentServer", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property TXDocumentServer_Windows_Forms() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TXDocumentServer_Windows_Forms", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property TXDrawing() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TXDrawing", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property TXDrawing_Windows_Forms() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TXDrawing_Windows_Forms", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property TXImageProvider() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TXImageProvider", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property txkernel() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("txkernel", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property TXTextControl() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TXTextControl", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property TXTextControl_Server() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TXTextControl_Server", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property TXTextControl_Windows_Forms() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("TXTextControl_Windows_Forms", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property txtools() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("txtools", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Ressource vom Typ System.Byte[].
        '''</summary>
        Friend ReadOnly Property vcredist_x86() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("vcredist_x86", resourceCulture)
                Return CType(obj,Byte())
            End Get
        End Property
    End Module
End Namespace
