' Reads a text file into a cached list of row objects, lets callers read and write each row's
' fields as CSV columns, fixed-width slices or whole lines, and writes the rows back. Rows() loads
' the file once through the private Open, which picks the VB file I/O mode from FileFormat. Save()
' rewrites the whole file from the loaded rows, and Save(index) rewrites one fixed-length record
' in place. Each TextFileRow reads FileFormat, FieldSeparator and FieldLenghts from its TextFile
' on every access, so changing them after loading changes how rows already loaded are split.
' Converter turns numbers into the text form of their BitConverter bytes and back, for
' ConvertFields to store binary values in fixed-width fields.
Option Compare Text

Namespace NorlaRix.Data
<System.Obsolete("For Csv please use the Class CsvFile",False)>
Public Class TextFile
  Inherits File
  ''' <summary>
  ''' File number taken from FreeFile in Open and reset to 0 after each FileClose.
  ''' </summary>
  Private f As Int32

#Region " OEM-Umsetzen "
  ''' <summary>
  ''' When True, each row read passes through AnsiOf and each row written passes through OemOf.
  ''' </summary>
  Public IsOEM As Boolean
  Private Declare Ansi Function OemToAnsi Lib "user32" Alias "OemToCharA" (ByVal lpOemStr As String, ByVal lpAnsiStr As String) As Short
  Private Declare Ansi Function AnsiToOem Lib "user32" Alias "CharToOemA" (ByVal lpAnsiStr As String, ByVal lpOemStr As String) As Short

#End Region

#Region " Eigenschaften "
  ''' <summary>
  ''' Set by Open when it fails, from the exception message or the missing record length; it is not
  ''' cleared when a later Open succeeds.
  ''' </summary>
  Public ErrMes As String
  ''' <summary>
  ''' With the one-argument constructor this stays at its default of 0, which is Random.
  ''' </summary>
  Public FileFormat As TextFileFormat
  Public Enum TextFileFormat
    Random = 0
    ''' <summary>
    ''' Open and Rows treat this like Sequential (line input, line output), while the row accessors
    ''' slice it by FieldLenghts like Random.
    ''' </summary>
    FixedLenght = 1
    Sequential = 2
    CSV = 3
  End Enum

  ''' <summary>
  ''' Reading and SetCsv's in-place split use only the first character (CChar), but SetCsv joins the
  ''' pieces with the whole string.
  ''' </summary>
  Public FieldSeparator As String
  ''' <summary>
  ''' Used only when Save writes non-Random formats; reading through LineInput and FileGet does not
  ''' use it.
  ''' </summary>
  Public Encoding As System.Text.Encoding = System.Text.Encoding.ASCII

  Private mRecordLen As Int32
  ''' <summary>
  ''' The getter raises the stored length to the sum of FieldLenghts when that sum is larger, and
  ''' never lowers it: set 10 with lengths 4 and 8, and it returns and keeps 12, even if lengths are
  ''' later removed.
  ''' </summary>
  Public Property RecordLen() As Integer
    Get
      If FieldLenghts.Count <> 0 Then
        Dim MaxLen = 0
        For Each length As Integer In FieldLenghts
          MaxLen += length
        Next
        If MaxLen > mRecordLen Then
          mRecordLen = MaxLen
        End If
      End If

      Return mRecordLen
    End Get
    Set(ByVal Value As Integer)
      mRecordLen = Value
    End Set
  End Property

  Private mFieldLens As List(Of Integer)
  ''' <summary>
  ''' Created on first access; the list order fixes each field's position, since field i starts at
  ''' the sum of the lengths before it.
  ''' </summary>
  Public ReadOnly Property FieldLenghts() As List(Of Integer)
    Get
      If mFieldLens Is Nothing Then
        mFieldLens = New List(Of Integer)
      End If

      Return mFieldLens
    End Get
  End Property

  ''' <summary>
  ''' Count of rows loaded plus rows added; AddRow uses it to give each new row the next 0-based
  ''' index.
  ''' </summary>
  Private mRecords As Integer
  Private Function Records() As Integer
    Return mRecords
  End Function

#End Region

#Region " New "
  Public Sub New(ByVal FileName As String)
    MyBase.New(FileName)
  End Sub
  Public Sub New(ByVal FileName As String, ByVal FileFormat As TextFileFormat)
    MyBase.New(FileName)
    Me.FileFormat = FileFormat
  End Sub
  Public Sub New(ByVal FileName As String, ByVal FileFormat As TextFileFormat, ByVal RecordLen As Int32)
    MyBase.New(FileName)
    Me.FileFormat = FileFormat
    Me.mRecordLen = RecordLen
  End Sub
  Public Sub New(ByVal FileName As String, ByVal FileFormat As TextFileFormat, ByVal RecordLen As Int32, ByVal IsOEM As Boolean)
    MyBase.New(FileName)
    Me.FileFormat = FileFormat
    Me.mRecordLen = RecordLen
    Me.IsOEM = IsOEM
  End Sub
#End Region

#Region " Open "
  ''' <summary>
  ''' Returns True only when the file number is open; returns False when RecordLen is 0 in Random
  ''' format or FileOpen throws, with ErrMes set. FreeFile is taken into f before these checks.
  ''' </summary>
  Private Function Open(ByVal Mode As OpenMode, Optional ByVal Access As OpenAccess = OpenAccess.Default, Optional ByVal Share As OpenShare = OpenShare.Default) As Boolean
    f = FileSystem.FreeFile
    Try
      Select Case Me.FileFormat
        Case TextFileFormat.Random
          If Me.RecordLen = 0 Then
            ErrMes = "missing RecordLen or FieldLenghts definition"
            Exit Function
          End If
          ' Append is how Save(index) asks for OpenMode.Random with numbered records; any other
          ' mode, including Input from Rows and Random from Save(), opens Binary, where reads and
          ' writes go on from the current position.
          If Mode = OpenMode.Append Then
            FileOpen(f, Me.LongName, OpenMode.Random, Access, Share, Me.RecordLen)
          Else
            FileOpen(f, Me.LongName, OpenMode.Binary, Access, Share, Me.RecordLen)
          End If
        Case Else
          ' CSV falls back to ";" when no separator was set, also for a file that does not exist yet.
          If FileFormat = TextFileFormat.CSV AndAlso FieldSeparator = "" Then FieldSeparator = ";"
          ' For every other format the requested mode is passed on unchanged.
          FileOpen(f, Me.LongName, Mode, Access, Share)
      End Select
      Return True
    Catch e As Exception
      ErrMes = e.Message
    End Try
  End Function
#End Region

#Region " Rows() "
  ''' <summary>
  ''' The new row takes Data unpadded and exists only in memory until Save is called.
  ''' </summary>
  Public Function AddRow(ByVal Data As String) As TextFileRow
    ' The rows are loaded first, as loading counts mRecords anew.
    Me.Rows()
    mRecords += 1
    AddRow = New TextFileRow(Me, Data, mRecords - 1)
    Me.Rows.Add(AddRow)
  End Function

  ''' <summary>
  ''' Drops the cache so the next Rows() rereads the file; unsaved changes to rows are lost.
  ''' </summary>
  Public Sub Clear()
    If mRows IsNot Nothing Then
      mRows.Clear()
      mRows = Nothing
    End If
  End Sub

  Private mRows As List(Of TextFileRow)
  ''' <summary>
  ''' Loads once and caches the list. If Open fails, the empty list stays cached and later calls
  ''' return it without retrying until Clear is called.
  ''' </summary>
  Public Function Rows() As List(Of TextFileRow)
    If mRows Is Nothing Then
      mRows = New List(Of TextFileRow)
      If Me.Open(OpenMode.Input, OpenAccess.Read, OpenShare.Shared) Then
        Try
          mRecords = 0
          Select Case FileFormat
            Case TextFileFormat.Random
              ' Each Random record is read into a string pre-sized to RecordLen, because in Binary
              ' mode FileGet reads as many characters as the string already holds.
              While Not EOF(f)
                Try
                  Dim s As String
                  s = Space(RecordLen)
                  Try
                    FileGet(f, s)
                  Catch e As Exception
                    ' A failed read ends loading; the rows read so far are kept.
                    Exit While
                  End Try
                  mRecords += 1
                  If Me.IsOEM Then s = Me.AnsiOf(s)
                  Dim r = New TextFileRow(Me, s, mRecords - 1)
                  mRows.Add(r)
                Catch
                End Try
              End While
            Case Else
              While Not EOF(f)
                Try
                  Dim s As String
                  Try
                    ' LineInput returns the line without its terminator, so Save adds one back
                    ' through WriteLine.
                    s = LineInput(f)
                  Catch e As Exception
                    Exit While
                  End Try
                  mRecords += 1
                  If Me.IsOEM Then s = Me.AnsiOf(s)
                  Dim r = New TextFileRow(Me, s, mRecords - 1)
                  mRows.Add(r)
                Catch
                End Try
              End While
          End Select
        Catch
        End Try
        ' Reached even when loading stopped early, since all errors inside the loop are caught.
        FileClose(f)
        f = 0
      End If
    End If
    Return mRows
  End Function

#End Region

#Region " Save( ) "
  ''' <summary>
  ''' Returns True without touching the file when no rows were loaded. Other non-Random formats
  ''' replace the whole file with one line per row in Encoding.
  ''' </summary>
  Public Function Save() As Boolean
    If mRows Is Nothing Then
      Save = True
    ElseIf Me.FileFormat <> TextFileFormat.Random Then
      ' Append is False, so the existing file content is replaced.
      Dim Writer As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(LongName, False, Encoding)
      Dim allRows = Me.Rows
      For Each R In allRows
        Dim s As String = R.Data
        If IsOEM Then s = OemOf(s)
        Try
          Writer.WriteLine(s)
          Save = True
        Catch
          Save = False
          Exit For
        End Try
      Next
      Writer.Flush()
      Writer.Close()
    ElseIf Me.Open(OpenMode.Random, OpenAccess.Write, OpenShare.Shared) Then
      Dim allRows = Me.Rows
      For Each R In allRows
        Dim s As String = R.Data
        ' Forces exactly RecordLen characters: with 5, "ab" becomes "ab   " and "abcdefg" becomes
        ' "abcde".
        s = s.PadRight(Me.RecordLen).Substring(0, Me.RecordLen)
        If IsOEM Then s = OemOf(s)
        Try
          ' No record number means records follow one another from the start of the file; True
          ' writes the string without a length prefix.
          FilePut(f, s, , True)
          Save = True
        Catch
          Save = False
          Exit For
        End Try
      Next
      ' Seek gives the 1-based position of the next byte, so 3 records of 10 leave it at 31 and 30
      ' bytes were written.
      Dim Written As Long = Seek(f) - 1
      FileClose(f)
      f = 0
      ' Records left behind from a longer earlier save are cut off.
      If Save OrElse allRows.Count = 0 Then
        ' Runs only after every record was written or when there were none, so a failed save
        ' leaves the old file tail in place.
        Using Stream As New IO.FileStream(LongName, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite)
          Stream.SetLength(Written)
        End Using
      End If
    End If
  End Function
  ''' <summary>
  ''' Writes one loaded row to record RandomRowIndex + 1, because FilePut numbers records from 1;
  ''' index 0 lands at byte offset 0.
  ''' </summary>
  Public Function Save(ByVal RandomRowIndex As Int32) As Boolean
    Dim s As String
    ' The rows are loaded first, as loading opens and closes the file itself.
    Me.Rows()
    ' Append makes Open use OpenMode.Random, which numbered FilePut needs.
    If Me.Open(OpenMode.Append, OpenAccess.Write, OpenShare.Shared) Then
      s = Rows.Item(RandomRowIndex).Data
      s = s.PadRight(Me.RecordLen).Substring(0, Me.RecordLen)
      If IsOEM Then s = OemOf(s)
      Try
        FilePut(f, s, RandomRowIndex + 1, True)
        Save = True
      Catch
        Save = False
      End Try
      FileClose(f)
      f = 0
    End If
  End Function
#End Region

#Region " Oem <-> Ansi "
  Public Function AnsiOf(ByVal OemField As String) As String
    ' The managed form of user32 OemToChar: the text read as code page 850.
    AnsiOf = OemField
    AnsiOf = cc.NorlaRix.Text.Encoding.AnsiOf(OemField)
  End Function
  ''' <summary>
  ''' Reverse of AnsiOf, applied by both Save overloads before writing when IsOEM is set.
  ''' </summary>
  Public Function OemOf(ByVal AnsiField As String) As String
    OemOf = AnsiField
    OemOf = cc.NorlaRix.Text.Encoding.OemOf(AnsiField)
  End Function
#End Region

#Region " TextFileRow "
  ''' <summary>
  ''' Holds one line or record as a single string; fields are cut out of it on each read, and each
  ''' field setter rebuilds the whole string.
  ''' </summary>
  Public Class TextFileRow
    Private mTextFile As TextFile, Source As String, mIndex As Int32
    Private mConvert As ConvertFields

    Friend Sub New(ByVal TextFile As TextFile, ByVal Data As String, ByVal Index As Int32)
      Me.mTextFile = TextFile
      Me.Source = Data
      Me.mIndex = Index
    End Sub

    Public ReadOnly Property Index As Int32
      Get
        Return Me.mIndex
      End Get
    End Property
    Public ReadOnly Property TextFile() As TextFile
      Get
        Return Me.mTextFile
      End Get
    End Property
    Public Property Data() As String
      Get
        Return Me.Source
      End Get
      Set(ByVal Value As String)
        Me.Source = Value
      End Set
    End Property
    ''' <summary>
    ''' Under VB string comparison, Nothing also equals "", so a row with no data counts as empty.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
      Get
        Return Me.Source = ""
      End Get
    End Property
    Public Sub Clear()
      Me.Source = ""
    End Sub

    ''' <summary>
    ''' CSV pieces are returned as split, with quotes kept, unlike Field; Sequential gives the whole
    ''' line as one field; other formats give one slice per FieldLenghts entry.
    ''' </summary>
    Public ReadOnly Property Fields As String()
      Get
        If IsEmpty Then
          Return {}
        Else
          Select Case Me.TextFile.FileFormat
            Case TextFileFormat.CSV
              Return Me.Source.Split(CChar(Me.TextFile.FieldSeparator))
            Case TextFileFormat.Sequential
              Return {Me.Source}
            Case Else
              Dim fieldCnt As Integer = Me.TextFile.FieldLenghts.Count
              ' A nonzero count converts to True here.
              If fieldCnt Then
                Dim fieldValues(fieldCnt - 1) As String
                For f As Integer = 0 To fieldCnt - 1
                  fieldValues(f) = RandomField(CType(f, Short), String.Empty)
                Next
                Return fieldValues
              Else
                Return {}
              End If
          End Select
        End If
      End Get
    End Property

    ''' <summary>
    ''' Sequential ignores FieldIndex and replaces the whole line; CSV hands the index to SetCsv as
    ''' a string, which converts it back.
    ''' </summary>
    Default Public Property Field(ByVal FieldIndex As Short) As String
      Get
        Return Field(FieldIndex, Nothing)
      End Get
      Set(ByVal Value As String)
        Select Case Me.TextFile.FileFormat
          Case TextFileFormat.CSV
            SetCsv(CStr(FieldIndex), Value)
          Case TextFileFormat.Random, TextFileFormat.FixedLenght
            SetRandom(FieldIndex, Value)
          Case TextFileFormat.Sequential
            Me.Source = Value
        End Select
      End Set
    End Property
    ''' <summary>
    ''' An empty row returns String.Empty rather than DefaultValue; Sequential returns the whole
    ''' line whatever the index.
    ''' </summary>
    Default Public ReadOnly Property Field(ByVal FieldIndex As Short, ByVal DefaultValue As String) As String
      Get
        If IsEmpty Then
          Return String.Empty
        End If
        Select Case Me.TextFile.FileFormat
          Case TextFileFormat.Random, TextFileFormat.FixedLenght
            Return RandomField(FieldIndex, DefaultValue)
          Case TextFileFormat.CSV
            Return CsvField(FieldIndex, DefaultValue)
          Case Else
            Return Me.Source
        End Select
      End Get
    End Property

    ''' <summary>
    ''' Stored as OLE Automation date number text with a dot, e.g. 2.5 for noon on 1 Jan 1900. A
    ''' zero, negative or non-numeric value reads back as the default Date.
    ''' </summary>
    Public Property DateField(ByVal FieldIndex As Short) As Date
      Get
        Dim s As String = Field(FieldIndex)
        If Val(s) > 0 Then
          Return Date.FromOADate(Val(s))
        Else
          Return CDate(Nothing)
        End If
      End Get
      Set(ByVal Value As Date)
        Field(FieldIndex) = Value.ToOADate.ToString(System.Globalization.CultureInfo.InvariantCulture)
      End Set
    End Property
    Public Property DayField(ByVal FieldIndex As Short) As TIME.Day
      Get
        Return New TIME.Day(DateField(FieldIndex))
      End Get
      Set(ByVal Value As TIME.Day)
        DateField(FieldIndex) = Value.Value
      End Set
    End Property

    ''' <summary>
    ''' Val reads only the leading number, so "12abc" gives 12.
    ''' </summary>
    Public Property IntegerField(ByVal FieldIndex As Short) As Integer
      Get
        Return CInt(Val(Field(FieldIndex)))
      End Get
      Set(ByVal Value As Integer)
        Field(FieldIndex) = Value.ToString
      End Set
    End Property
    ''' <summary>
    ''' Val accepts only a dot, so the culture's decimal separator is swapped first: under a comma
    ''' culture "3,5" is read as 3.5, and values are written with a dot.
    ''' </summary>
    Public Property DecimalField(ByVal FieldIndex As Short) As Double
      Get
        Return Val(Field(FieldIndex, String.Empty).Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, "."))
      End Get
      Set(ByVal Value As Double)
        Field(FieldIndex) = Value.ToString.Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")
      End Set
    End Property
    ''' <summary>
    ''' True for any nonzero number or, case-insensitively, one of the listed words; anything else
    ''' returns the function default False. The setter writes "-1" or "0".
    ''' </summary>
    Public Property BooleanField(ByVal FieldIndex As Short) As Boolean
      Get
        Dim s As String = Field(FieldIndex, String.Empty)
        If Val(s) <> 0 Then
          Return True
        ElseIf s.ToLower = "true" OrElse s.ToLower = "yes" OrElse s.ToLower = "ja" OrElse s.ToLower = "wahr" OrElse s.ToLower = "vero" Then
          Return True
        End If
      End Get
      Set(ByVal Value As Boolean)
        Field(FieldIndex) = CStr(CInt(Value))
      End Set
    End Property

#Region " CsvField( ) "
    ''' <summary>
    ''' Picks the FieldIndex-th piece of a plain split, so a separator inside quotes still splits.
    ''' It strips one pair of surrounding quotes or an =" " wrapper, so ="0042" becomes 0042. An
    ''' empty or missing piece gives DefaultValue.
    ''' </summary>
    Private Function CsvField(ByVal FieldIndex As Short, ByVal DefaultValue As String) As String
      Dim S As String = String.Empty
      Dim x As String() = Source.Split(CChar(Me.TextFile.FieldSeparator))
      If x.Length > FieldIndex Then S = x(FieldIndex)
      If S <> "" Then
        ' The length checks keep the substring steps in range; a bare =" is left as it is.
        If S.Length >= 2 AndAlso S.EndsWith("""") AndAlso
           (S.StartsWith("""") OrElse (S.StartsWith("=""") AndAlso S.Length >= 3)) Then
          If S.StartsWith("=") Then
            S = S.Substring(2)
            S = Microsoft.VisualBasic.Left(S, S.Length - 1)
          Else
            S = S.Substring(1)
            S = Microsoft.VisualBasic.Left(S, S.Length - 1)
          End If
        End If
      Else
        S = DefaultValue
      End If
      Return S
    End Function
#End Region
#Region " FieldSet( ) "
    ''' <summary>
    ''' Replaces or appends one piece without quoting it and pads the gap with empty pieces: "a;b"
    ''' with index 3 and "x" gives pieces a and b, then nothing at 2, then x, so "a;b;;x".
    ''' </summary>
    Private Sub SetCsv(ByVal FieldIndex As String, ByVal Value As String)
      Dim x As String() = Source.Split(CChar(Me.TextFile.FieldSeparator))
      If x.Length > FieldIndex Then x(FieldIndex) = Value
      Source = ""
      Dim llen As Integer = x.Length, upper = CInt(FieldIndex)
      If llen > FieldIndex Then upper = llen - 1
      For I = 0 To upper
        If I < llen Then
          Source &= x(I)
        ElseIf I = FieldIndex Then
          Source &= Value
        End If
        If I < upper Then Source &= Me.TextFile.FieldSeparator
      Next
    End Sub
#End Region

#Region " RandomField( ) "
    ''' <summary>
    ''' A slice shorter than the field at the end of the line is padded to the field length: lengths
    ''' 3 and 5 on "abcde" give field 1 as "de   ". A start past the end, or an index beyond
    ''' FieldLenghts, gives "".
    ''' </summary>
    Private Function RandomField(ByVal FieldIndex As Short, ByVal DefaultValue As String) As String
      Dim Len As Integer
      Dim StartPos As Integer = StartPosOf(FieldIndex, Len)
      If FieldIndex >= Me.TextFile.FieldLenghts.Count Then
        Return String.Empty
      Else
        If Source.Length >= StartPos + Len Then
          Return Source.Substring(StartPos, Len)
        Else
          If Source.Length > StartPos Then
            Return Source.Substring(StartPos).PadRight(Len)
          Else
            Return String.Empty
          End If
        End If
      End If
    End Function
#End Region
#Region " RandomSet( ) "
    ''' <summary>
    ''' Pads the line up to the field start and fits the value to the field length: lengths 3 and 5
    ''' on "ab", setting field 1 to "xyz", gives "ab xyz  ". Indexes beyond FieldLenghts leave the
    ''' line as it is.
    ''' </summary>
    Private Sub SetRandom(ByVal FieldIndex As Int32, ByVal Value As String)
      Dim FieldLen As Integer
      Dim StartPos As Integer = StartPosOf(FieldIndex, FieldLen)
      If FieldIndex < Me.TextFile.FieldLenghts.Count Then
        Dim A1 As String = Source.PadRight(StartPos).Substring(0, StartPos)
        Dim aF As String = Value.PadRight(FieldLen).Substring(0, FieldLen)
        Dim A2 As String = String.Empty
        If Source.Length > StartPos + FieldLen Then
          A2 = Source.Substring(StartPos + FieldLen)
        End If
        Source = A1 & aF & A2
      End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns the sum of the lengths before FieldIndex and leaves FieldLen at that field's length,
    ''' since the loop variable is the ByRef parameter: lengths 3, 5 and 2 with index 2 give start 8
    ''' and length 2.
    ''' </summary>
    Private Function StartPosOf(ByVal FieldIndex As Int32, ByRef FieldLen As Integer) As Integer
      Dim StartPos As Integer, iCnt As Integer
      For Each FieldLen In Me.TextFile.FieldLenghts
        If FieldIndex <= iCnt Then Exit For
        StartPos += FieldLen : iCnt += 1
      Next
      Return StartPos
    End Function

    ''' <summary>
    ''' Only Random rows are written one by one; for other formats this does nothing and
    ''' TextFile.Save() must be used.
    ''' </summary>
    Public Sub Save()
      If Me.TextFile.FileFormat = TextFileFormat.Random Then
        Me.TextFile.Save(Index)
      End If
    End Sub

    ''' <summary>
    ''' Created once per row and reused.
    ''' </summary>
    Public ReadOnly Property Convert As ConvertFields
      Get
        If mConvert Is Nothing Then
          mConvert = New ConvertFields(Me)
        End If
        Return mConvert
      End Get
    End Property

#Region " Convert to Fields( ) "
    ''' <summary>
    ''' Reads and writes binary values through the row's default Field property, so each field's
    ''' length in FieldLenghts must match the byte size: 8 for Double and dates, 4 for Int32, Single
    ''' and OADateField, 2 for Short and Boolean.
    ''' </summary>
    Public Class ConvertFields
      Private Row As TextFileRow
      Public Sub New(ByVal Row As TextFileRow)
        With Me
          .Row = Row
        End With
      End Sub

      Default Public Property DateField(ByVal FieldIndex As Short) As DateTime
        Get
          Return Converter.CVDate((Row(FieldIndex)))
        End Get
        Set(ByVal Value As DateTime)
          Row(FieldIndex) = Converter.MKDate(Value.ToOADate)
        End Set
      End Property
      Public Property OADateField(ByVal FieldIndex As Short) As Date
        Get
          ' The day number is stored as 4-byte Int32 text; 0 reads back as the default Date.
          Dim iDate As Integer = Converter.CVL((Row(FieldIndex)))
          If iDate = 0 Then Return CDate(Nothing)
          Return Date.FromOADate(iDate)
        End Get
        Set(ByVal Value As Date)
          ' Value.Date drops the time of day before the day number is stored.
          Row(FieldIndex) = Converter.MKL(Value.Date.ToOADate)
        End Set
      End Property
      Public Property DayField(ByVal FieldIndex As Short) As TIME.Day
        Get
          Return New TIME.Day(DateField(FieldIndex))
        End Get
        Set(ByVal Value As TIME.Day)
          DateField(FieldIndex) = Value.Value
        End Set
      End Property
      Public Property ShortField(ByVal FieldIndex As Short) As Short
        Get
          Return Converter.CVI((Row(FieldIndex)))
        End Get
        Set(ByVal Value As Short)
          Row(FieldIndex) = Converter.MKI(Value)
        End Set
      End Property
      Public Property IntegerField(ByVal FieldIndex As Short) As Int32
        Get
          Return Converter.CVL((Row(FieldIndex)))
        End Get
        Set(ByVal Value As Int32)
          Row(FieldIndex) = Converter.MKL(Value)
        End Set
      End Property
      Public Property SingleField(ByVal FieldIndex As Short) As Single
        Get
          Return Converter.CVS((Me.Row(FieldIndex)))
        End Get
        Set(ByVal Value As Single)
          Row(FieldIndex) = Converter.MKS(Value)
        End Set
      End Property
      Public Property DoubleField(ByVal FieldIndex As Short) As Double
        Get
          Return Converter.CVD((Row(FieldIndex)))
        End Get
        Set(ByVal Value As Double)
          Row(FieldIndex) = Converter.MKD(Value)
        End Set
      End Property
      Public Property BooleanField(ByVal FieldIndex As Short) As Boolean
        Get
          ' Stored as a 2-byte Short; CShort(True) writes -1.
          Return (ShortField(FieldIndex) <> 0)
        End Get
        Set(ByVal Value As Boolean)
          ShortField(FieldIndex) = CShort(Value)
        End Set
      End Property
    End Class
#End Region
  End Class
#End Region

#Region " TextFileConverter "
  ''' <summary>
  ''' Each MK function stores a value's BitConverter bytes as text through the library; each CV
  ''' function reverses this after checking the length, returning NaN for the floating types and
  ''' MinValue for the integer types when it does not match.
  ''' </summary>
  Public Class Converter

    Private Declare Ansi Sub CopyMemoryMKD Lib "Kernel32" Alias "RtlMoveMemory" (ByVal hDest As String, ByRef hSource As Double, ByVal iBytes As Int32)

    Private Declare Ansi Sub CopyMemoryCVD Lib "Kernel32" Alias "RtlMoveMemory" (ByRef hDest As Double, ByVal hSource As String, ByVal iBytes As Int32)

    Private Declare Ansi Sub CopyMemoryMKS Lib "Kernel32" Alias "RtlMoveMemory" (ByVal hDest As String, ByRef hSource As Single, ByVal iBytes As Int32)

    Private Declare Ansi Sub CopyMemoryCVS Lib "Kernel32" Alias "RtlMoveMemory" (ByRef hDest As Single, ByVal hSource As String, ByVal iBytes As Int32)

    Private Declare Ansi Sub CopyMemoryMKL Lib "Kernel32" Alias "RtlMoveMemory" (ByVal hDest As String, ByRef hSource As Int32, ByVal iBytes As Int32)

    Private Declare Ansi Sub CopyMemoryCVL Lib "Kernel32" Alias "RtlMoveMemory" (ByRef hDest As Int32, ByVal hSource As String, ByVal iBytes As Int32)

    Private Declare Ansi Sub CopyMemoryMKI Lib "Kernel32" Alias "RtlMoveMemory" (ByVal hDest As String, ByRef hSource As Int16, ByVal iBytes As Int32)

    Private Declare Ansi Sub CopyMemoryCVI Lib "Kernel32" Alias "RtlMoveMemory" (ByRef hDest As Int16, ByVal hSource As String, ByVal iBytes As Int32)

    Private Declare Ansi Sub CopyMemoryMKDt Lib "Kernel32" Alias "RtlMoveMemory" (ByVal hDest As String, ByRef hSource As Double, ByVal iBytes As Int32)

    Private Declare Ansi Sub CopyMemoryCVDt Lib "Kernel32" Alias "RtlMoveMemory" (ByRef hDest As Double, ByVal hSource As String, ByVal iBytes As Int32)

    ''' <summary>
    ''' Pairs with CVD, which accepts only 8-character input.
    ''' </summary>
    Public Shared Function MKD(ByRef Value As Double) As String
      ' The bytes of the value as ANSI characters, as kernel32 RtlMoveMemory copied them.
      MKD = Space(8)
      MKD = cc.NorlaRix.Text.Encoding.BytesToText(BitConverter.GetBytes(Value))
    End Function
    Public Shared Function CVD(ByRef Argument As String) As Double
      Dim x As Double = 0
      If Len(Argument) <> 8 Then
        CVD = Double.NaN
      Else
        x = BitConverter.ToDouble(cc.NorlaRix.Text.Encoding.TextToBytes(Argument), 0)
        CVD = x
      End If
    End Function

    Public Shared Function MKS(ByRef Value As Single) As String
      MKS = Space(4)
      MKS = cc.NorlaRix.Text.Encoding.BytesToText(BitConverter.GetBytes(Value))
    End Function
    Public Shared Function CVS(ByRef Argument As String) As Single
      Dim x As Single = 0
      If Len(Argument) <> 4 Then
        CVS = Single.NaN
      Else
        x = BitConverter.ToSingle(cc.NorlaRix.Text.Encoding.TextToBytes(Argument), 0)
        CVS = x
      End If
    End Function

    Public Shared Function MKL(ByRef Value As Int32) As String
      MKL = Space(4)
      MKL = cc.NorlaRix.Text.Encoding.BytesToText(BitConverter.GetBytes(Value))
    End Function
    ''' <summary>
    ''' Returns Long, so the Long.MinValue result for a wrong length cannot match any real Int32
    ''' value.
    ''' </summary>
    Public Shared Function CVL(ByRef Argument As String) As Long
      Dim x As Int32 = 0
      If Len(Argument) <> 4 Then
        CVL = Long.MinValue
      Else
        x = BitConverter.ToInt32(cc.NorlaRix.Text.Encoding.TextToBytes(Argument), 0)
        CVL = x
      End If
    End Function

    Public Shared Function MKI(ByRef Value As Int16) As String
      MKI = Space(2)
      MKI = cc.NorlaRix.Text.Encoding.BytesToText(BitConverter.GetBytes(Value))
    End Function
    ''' <summary>
    ''' Returns Integer, so Integer.MinValue for a wrong length lies outside every Int16 value.
    ''' </summary>
    Public Shared Function CVI(ByRef Argument As String) As Integer
      Dim x As Int16 = 0
      If Len(Argument) <> 2 Then
        CVI = Integer.MinValue
      Else
        x = BitConverter.ToInt16(cc.NorlaRix.Text.Encoding.TextToBytes(Argument), 0)
        CVI = x
      End If
    End Function

    Public Shared Function MKDate(ByRef Value As Double) As String
      MKDate = Space(8)
      MKDate = cc.NorlaRix.Text.Encoding.BytesToText(BitConverter.GetBytes(Value))
    End Function
    Public Shared Function CVDate(ByRef Argument As String) As Date
      Dim x As Double = 0
      x = BitConverter.ToDouble(cc.NorlaRix.Text.Encoding.TextToBytes(Argument), 0)
      CVDate = Date.FromOADate(x)
    End Function

  End Class
#End Region

End Class
End Namespace
