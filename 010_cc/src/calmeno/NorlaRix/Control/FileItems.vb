' Keeps an ordered list of FileItem buttons that share one FileItemsList, with lookup by File,
' reordering and bulk teardown. Lookups compare File references in a linear scan, so the first
' item holding that exact object wins.
Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Control
Public Class FileItems : Inherits List(Of FileItem)
    Public ReadOnly FileItemsList As FileItemsList
    '--------------------------------------------------------
    Sub New(ByVal FileItemsList As FileItemsList)
        Me.FileItemsList = FileItemsList
    End Sub
    '--------------------------------------------------------
    Default Public Overloads ReadOnly Property Item(ByVal File As File) As FileItem
        Get
            ' A Nothing file, or one that no item holds, yields Nothing rather than an exception.
            If File IsNot Nothing Then
                For Each fi As FileItem In Me
                    If fi.File Is File Then Return fi
                Next
            End If
            Return Nothing
        End Get
    End Property
    '--------------------------------------------------------
    Public Function Contains(ByVal File As File) As Boolean
        Return Item(File) IsNot Nothing
    End Function
    '--------------------------------------------------------
    Public Sub AddFilesTo(ByVal Files As Data.Files)
        For Each I As FileItem In Me
            ' Items whose File was cleared are skipped.
            If I.File IsNot Nothing Then Files.Add(I.File)
        Next
    End Sub
    '--------------------------------------------------------
    Public Sub SubstituteFile(ByVal OldFile As File, ByVal NewFile As File)
        Dim ItemObj As FileItem = Item(OldFile)
        ' An OldFile that no item holds is ignored silently.
        If ItemObj IsNot Nothing Then ItemObj.SubstituteFile(NewFile)

    End Sub
    '--------------------------------------------------------
    Public Sub MoveUp(ByVal Index As Integer)
        If Index > 0 Then
            ' Item(Index) resolves to the list's integer indexer, not the File lookup above; for
            ' example, index 2 moves to 1.
            Dim tmp As FileItem = Item(Index)
            Remove(tmp)
            Insert(Index - 1, tmp)
        End If
    End Sub
    '--------------------------------------------------------
    Public Sub MoveDown(ByVal Index As Integer)
        ' The last item, at index Count - 1, stays where it is.
        If Index < Count - 1 Then
            Dim tmp As FileItem = Item(Index)
            Remove(tmp)
            Insert(Index + 1, tmp)
        End If
    End Sub
    '--------------------------------------------------------
    Public Sub Quit()
        ' Each item drops its references before the list itself is emptied.
        For Each fi As FileItem In Me
            fi.Clear()
        Next
        Clear()
    End Sub
End Class
End Namespace
