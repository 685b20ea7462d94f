''' <summary>
''' Loads the embedded FilesIndex text into a list of IndexFile records, one for each
''' name/length/date line in the form IndexCreator writes, and offers lookup by file name.
''' </summary>
Class IndexFile

    Public ReadOnly Name As String
    Public ReadOnly Length As Integer
    Public ReadOnly FileDate As DateTime

    Public Sub New(Name As String, Length As Integer, FileDate As DateTime)
        Me.Name = Name
        Me.Length = Length
        Me.FileDate = FileDate
    End Sub

End Class

Class IndexFiles
    Inherits List(Of IndexFile)
    Sub New()
        FromResource()
    End Sub

    Private Sub FromResource()
        Dim Temp As String = My.Resources.FilesIndex

        For Each line As String In Temp.Split(vbCr)
            line = line.Replace(vbLf, String.Empty).Replace(vbCr, String.Empty)
            ' Skips blank lines and lines with no slash after the first character.
            If line > String.Empty AndAlso line.IndexOf("/") > 0 Then
                Dim fields() As String = line.Split("/")

                Dim File As New IndexFile(fields(0), Val(fields(1)), DateTime.FromOADate(Val(fields(2))))
                Add(File)
            End If
        Next

    End Sub

    Function GetIndexFile(FileName) As IndexFile
        For Each File As IndexFile In Me
            ' Returns the first entry whose name matches, or Nothing when none does.
            If File.Name = FileName Then Return File
        Next
        Return Nothing
    End Function
End Class
