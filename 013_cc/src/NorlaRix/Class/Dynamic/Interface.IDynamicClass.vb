' Contract with Fill and Quit methods, display data such as name, text, description, company and
' icon, the class object itself, and HasSettings beside EditSettings.
Imports System.Drawing

Namespace NorlaRix.Class.Dynamic

   Public Interface IDynamicClass
      Sub Fill()
      Sub Quit()
      ReadOnly Property Name() As String
      ReadOnly Property Text() As String
      ReadOnly Property Description() As String
      ReadOnly Property CompanyName() As String
      ReadOnly Property [Class]() As Object
      ReadOnly Property Icon() As Icon
      ReadOnly Property HasSettings() As Boolean
      Sub EditSettings()
   End Interface

End Namespace
