' Ties this library's license check to a generic licenser typed on itself; the shadowing Validate
' checks one fixed license identifier, so callers pass no argument.
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar.DropDownButton

Namespace cc.NorlaRix.Data
    Public Class Licenser
        Inherits Global.cc.NorlaRix.Update.cc.NorlaRix.License.Licenser(Of Licenser)
        Public Shared Shadows Function Validate() As Boolean
            Return Global.cc.NorlaRix.Update.cc.NorlaRix.License.Licenser(Of Licenser).Validate("JALMETO.Data.Developer")
        End Function
    End Class
End Namespace
