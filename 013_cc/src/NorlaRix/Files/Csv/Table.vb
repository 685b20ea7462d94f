' Reads a delimited text file into rows and columns on first access and writes them back. The Rows
' getter parses the file with TextFieldParser using Delimiter and Encoding, builds the columns
' from the first record through InitCols and caches everything. Columns, the selector overload of
' Rows and Save all go through that getter. HasHeaderRow, Delimiter and Encoding therefore have to
' be set before the first read, since later changes do not trigger a new parse. Save rewrites the
' whole file, quoting fields through Zeile and QuoteField.
Option Compare Text

Imports cc.NorlaRix
Imports System.Text
Imports Microsoft.VisualBasic.FileIO

Namespace NorlaRix.Files.Csv
    Public Class Table
        Implements ITable
        Private mColumns As IColumns
        ''' <summary>
        ''' Set once the first record has produced the columns; from then on every record is a data
        ''' row, and Columns no longer starts a load.
        ''' </summary>
        Private HeaderDone As Boolean
        Private mRows As IRows
        ''' <summary>
        ''' Caches File.Content after the first read, so a Nothing or empty content is not fetched
        ''' again.
        ''' </summary>
        Private SourceDone As Boolean
        Private mSource As String
        Private mFile As Data.File
        Private mName As String
        Private mDelimiter As String
        Private mEncoding As Encoding = System.Text.Encoding.Default
        Private mHasHeaderRow As Boolean

        Public Sub New(ByVal File As Data.File)
            MyBase.New()
            mFile = File
            mName = File.ShortName
        End Sub

        Public Sub New(ByVal File As Data.File, ByVal Name As String)
            MyBase.New()
            mFile = File
            mName = Name
        End Sub

        Public Sub New(ByVal FileName As String)
            MyBase.New()
            mFile = New Data.File(FileName)
            mName = File.Name
        End Sub

        Public ReadOnly Property Columns As IColumns Implements ITable.Columns
            Get
                If mColumns Is Nothing Then
                    ' Loading the rows also builds the columns from the first record; a missing or
                    ' empty file reads no record, so an empty Columns is created here.
                    If Not HeaderDone Then
                        mRows = Rows
                    End If
                    If mColumns Is Nothing Then
                        mColumns = New Columns(Me)
                    End If
                End If
                Return mColumns
            End Get
        End Property
        Public Overridable ReadOnly Property Rows As IRows
            Get
                If mRows Is Nothing Then
                    mRows = New Rows(Me)
                    If File IsNot Nothing Then
                        If File.Length > 0 Then
                            Using Parser As New TextFieldParser(File.LongName, Encoding)
                                Parser.TextFieldType = FieldType.Delimited
                                Parser.Delimiters = New String() {Delimiter}
                                While Not Parser.EndOfData
                                    Try
                                        Dim Fields() As String = Parser.ReadFields
                                        ' With a header row the first record only names the
                                        ' columns; without one it is both a data row and the
                                        ' template for the column count.
                                        If Not HasHeaderRow OrElse HeaderDone Then
                                            Dim Row As New Row(Me, Fields)
                                            mRows.Add(Row)
                                        End If
                                        If Not HeaderDone AndAlso mColumns Is Nothing Then
                                            InitCols(Fields)
                                        End If
                                    Catch ex As Exception
                                        ' A record the parser cannot read is handed to [Do].Msg
                                        ' and not added as a row; reading goes on with the next
                                        ' record.
                                        [Do].Msg(ex)
                                    End Try
                                End While
                            End Using
                        End If
                    End If
                End If
                Return mRows
            End Get
        End Property

        ''' <summary>
        ''' Creates one column per field of the first record. mColumns and HeaderDone are set before
        ''' the loop, so the Columns calls inside it return this new collection instead of starting
        ''' another load. Empty header names become ColumnN by position, and repeated names get a
        ''' counter appended, so the header Id;;Id yields Id, Column2 and Id1. Without a header row
        ''' every column is ColumnN, so five fields give Column1 to Column5.
        ''' </summary>
        Private Sub InitCols(ByVal Fields() As String)
            mColumns = New Columns(Me)
            HeaderDone = True
            Dim FieldNumber As Int32
            For Each sCol As String In Fields
                Dim sColName As String
                FieldNumber += 1
                Dim sNewColName As String = "Column" & FieldNumber
                If HasHeaderRow Then
                    If sCol = "" Then
                        sCol = sNewColName
                    End If
                    sColName = sCol
                    Dim ColNumber As Int32 = 0
                    While Columns.ContainsKey(sColName)
                        ColNumber += 1
                        sColName = sCol & ColNumber
                    End While
                    Columns.NewCol(sColName)
                Else
                    Columns.NewCol(sNewColName)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Loads the rows if needed and returns a new collection holding those for which
        ''' Selector.IsSelected is true; the cached rows stay unchanged. Selector must not be
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property Rows(ByVal Selector As ISelector) As IRows Implements ITable.Rows
            Get
                Dim SelectedRows As IRows = New Rows(Me)
                For Each Row As IRow In Me.Rows

                    If Selector.IsSelected(Row) Then

                        SelectedRows.Add(Row)
                    End If
                Next
                Return SelectedRows
            End Get
        End Property
        Friend ReadOnly Property Source As String
            Get
                If Not SourceDone AndAlso File IsNot Nothing Then
                    mSource = File.Content
                    SourceDone = True
                End If
                Return mSource
            End Get
        End Property

        Public ReadOnly Property File As Data.File Implements ITable.File
            Get
                Return mFile
            End Get
        End Property

        Public Function Save() As Boolean Implements ITable.Save
            Dim sw As IO.StreamWriter = Nothing
            Try
                ' The rows must be loaded before the writer opens, because opening with append
                ' False empties the file that the lazy Rows getter would otherwise read.
                mRows = Rows
                sw = My.Computer.FileSystem.OpenTextFileWriter(File.LongName, False, Encoding)

                If HasHeaderRow Then
                    Dim sHead As String = ""
                    For Each Column As IColumn In Columns.Values
                        If sHead > "" Then sHead &= Delimiter
                        sHead &= Column.Name
                    Next
                    Try
                        sw.WriteLine(sHead)
                        Save = True
                    Catch ex As Exception
                        Save = False
                        Exit Try
                    End Try
                End If
                ' The result reflects only the last line written: a failed write sets False and
                ' the loop goes on, and a later success sets True again. With nothing written, or
                ' when opening the writer fails, the result stays False.
                For Each Row As IRow In Rows
                    Dim sLine As String = Zeile(Row)
                    Try
                        sw.WriteLine(sLine)
                        Save = True
                    Catch ex As Exception
                        Save = False
                        Exit Try
                    End Try
                Next
                sw.Flush()
                sw.Close()
            Catch ex As Exception
                [Do].Msg(ex)
            Finally
                If sw IsNot Nothing Then sw.Close()
            End Try
        End Function
        Private Function Zeile(ByVal Row As IRow) As String
            Zeile = String.Empty
            Dim First As Boolean = True
            For Each Field As IField In Row.Fields.Values
                If Not First Then Zeile &= Delimiter
                First = False
                Zeile &= QuoteField(Field.Value)
            Next
        End Function

        ''' <summary>
        ''' Wraps a value in double quotes and doubles inner quotes when it contains the delimiter,
        ''' a quote or a line break, so it reads back as one field. With delimiter ; the value a;"b"
        ''' becomes "a;""b""". Nothing becomes an empty field.
        ''' </summary>
        Private Function QuoteField(ByVal Value As String) As String
            If Value Is Nothing Then Return String.Empty
            If Value.Contains(Delimiter) OrElse Value.Contains("""") OrElse Value.Contains(vbCr) OrElse Value.Contains(vbLf) Then
                Return """" & Value.Replace("""", """""") & """"
            End If
            Return Value
        End Function

        Public Property Name As String Implements ITable.Name
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property
        Public Property Delimiter As String Implements ITable.Delimiter
            Get
                ' An empty or Nothing delimiter falls back to a semicolon, which is then stored,
                ' so setting "" restores the default.
                If mDelimiter = "" Then
                    mDelimiter = ";"
                End If
                Return mDelimiter
            End Get
            Set(ByVal value As String)
                mDelimiter = value
            End Set
        End Property

        Public Property Encoding As Encoding Implements ITable.Encoding
            Get
                Return mEncoding
            End Get
            Set(ByVal value As Encoding)
                mEncoding = value
            End Set
        End Property

        Public Property HasHeaderRow As Boolean Implements ITable.HasHeaderRow
            Get
                Return mHasHeaderRow
            End Get
            Set(ByVal value As Boolean)
                mHasHeaderRow = value
            End Set
        End Property

    End Class
End Namespace
