' Reads and writes line-based and fixed-record text files, and appends lines to a log. TextFile
' loads the whole file into a cached list of TextFileRow objects on the first Rows call, using VB
' file-number I/O. Save writes that list back, as fixed-length records for the Random format or as
' lines for the others. Each row keeps a reference to its TextFile, so field access follows that
' file's format, separator and FieldLengths. LogFile appends single lines, optionally padded to a
' fixed first column and followed by elapsed-time columns, and Convert packs numbers and OLE dates
' into raw byte strings and back.
Imports System.IO

Namespace cc.NorlaRix.Data

#Region "textFile"
    ''' <summary>
    ''' Log writer that appends one line per call through the inherited file name; the LogFileType
    ''' chosen at construction decides padding and timing columns.
    ''' </summary>
    Public Class LogFile
        Inherits TextFile

        Public Enum LogFileTypes
            LogText
            LogFixedWideText
            LogTime
        End Enum
        ''' <summary>
        ''' Fixed for the object's life; read by Init, Log and PadText.
        ''' </summary>
        Private LogFileType As LogFileTypes
        ''' <summary>
        ''' Width of the first column in the LogFixedWideText and LogTime formats; longer text is
        ''' cut to this width.
        ''' </summary>
        Public FirstColPadLength As Int16 = 64
        ''' <summary>
        ''' Start of the elapsed-time clock; the default Date means no timed line has been written
        ''' yet.
        ''' </summary>
        Private lTime As Date
        ''' <summary>
        ''' Elapsed time at the previous timed line, in hundredths of a second, used for the
        ''' per-line delta.
        ''' </summary>
        Private LastSecs As Int32

        ''' <summary>
        ''' For LogTime, a Start line is appended at once, which also starts the elapsed-time clock.
        ''' </summary>
        Sub New(ByVal FileName As String, ByVal LogFileType As LogFileTypes)
            MyBase.New(FileName)
            Me.LogFileType = LogFileType
            Init()
        End Sub
        ''' <summary>
        ''' Restarts the log: calls the base Delete, resets the clock and the delta baseline, then
        ''' writes a new Start line for LogTime.
        ''' </summary>
        Public Sub CreateLogFile()
            MyBase.Delete()
            lTime = Nothing : LastSecs = 0
            Init()
        End Sub
        Public Sub CloseLogFile()
            Log("End Logging", Now.ToString)
        End Sub
        Private Sub Init()
            If LogFileType = LogFileTypes.LogTime Then
                Log("Start", Now.ToString)
            End If
        End Sub
        ''' <summary>
        ''' The tab after the name ends up inside the padded first column, because PadText works on
        ''' the joined string.
        ''' </summary>
        Public Sub Log(ByVal Name As String, ByVal Value As String)
            Dim str As String = Name & ":  " & ControlChars.Tab & Value
            Log(str)
        End Sub
        Public Sub Log(ByVal Text As String)

            ' Any exception from padding or writing is caught and ignored, so Log never throws to
            ' its caller.
            Try
                Text = PadText(Text)
                If LogFileType = LogFileTypes.LogTime Then Text &= Times()
                ' Opens in append mode, so each call adds exactly one line to the end of the file.
                My.Computer.FileSystem.WriteAllText(MyClass.LongName, Text & ControlChars.NewLine, True)

            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Example with the default width 64: a 10-character text gets 54 trailing spaces and a
        ''' tab, and a 70-character text keeps only its first 64 characters plus a tab.
        ''' </summary>
        Private Function PadText(ByVal Text As String) As String
            If LogFileType = LogFileTypes.LogText Then Return Text
            Text = Text.PadRight(FirstColPadLength)
            If Text.Length > FirstColPadLength Then Text = Text.Substring(0, FirstColPadLength)
            Return Text & ControlChars.Tab
        End Function
        ''' <summary>
        ''' Builds three right-aligned 12-character columns: the delta in hundredths of a second
        ''' since the previous timed line, the total seconds since the clock started, and the short
        ''' clock time.
        ''' </summary>
        Private Function Times() As String
            ' The first timed line starts the clock, so its delta and total are both 0.
            If lTime.Equals(Nothing) Then lTime = Now
            ' Example: a line written 1.5 s after the clock started gives Secs 150; if the
            ' previous line had 40, the delta column shows 110 and the total column shows 1.5.
            Dim Secs As Int32 = ((Now - lTime).TotalSeconds * 100)
            Dim s As String = (Secs - LastSecs).ToString.PadLeft(12)
            s &= (Secs / 100).ToString.PadLeft(12)
            s &= Now.ToShortTimeString.PadLeft(12)
            LastSecs = Secs
            Times = s
        End Function
    End Class
    ''' <summary>
    ''' Text file held in memory as rows. The file is read at most once per object, on the first
    ''' Rows call. Save rewrites it from those rows.
    ''' </summary>
    Public Class TextFile
        Inherits Data.File

        Public Enum TextFileFormat
            Random
            FixedLength
            Sequential
            CSV
        End Enum
        ''' <summary>
        ''' Win32 OEM/ANSI code page conversions, used by AnsiOf and OemOf when IsOEM is set.
        ''' </summary>
        Private Declare Function OemToAnsi Lib "user32" Alias "OemToCharA" (ByVal lpOemStr As String, ByVal lpAnsiStr As String) As Short
        Private Declare Function AnsiToOem Lib "user32" Alias "CharToOemA" (ByVal lpAnsiStr As String, ByVal lpOemStr As String) As Short
        ''' <summary>
        ''' VB file number from FreeFile, valid only between Open and FileClose; it is reset to 0
        ''' after each close.
        ''' </summary>
        Private f As Int32                'filedescriptor (Filenumber)
        Sub New(ByVal FileName As String)
            MyBase.New(FileName)
        End Sub
        Sub New(ByVal FileName As String, ByVal FileFormat As TextFileFormat)
            MyBase.New(FileName)
            Me.FileFormat = FileFormat
        End Sub
        Sub New(ByVal FileName As String, ByVal FileFormat As TextFileFormat, ByVal RecordLen As Int32)
            MyBase.New(FileName)
            Me.FileFormat = FileFormat
            Me.mRecordLen = RecordLen
        End Sub
        Sub New(ByVal FileName As String, ByVal FileFormat As TextFileFormat, ByVal RecordLen As Int32, ByVal IsOEM As Boolean)
            MyBase.New(FileName)
            Me.FileFormat = FileFormat
            Me.mRecordLen = RecordLen
            Me.IsOEM = IsOEM
        End Sub
        ''' <summary>
        ''' When True, rows are converted from OEM to ANSI on read and back to OEM on Save.
        ''' </summary>
        Public IsOEM As Boolean
        ''' <summary>
        ''' Reason for the last failed Open; it is not cleared by a successful one.
        ''' </summary>
        Public ErrMes As String

        Public FileFormat As TextFileFormat
        ''' <summary>
        ''' Used only by the CSV format; Open sets it to ";" when it is still empty.
        ''' </summary>
        Public FieldSeparator As String
        ''' <summary>
        ''' Encoding for the line-based Save path only; the Random path writes through FilePut.
        ''' </summary>
        Public Encoding As System.Text.Encoding = System.Text.Encoding.ASCII


#Region "private"
        Private mRecordLen As Int32
        Private mFieldLens As List(Of Int32)

        Private mRows As List(Of TextFileRow)
#End Region

        ''' <summary>
        ''' The getter returns the larger of the stored value and the sum of FieldLengths, and
        ''' stores the sum when it is larger. Example: fields {10,20,5} with RecordLen 30 give 35;
        ''' with RecordLen 40 they give 40.
        ''' </summary>
        Public Property RecordLen As Int32
            Get
                Dim Total As Int32
                If FieldLengths.Count <> 0 Then
                    For Each FieldLen As Int32 In FieldLengths
                        Total += FieldLen
                    Next
                    If Total > mRecordLen Then mRecordLen = Total
                End If
                Return mRecordLen
            End Get
            Set(ByVal value As Int32)
                mRecordLen = value
            End Set
        End Property

        ''' <summary>
        ''' Created on first access, so callers can add lengths directly to the returned list.
        ''' </summary>
        Public ReadOnly Property FieldLengths As List(Of Int32)
            Get
                If mFieldLens Is Nothing Then mFieldLens = New List(Of Int32)
                Return mFieldLens
            End Get
        End Property

        ''' <summary>
        ''' Returns True only when FileOpen succeeds. Every other path sets ErrMes and returns the
        ''' default False.
        ''' </summary>
        Private Function Open(ByVal Mode As OpenMode, Optional ByVal Access As OpenAccess = OpenAccess.Default, Optional ByVal Share As OpenShare = OpenShare.Default) As Boolean
            If IsEmpty Then ErrMes = "file is empty" : Exit Function
            ' The number is taken before the format check, so it is allocated even when no file
            ' gets opened.
            f = FreeFile()

            Try
                Select Case FileFormat
                    Case TextFileFormat.Random
                        ' Without a record length there is no fixed record size, so Open gives up
                        ' here.
                        If RecordLen = 0 Then ErrMes = "missing RecordLen or FieldLengths definition" : Exit Try
                        ' Random files are opened in Binary mode with RecordLen whatever Mode is
                        ' passed, so Rows and Save both read and write raw fixed-size blocks.
                        FileOpen(f, MyClass.LongName, OpenMode.Binary, Access, Share, RecordLen)
                    Case Else
                        FileOpen(f, MyClass.LongName, Mode, Access, Share)
                        ' CSV gets a default separator only on a successful open, before any row
                        ' splits on it.
                        If MyClass.FileFormat = TextFile.TextFileFormat.CSV AndAlso FieldSeparator = "" Then FieldSeparator = ";"
                End Select
                Return True
            Catch ex As Exception
                ErrMes = ex.Message
            End Try


        End Function


        ''' <summary>
        ''' Because Rows loads the file first if needed, the new row is appended after the rows
        ''' already in the file.
        ''' </summary>
        Public Function AddRow(ByVal Data As String) As TextFileRow
            AddRow = New TextFileRow(Me, Data)
            Rows.Add(AddRow)
        End Function

        ''' <summary>
        ''' Loads once: after the first call mRows is cached, and later calls return it without
        ''' touching the file. If Open fails, the cached list stays empty.
        ''' </summary>
        Public Function Rows() As List(Of TextFileRow)
            Dim Count As Int32
            If mRows Is Nothing Then
                mRows = New List(Of TextFileRow)
                If Open(OpenMode.Input, OpenAccess.Read, OpenShare.Shared) Then
                    Try
                        Dim row As String
                        Select Case FileFormat
                            Case TextFileFormat.Random
                                Do Until EOF(f)
                                    Try
                                        ' The buffer length sets how many bytes FileGet reads, so
                                        ' each row is exactly RecordLen characters.
                                        row = Space(RecordLen)
                                        Try
                                            ' A read failure ends loading; the rows read so far
                                            ' are kept.
                                            FileGet(f, row)
                                        Catch ex As Exception
                                            Exit Do
                                        End Try
                                        Count += 1
                                        ' Conversion happens per row, so TextFileRow.Data always
                                        ' holds ANSI text.
                                        If IsOEM Then row = AnsiOf(row)
                                        Dim tfr As New TextFileRow(Me, row)
                                        mRows.Add(tfr)
                                    Catch ex As Exception
                                    End Try
                                Loop
                            Case Else
                                Do Until EOF(f)
                                    Try
                                        Try
                                            ' One row per line without its line terminator; a
                                            ' failed read ends loading like in the Random branch.
                                            row = LineInput(f)
                                        Catch ex As Exception
                                            Exit Do
                                        End Try
                                        Count += 1
                                        If IsOEM Then row = AnsiOf(row)
                                        Dim tfr As New TextFileRow(Me, row)
                                        mRows.Add(tfr)
                                    Catch ex As Exception
                                    End Try
                                Loop
                        End Select
                    Catch ex As Exception
                    End Try
                    ' Closed whether or not reading threw, so the file number is freed.
                    FileClose(f) : f = 0
                End If
            End If
            Return mRows
        End Function

        ''' <summary>
        ''' Returns True only if at least one row was written and none failed; in the line branch,
        ''' zero rows rewrite the file empty but return False.
        ''' </summary>
        Public Function Save() As Boolean
            ' Rows that were never loaded cannot have changed, so there is nothing to write.
            If mRows Is Nothing Then Return True
            Select Case FileFormat
                Case TextFileFormat.Random
                    If Open(OpenMode.Random, OpenAccess.Write, OpenShare.Shared) Then
                        ' mRows already exists here, so Rows returns the cached list without
                        ' rereading.
                        For Each row As TextFileRow In Rows()
                            Dim s As String = row.Data
                            ' Forces each record to exactly RecordLen characters. Example with
                            ' RecordLen 8: "ABC" becomes "ABC" plus five spaces, and "ABCDEFGHIJ"
                            ' becomes "ABCDEFGH".
                            s = s.PadRight(RecordLen).Substring(0, RecordLen)
                            If IsOEM Then s = OemOf(s)
                            Try
                                ' Fixed-length string with no record number, so the bytes go at
                                ' the current position with no length prefix, one record after
                                ' another.
                                FilePut(MyClass.f, s, , True)
                                Save = True
                            Catch ex As Exception
                                Save = False
                                Exit For
                            End Try
                        Next
                        ' Seek returns the 1-based next position, so minus one is the byte count
                        ' written. Example: three 8-byte records leave Seek at 25, giving 24.
                        Dim Written As Long = Seek(f) - 1
                        FileClose(f) : f = 0
                        ' Truncating to the bytes written drops any records left over from a
                        ' longer earlier file. With zero rows Written is 0, so the file is
                        ' emptied.
                        If Save OrElse mRows.Count = 0 Then
                            Try
                                Using fs As New FileStream(MyClass.LongName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
                                    fs.SetLength(Written)
                                End Using
                            Catch ex As Exception
                                Save = False
                            End Try
                        End If
                    End If
                Case Else
                    ' Append is False, so the whole file is replaced by the current rows.
                    Dim sw As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(MyClass.LongName, False, Encoding)
                    For Each row As TextFileRow In Rows()
                        Dim s As String = row.Data
                        If IsOEM Then s = OemOf(s)
                        Try
                            sw.WriteLine(s)
                            Save = True
                        Catch ex As Exception
                            Save = False
                            Exit For
                        End Try
                    Next
                    sw.Flush() : sw.Close()
            End Select
        End Function

        ''' <summary>
        ''' One line or record of a TextFile. It stores the raw text, and reads or writes fields on
        ''' demand using the owner's format, separator and FieldLengths.
        ''' </summary>
        Public Class TextFileRow
            Private mTextFile As TextFile
            Private Source As String

            Friend Sub New(ByVal TextFile As TextFile, ByVal Data As String)
                mTextFile = TextFile
                Source = Data
            End Sub
            Public ReadOnly Property TextFile As TextFile
                Get
                    Return mTextFile
                End Get
            End Property

            Public Property Data As String
                Get
                    Return Source
                End Get
                Set(value As String)
                    Source = value
                End Set
            End Property

            Public ReadOnly Property IsEmpty As Boolean
                Get
                    ' A row of only spaces is not empty; only a zero-length string counts.
                    Return Source = ""
                End Get
            End Property
            Public Sub Clear()
                Source = ""
            End Sub

            ''' <summary>
            ''' Splits the whole row: on the separator for CSV, as one field for Sequential, and
            ''' otherwise into one padded string per FieldLengths entry.
            ''' </summary>
            Public ReadOnly Property Fields As String()
                Get
                    If IsEmpty Then Return {}
                    Select Case TextFile.FileFormat
                        Case TextFileFormat.CSV
                            Return Source.Split(TextFile.FieldSeparator)
                        Case TextFileFormat.Sequential
                            Return {Source}
                        Case Else
                            Dim c As Int32 = TextFile.FieldLengths.Count
                            ' Nonzero count converts to True; with no field lengths a fixed-width
                            ' row has no fields.
                            If c Then
                                Dim Names(c - 1) As String
                                For i As Int32 = 0 To c - 1
                                    Names(i) = RandomField(i, String.Empty)
                                Next
                                Return Names
                            Else
                                Return {}
                            End If
                    End Select
                End Get
            End Property
            ''' <summary>
            ''' Assignment dispatches on format: CSV and fixed-width edits rewrite Source around the
            ''' one field, while Sequential replaces the whole line.
            ''' </summary>
            Default Overloads Property Field(ByVal FieldIndex As Int16) As String
                Get
                    ' Passes Nothing as the default, so a missing or empty CSV field reads as
                    ' Nothing here.
                    Return Field(FieldIndex, Nothing)
                End Get
                Set(ByVal value As String)
                    Select Case TextFile.FileFormat
                        Case TextFileFormat.CSV
                            SetCsv(FieldIndex, value)
                        Case TextFileFormat.Random, TextFileFormat.FixedLength
                            SetRandom(FieldIndex, value)
                        Case TextFileFormat.Sequential
                            Source = value
                    End Select
                End Set
            End Property
            ''' <summary>
            ''' An empty row returns String.Empty even when a default is given; only the CSV path
            ''' uses DefaultValue.
            ''' </summary>
            Default Overloads ReadOnly Property Field(ByVal FieldIndex As Int16, ByVal DefaultValue As String) As String
                Get
                    If Not IsEmpty Then
                        Select Case TextFile.FileFormat
                            Case TextFileFormat.Random, TextFileFormat.FixedLength
                                Return RandomField(FieldIndex, DefaultValue)
                            Case TextFileFormat.CSV
                                Return CsvField(FieldIndex, DefaultValue)
                        End Select
                        ' Sequential rows, and any other format, return the whole line.
                        Return Source
                    Else
                        Return String.Empty
                    End If
                End Get
            End Property
            ''' <summary>
            ''' Example with separator ";": for "a;;c", index 2 gives "c", while index 1 (empty) and
            ''' index 5 (past the end) give DefaultValue.
            ''' </summary>
            Private Function CsvField(ByVal FieldIndex As Int16, ByVal DefaultValue As String) As String
                CsvField = String.Empty
                Dim SourceArray() As String = Source.Split(TextFile.FieldSeparator)
                If SourceArray.Length > FieldIndex Then CsvField = SourceArray(FieldIndex)
                If CsvField = "" Then CsvField = DefaultValue
                Return CsvField
            End Function
            ''' <summary>
            ''' Replaces a field, or extends the row with empty fields up to the index. Example:
            ''' "a;b" with index 3 and "x" becomes "a;b;;x", and "a;b" with index 1 and "z" becomes
            ''' "a;z".
            ''' </summary>
            Private Sub SetCsv(ByVal FieldIndex As String, ByVal Value As String)
                Dim SourceArray() As String = Source.Split(TextFile.FieldSeparator)
                If SourceArray.Length > FieldIndex Then
                    SourceArray(FieldIndex) = Value
                End If
                Source = ""
                Dim MaxIndex As Int32 = SourceArray.Length
                Dim EndCol As Int32 = FieldIndex
                If MaxIndex > FieldIndex Then
                    EndCol = MaxIndex - 1
                End If
                For I As Int32 = 0 To EndCol
                    If I < MaxIndex Then
                        Source &= SourceArray(I)
                    ElseIf I = FieldIndex Then
                        Source &= Value
                    End If
                    ' The separator goes between columns only, so no trailing separator is added
                    ' after EndCol.
                    If I < EndCol Then Source &= TextFile.FieldSeparator
                Next
            End Sub
            ''' <summary>
            ''' Example with FieldLengths {3,5} and Source "ABCDE": field 1 starts at 3 with length
            ''' 5, so the partial "DE" is padded to "DE" plus three spaces. A Source of "AB" gives
            ''' an empty string.
            ''' </summary>
            Private Function RandomField(ByVal FieldIndex As Int16, ByVal DefaultValue As String) As String
                Dim FieldLen As Int32
                Dim FieldStart As Int32 = StartPosOf(FieldIndex, FieldLen)

                ' StartPosOf has no bound check, so an index past the defined fields is rejected
                ' here.
                If FieldIndex >= TextFile.FieldLengths.Count Then
                    Return String.Empty
                Else
                    If Source.Length >= (FieldStart + FieldLen) Then
                        Return Source.Substring(FieldStart, FieldLen)
                    Else
                        If Source.Length > FieldStart Then
                            Return Source.Substring(FieldStart).PadRight(FieldLen)
                        Else
                            Return String.Empty
                        End If
                    End If
                End If
            End Function
            ''' <summary>
            ''' Rebuilds Source as prefix + field + rest. Example with {3,5}: Source "AB" set at
            ''' field 1 to "XYZ" becomes "AB XYZ  ", because the prefix is padded to 3 and the value
            ''' to 5.
            ''' </summary>
            Private Sub SetRandom(ByVal FieldIndex As Integer, ByVal Value As String)
                Dim FieldLen As Integer
                Dim FieldStart As Integer = StartPosOf(FieldIndex, FieldLen)

                If FieldIndex >= TextFile.FieldLengths.Count Then
                    Exit Sub
                End If

                Dim StartPart As String = Source.PadRight(FieldStart).Substring(0, FieldStart)
                Dim Field As String = Value.PadRight(FieldLen).Substring(0, FieldLen)
                Dim RestPart As String = String.Empty
                If Source.Length > (FieldStart + FieldLen) Then RestPart = Source.Substring(FieldStart + FieldLen)
                Source = StartPart & Field & RestPart
            End Sub
            ''' <summary>
            ''' Returns the sum of the lengths before FieldIndex and, through ByRef FieldLen, the
            ''' length at FieldIndex. Example: {3,5,4} with index 2 returns 8 with FieldLen 4.
            ''' </summary>
            Private Function StartPosOf(ByVal FieldIndex As Int32, ByRef FieldLen As Int32) As Int32
                Dim Start As Int32 = 0
                Dim Index As Int32 = 0
                ' The ByRef parameter is the loop variable, so the length in it when the loop
                ' exits is the one reported to the caller. For an index past the end it holds the
                ' last length.
                For Each FieldLen In TextFile.FieldLengths
                    If FieldIndex > Index Then
                        Start += FieldLen
                    Else
                        Exit For
                    End If
                    Index += 1
                Next
                Return Start
            End Function

        End Class
#Region "conversion"

        ''' <summary>
        ''' The destination starts as the input string, giving the API a buffer of the input's
        ''' length to fill.
        ''' </summary>
        Public Function AnsiOf(ByVal OemField As String) As String
            Dim AnsiField As String = OemField

            OemToAnsi(OemField, AnsiField)
            Return AnsiField
        End Function

        Public Function OemOf(ByVal AnsiField As String) As String
            Dim OemField As String = AnsiField

            AnsiToOem(AnsiField, OemField)
            Return OemField
        End Function
#End Region

        ''' <summary>
        ''' Converts between numbers or OLE dates and strings that hold their raw bytes: 8 for
        ''' Double and dates, 4 for Single and Int32, 2 for Int16. MK functions build a string and
        ''' CV functions read one back.
        ''' </summary>
        Public Class Convert
            ''' <summary>
            ''' Declare marshals String parameters as ANSI, so each character in these buffers
            ''' stands for one byte.
            ''' </summary>
            Private Declare Sub CopyMemoryMKD Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByVal hDest As String, ByRef hSource As Double, _
                    ByVal iBytes As Int32)
            Private Declare Sub CopyMemoryCVD Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByRef hDest As Double, ByVal hSource As String, _
                    ByVal iBytes As Int32)
            Private Declare Sub CopyMemoryMKS Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByVal hDest As String, ByRef hSource As Single, _
                    ByVal iBytes As Int32)
            Private Declare Sub CopyMemoryCVS Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByRef hDest As Single, ByVal hSource As String, _
                    ByVal iBytes As Int32)
            Private Declare Sub CopyMemoryMKL Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByVal hDest As String, ByRef hSource As Int32, _
                    ByVal iBytes As Int32)
            Private Declare Sub CopyMemoryCVL Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByRef hDest As Int32, ByVal hSource As String, _
                    ByVal iBytes As Int32)
            Private Declare Sub CopyMemoryMKI Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByVal hDest As String, ByRef hSource As Int16, _
                    ByVal iBytes As Int32)
            Private Declare Sub CopyMemoryCVI Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByRef hDest As Int16, ByVal hSource As String, _
                    ByVal iBytes As Int32)
            Private Declare Sub CopyMemoryMKDt Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByVal hDest As String, ByRef hSource As Double, _
                    ByVal iBytes As Int32)
            Private Declare Sub CopyMemoryCVDt Lib "Kernel32" _
                    Alias "RtlMoveMemory" _
                    (ByRef hDest As Double, ByVal hSource As String, _
                    ByVal iBytes As Int32)

            Public Shared Function MKD(ByRef Value As Double) As String
                MKD = Space(8)
                CopyMemoryMKD(MKD, Value, 8)
            End Function
            Public Shared Function CVD(ByRef Argument As String) As Double
                Dim cvDefault As Double = 0@
                ' Input of the wrong length returns NaN instead of copying a partial or oversized
                ' buffer.
                If Len(Argument) <> 8 Then Return Double.NaN
                CopyMemoryCVD(cvDefault, Argument, 8)
                Return cvDefault
            End Function
            Public Shared Function MKS(ByRef Value As Single) As String
                MKS = Space(4)
                CopyMemoryMKS(MKS, Value, 4)
            End Function
            Public Shared Function CVS(ByRef Argument As String) As Single
                Dim cvDefault As Single = 0.0!
                If Len(Argument) <> 4 Then Return Single.NaN
                CopyMemoryCVS(cvDefault, Argument, 4)
                Return cvDefault
            End Function
            Public Shared Function MKL(ByRef Value As Int32) As String
                MKL = Space(4)
                CopyMemoryMKL(MKL, Value, 4)
            End Function
            ''' <summary>
            ''' Returns Int64, so the Int64.MinValue sentinel for a wrong length cannot equal any
            ''' decoded Int32.
            ''' </summary>
            Public Shared Function CVL(ByRef Argument As String) As Int64
                Dim cvDefault As Int32 = 0&
                If Len(Argument) <> 4 Then Return Int64.MinValue
                CopyMemoryCVL(cvDefault, Argument, 4)
                Return cvDefault
            End Function
            Public Shared Function MKI(ByRef Value As Int16) As String
                MKI = Space(2)
                CopyMemoryMKI(MKI, Value, 2)
            End Function
            ''' <summary>
            ''' Returns Int32 for the same reason: Int32.MinValue is outside the Int16 range a valid
            ''' input can give.
            ''' </summary>
            Public Shared Function CVI(ByRef Argument As String) As Int32
                Dim cvDefault As Int16 = 0%
                If Len(Argument) <> 2 Then Return Int32.MinValue
                CopyMemoryCVI(cvDefault, Argument, 2)
                Return cvDefault
            End Function
            ''' <summary>
            ''' Takes the date as its OLE Automation Double, for example Date.ToOADate, and stores
            ''' its 8 bytes.
            ''' </summary>
            Public Shared Function MKDate(ByRef Value As Double) As String
                MKDate = Space(8)
                CopyMemoryMKDt(MKDate, Value, 8)
                Return MKDate
            End Function
            Public Shared Function CVDate(ByRef Argument As String) As Date
                Dim cvDefaultDate As Double = 0@
                If Len(Argument) <> 8 Then Return Date.MinValue

                CopyMemoryCVDt(cvDefaultDate, Argument, 8)
                ' Interprets the 8 bytes as an OLE Automation date; a wrong length gives
                ' Date.MinValue instead.
                Return Date.FromOADate(cvDefaultDate)
            End Function
        End Class
    End Class


#End Region
End Namespace
