' Carries an image with its derived file data, a file collection with a selected file, and an
' untyped tag.
Imports cc.NorlaRix.Data
Imports System.Drawing

Namespace cc.NorlaRix.Control
Public Class ImageControlValue

    Public Image As Image
    Public ReadOnly Property FileData() As String
        Get
            ' Derived anew from the current Image on each read; nothing is cached, so reassigning
            ' Image changes the result.
            Return Graphic.Imaging.GetFileDataOf(Image)
        End Get
    End Property

    Public Files As Data.Files
    Public SelectedFile As File

    Public Tag As Object

End Class

End Namespace
