' Reads a file of fixed-length records into row objects and writes them back. A caller first
' defines columns per record type through Columns, and the first record type asked for sets the
' record length. Rows then reads the file content once through Source, cuts it into pieces of
' RecordLen characters, wraps each in a Row under that first record type and caches the list. Save
' later writes that cached list back in place of the file. Once the Progression property has been
' read, reading and writing report to it and can be cancelled through it.
Option Compare Text

Namespace NorlaRix.Files.Random
    ''' <summary>
    ''' Defines a random file and the columns of its record types.
    ''' </summary>
    Public Class Table
        Implements ITable

        ''' <summary>
        ''' Set only by the first Columns call; RecordLen and every row read by Rows use this record
        ''' type.
        ''' </summary>
        Private FirstRecordType As String
        ''' <summary>
        ''' Maps a record type to its columns. It stays Nothing until Columns is first called, and
        ''' while it is Nothing RecordLen is 0.
        ''' </summary>
        Private HashColumns As Hashtable
        ''' <summary>
        ''' Row list built on the first Rows call and cached; it becomes Nothing again only after a
        ''' read error.
        ''' </summary>
        Private mRows As IRows
        ''' <summary>
        ''' Marks that mSource holds the file content, so the file is read at most once per table.
        ''' </summary>
        Private SourceDone As Boolean
        Private mSource As String
        Private mFile As cc.NorlaRix.Data.File
        Private mName As String
        Private mIsOem As Boolean
        ''' <summary>
        ''' Stays Nothing unless the Progression property is read; Rows and Save test this field, so
        ''' they report no progress until then.
        ''' </summary>
        Private mProgression As Execution.Progression

#Region "Overloads"
        Public Sub New(ByVal File As cc.NorlaRix.Data.File)
            mFile = File
            mName = File.ShortName
        End Sub

        Public Sub New(ByVal File As cc.NorlaRix.Data.File, ByVal Name As String)
            mFile = File
            mName = Name
        End Sub

        Public Sub New(ByVal FileName As String)
            mFile = New cc.NorlaRix.Data.File(FileName)
            ' File here is the property, which already returns the new mFile, so the name is the
            ' file's Name rather than the ShortName used by the first constructor.
            mName = File.Name
        End Sub
#End Region

        ''' <summary>
        ''' Gets the columns of a record type and creates them if needed.
        ''' </summary>
        Public ReadOnly Property Columns(ByVal RecordType As String) As IColumns Implements ITable.Columns
            Get
                ' The first record type ever asked for is remembered. Later calls with other types
                ' add columns but do not change the record length used by Rows.
                If HashColumns Is Nothing Then
                    HashColumns = New Hashtable
                    FirstRecordType = RecordType
                End If
                Dim Result As IColumns = HashColumns(RecordType)
                ' An unknown record type gets a new column set that is stored, so repeated calls
                ' return the same object.
                If Result Is Nothing Then
                    Result = New Columns(Me)
                    HashColumns(RecordType) = Result
                End If
                Return Result
            End Get
        End Property

        ''' <summary>
        ''' Gets all rows or record content depending on column arrangement (first takes the first record type from Columns). The field RecordType determines the interpretation of the rest of the data.
        ''' </summary>
        Public Overridable ReadOnly Property Rows() As IRows
            Get
                ' The rows are built once. Columns must be defined before this first call: with no
                ' columns RecordLen is 0, and an empty list is cached and returned from then on.
                If mRows Is Nothing Then
                    mRows = New Rows(Me)
                    Dim SourceLength As Integer
                    SourceLength = Source.Length
                    ' An empty file or a zero record length leaves the list empty.
                    If SourceLength Then
                        If RecordLen Then
                            If Not mProgression Is Nothing Then
                                mProgression.DoText([To].Language("Datei einlesen", "Legge il file", "Reading file"))
                                ' Source length divided by record length, so 1000 characters with
                                ' RecordLen 100 give 10 steps.
                                mProgression.Maximum = SourceLength / RecordLen
                            End If
                            Dim SourceEnd As Integer
                            Dim n As Integer
                            Dim RowIndex As Integer
                            Try
                                SourceEnd = Source.Length
                                ' n only counts iterations, and the offset comes from RowIndex.
                                ' With 250 characters and RecordLen 100, n takes 1, 101 and 201,
                                ' so reads are tried at offsets 0, 100 and 200, and the last one
                                ' runs past the end.
                                For n = 1 To SourceEnd Step RecordLen
                                    ' A cancel stops the read; the rows read so far stay cached
                                    ' and are returned.
                                    If Not mProgression Is Nothing AndAlso Not mProgression.DoState Then Exit For
                                    Try
                                        Dim s As String
                                        s = Source.Substring(RowIndex * RecordLen, RecordLen)
                                        Dim Row As Row
                                        Row = New Row(Me, FirstRecordType, s)
                                        mRows.Add(Row)
                                        RowIndex += 1
                                    Catch ex As Exception
                                        ' A short last piece, such as the 50 characters at offset
                                        ' 200 above, is skipped when it holds only blanks.
                                        ' Otherwise the error is thrown and reaches the outer
                                        ' handler.
                                        If Source.Substring(RowIndex * RecordLen).Trim > "" Then
                                            Throw New Exception("Random file record length error on row " & CStr(mRows.Count))
                                        End If
                                    End Try
                                Next
                            Catch ex As Exception
                                ' The rows read before the error are dropped, so a later call reads
                                ' the file again.
                                Dim RowCount As Integer = mRows.Count
                                mRows = Nothing
                                Throw New Exception("Random file record length error on row " & CStr(RowCount))
                            End Try
                            If Not mProgression Is Nothing Then
                                mProgression.Quit()
                            End If
                        End If
                    End If
                End If
                Return mRows
            End Get
        End Property

        ''' <summary>
        ''' Filters the full row list, loading it first if needed, into a new Rows collection
        ''' holding the same row objects. A selector that picks nothing gives an empty collection.
        ''' </summary>
        Public ReadOnly Property Rows(ByVal Selector As ISelector) As IRows Implements ITable.Rows
            Get
                Dim Result As IRows
                Result = New Rows(Me)
                Dim Row As IRow
                For Each Row In Me.Rows
                    If Selector.IsSelected(Row) Then
                        Result.Add(Row)
                    End If
                Next
                Return Result
            End Get
        End Property

        ''' <summary>
        ''' Gets the content of the file.
        ''' </summary>
        Friend ReadOnly Property Source() As String
            Get
                ' Content is read only when a file is set; with no file the result stays Nothing.
                If Not SourceDone AndAlso Not File Is Nothing Then
                    mSource = File.Content
                    SourceDone = True
                End If
                Return mSource
            End Get
        End Property

        ''' <summary>
        ''' Gets the file.
        ''' </summary>
        Public ReadOnly Property File() As cc.NorlaRix.Data.File Implements ITable.File
            Get
                Return mFile
            End Get
        End Property

        ''' <summary>
        ''' Saves the opened random file.
        ''' </summary>
        Public Function Save() As Boolean Implements ITable.Save
            Dim I As Integer
            If Not mProgression Is Nothing Then
                mProgression.DoText([To].Language("Datei schreiben", "Scrive il file", "Write the file"))
                ' When rows are not yet loaded, this Count reads them. The read shows its own text
                ' and calls Quit before this Maximum is set.
                mProgression.Maximum = Me.Rows.Count
            End If
            Dim Buffer As String
            Buffer = String.Empty
            ' The rows are read from the file, so they are loaded before it is deleted.
            Dim AllRows As IRows = Me.Rows
            File.Delete()
            ' Clearing after Delete keeps an error text left by Delete from counting toward the
            ' result.
            File.LastErr = ""
            Dim Row As IRow
            For Each Row In AllRows
                ' On cancel, the buffered rows are still written, leaving a shorter file, and the
                ' result is False.
                If Not mProgression Is Nothing AndAlso Not mProgression.DoState Then File.LastErr = "Cancelled" : Exit For
                Buffer = Buffer & Row.Data
                I += 1
                ' Rows are passed to File.Add in blocks of 100. With 250 rows, Add is called after
                ' rows 100 and 200, and the last 50 go out after the loop.
                If I Mod 100 = 0 Then
                    File.Add(Buffer)
                    Buffer = String.Empty
                End If
            Next
            If Buffer > "" Then
                File.Add(Buffer)
            End If
            If Not mProgression Is Nothing Then
                mProgression.Quit()
            End If
            ' True when LastErr is still empty after writing.
            Return File.LastErr = ""
        End Function

        ''' <summary>
        ''' Gets or sets table name.
        ''' </summary>
        Public Property Name() As String Implements ITable.Name
            Get
                Return mName
            End Get
            Set(ByVal Value As String)
                mName = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether the content of the columns is OEM.
        ''' </summary>
        Public Property IsOem() As Boolean Implements ITable.IsOem
            Get
                Return mIsOem
            End Get
            Set(ByVal Value As Boolean)
                mIsOem = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets the record length of the first record type.
        ''' </summary>
        Public ReadOnly Property RecordLen() As Integer Implements ITable.RecordLen
            Get
                ' With no columns defined, the property ends without a Return and gives 0.
                If Not HashColumns Is Nothing Then
                    Dim Columns As IColumns
                    Columns = HashColumns(FirstRecordType)
                    Return Columns.RecordLen
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reflects the current progress.
        ''' </summary>
        Public ReadOnly Property Progression() As Execution.Progression
            Get
                ' Created on first use and kept; from then on Rows and Save report to it.
                If mProgression Is Nothing Then
                    mProgression = New Execution.Progression
                End If
                Return mProgression
            End Get
        End Property

        Private _IsFireEvents As Boolean

        Public Property IsFireEvents() As Boolean Implements ITable.IsFireEvents
            Get
                Return _IsFireEvents
            End Get
            Set(ByVal Value As Boolean)
                _IsFireEvents = Value
            End Set
        End Property

        ''' <summary>
        ''' Handler exceptions are caught and passed to [Do].Msg, so they do not reach the caller.
        ''' </summary>
        Friend Sub DoBeforeSetValue(ByVal e As RandomFieldValueBeforeEventArgs)
            Try
                RaiseEvent BeforeSetValue(Me, e)
            Catch ex As Exception
                [Do].Msg("RandomFile.DoBeforeSetValue", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Handler exceptions are handled the same way as in DoBeforeSetValue.
        ''' </summary>
        Friend Sub DoAfterSetValue(ByVal e As RandomFieldValueEventArgs)
            Try
                RaiseEvent AfterSetValue(Me, e)
            Catch ex As Exception
                [Do].Msg("RandomFile.DoAfterSetValue", ex)
            End Try
        End Sub

        Public Event BeforeSetValue As ITable.BeforeSetValueEventHandler Implements ITable.BeforeSetValue
        Public Event AfterSetValue As ITable.AfterSetValueEventHandler Implements ITable.AfterSetValue
    End Class
End Namespace
