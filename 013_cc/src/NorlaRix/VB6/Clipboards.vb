' Wraps the Windows Forms clipboard: Copy places any non-null object on it, and Paste returns text
' or a bitmap depending on the requested enum value. Every member carries Obsolete with error set
' to True, so any use fails to compile.
Imports System.Windows.Forms

Namespace NorlaRix.VB6
<Obsolete("nicht mehr unterstützt", True)>
Public Class Clipboards
#Region "Public -------------------------------------------------------------------------Public"
#Region "Enumerationen"
  Enum ClipBoardsEnum
ClipBoardText
ClipBoardBitmap
End Enum

#End Region


    <Obsolete("nicht mehr unterstützt", True)>
    Public Shared Sub Copy(Data As Object)
    If Data IsNot Nothing Then
      Clipboard.SetDataObject(Data)
    End If
  End Sub


    <Obsolete("nicht mehr unterstützt", True)>
    Public Shared Function Paste(Format As ClipBoardsEnum) As Object
    ' Returns Nothing when the clipboard holds no data in the requested format.
    Dim RetVal As Object = Nothing, ClipData As IDataObject = Clipboard.GetDataObject()

    Select Case Format
      Case ClipBoardsEnum.ClipBoardText
        If ClipData.GetDataPresent(DataFormats.Text) Then
          RetVal = CType(ClipData.GetData(DataFormats.Text), String)
        End If
      Case ClipBoardsEnum.ClipBoardBitmap
        If ClipData.GetDataPresent(DataFormats.Bitmap) Then
          RetVal = ClipData.GetData(DataFormats.Bitmap)
        End If
    End Select
    Return RetVal
  End Function

#End Region

End Class
End Namespace
