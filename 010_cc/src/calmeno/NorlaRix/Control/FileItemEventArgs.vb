' Carries a FileItem to event handlers, copying its File and ItemImage at construction so handlers
' see those values even if the item changes later. The Before variant adds Cancel so a handler can
' veto the action.
Imports System.Drawing
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Graphic
Imports DevComponents.DotNetBar


Namespace cc.NorlaRix.Control
Public Class FileItemEventArgs
    Inherits System.EventArgs
    Public ReadOnly FileItem As FileItem
    Public ReadOnly File As File
    Public ReadOnly Image As Image
    '-----------------------------------------------------------------
    Public Sub New(ByVal FileItem As FileItem)
        Me.FileItem = FileItem
        File = FileItem.File
        Image = FileItem.ItemImage
    End Sub
    '-----------------------------------------------------------------
    Public Sub New()
    End Sub
End Class

Public Class FileItemBeforeEventArgs
    Inherits FileItemEventArgs
    ''' <summary>
    ''' Starts False; a handler sets it True to cancel.
    ''' </summary>
    Public Cancel As Boolean
    '-----------------------------------------------------------------
    Public Sub New(ByVal FileItem As FileItem)
        MyBase.New(FileItem)
    End Sub
End Class
End Namespace
