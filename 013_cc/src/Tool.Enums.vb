' Adds language-dependent text and font helpers to Get and Set, plus DataTable naming in Set.
' Texts are held as three strings, German, Italian and English, and the language chooses which one
' is read or written. Font setters replace a control's font with a bold or regular copy. The
' dtName and dtHeaderFields methods forward unchanged to the DB helper class.
Imports Microsoft.VisualBasic.Devices
Imports System
Imports System.Drawing
Imports System.Management
Imports System.Windows.Forms
Partial Public Class Add

End Class
Partial Public Class [Get]

   ''' <summary>
   ''' Any language other than German or Italian returns EN.
   ''' </summary>
   Public Shared Function Text(Language As World.LanguageIds, DE As String, IT As String, EN As String) As String
      Select Case Language
         Case World.LanguageIds.German
            Return DE
         Case World.LanguageIds.Italian
            Return IT
         Case Else
            Return EN
      End Select
   End Function

End Class

Partial Public Class [Set]

   ''' <summary>
   ''' Writes only the one ByRef string that matches the language; the other two keep their values.
   ''' </summary>
   Public Shared Sub Text(Value As String, Language As World.LanguageIds, ByRef DE As String, ByRef IT As String, ByRef EN As String)
      Select Case Language
         Case World.LanguageIds.German : DE = Value
         Case World.LanguageIds.Italian : IT = Value
         Case Else : EN = Value
      End Select
   End Sub

   Public Shared Sub Bold(Control As Control)
      ' The new font keeps family and size, but its style is replaced, not combined, so an italic
      ' font becomes plain bold.
      Control.Font = New Font(Control.Font, FontStyle.Bold)
   End Sub

   Public Shared Sub Regular(Control As Control)
      Control.Font = New Font(Control.Font, FontStyle.Regular)
   End Sub

   Public Shared Sub Font(Control As Control, IsBold As Boolean)
      If IsBold Then
         Bold(Control)
      Else
         Regular(Control)
      End If
   End Sub

   Public Shared Sub dtName(dt As DataTable, TableName As String, TableText As String)
      cc.NorlaRix.DB.Do.SetDataTableName(dt, TableName, TableText)
   End Sub

   Public Shared Sub dtName(dt As DataTable, TableName As String, TableText As String, HeaderFields As cc.NorlaRix.Field.DataTableHeaderExtentionFields)
      cc.NorlaRix.DB.Do.SetDataTableName(dt, TableName, TableText, HeaderFields)
   End Sub

   Public Shared Sub dtHeaderFields(dt As DataTable, HeaderFields As cc.NorlaRix.Field.DataTableHeaderExtentionFields)
      cc.NorlaRix.DB.Do.SetDataTableHeaderFields(dt, HeaderFields)
   End Sub

End Class
