' Loads a delimited text file into a cached list of CsvRow objects, lets callers add rows, and
' writes the list back. Rows reads the whole file through ReadRows on first use and keeps the list
' in mRows. Save writes only that list, so a file whose rows were never requested is left alone.
' Rows the class adds to its list come from NewRow, which raises BeforeNewCsvRow. ReadStream
' instead hands each line to AfterReadLine handlers and does not fill Rows. Both readers and Save
' show any caught error and keep it in LastEx instead of throwing.
Imports System.IO
Imports System.Text
Imports cc.NorlaRix
Imports cc.NorlaRix.Execution

Namespace NorlaRix.Data
Public Class CsvFile
  Inherits Data.File

  ''' <summary>
  ''' When True, ReadRows passes each line through AnsiOf after reading and Save passes each row
  ''' through OemOf before writing; ReadStream ignores it.
  ''' </summary>
  Public IsOEM As Boolean = False
  Public LastEx As Exception
  ''' <summary>
  ''' CsvRow.Add writes the whole string between fields, but CsvRow splits lines on CChar of it,
  ''' which is only its first character, so only single-character separators read back as written.
  ''' </summary>
  Public Separator As String = ";"
  ''' <summary>
  ''' Copied into each CsvRow when the row is constructed, so changing it later affects only rows
  ''' created afterwards.
  ''' </summary>
  Public IsXLTarget As Boolean = True

  Private mRows As CsvRows

  Private Declare Ansi Function OemToAnsi Lib "user32" Alias "OemToCharA" (ByVal lpOemStr As String, ByVal lpAnsiStr As String) As Integer
  Private Declare Ansi Function AnsiToOem Lib "user32" Alias "CharToOemA" (ByVal lpAnsiStr As String, ByVal lpOemStr As String) As Integer


  Sub New(File As File)
    MyBase.New(File.LongName)
  End Sub
  Sub New(FileName As String)
    MyBase.New(FileName)
  End Sub

  ''' <summary>
  ''' A handler may set e.CsvRow to supply its own row, which is returned as is. If it sets
  ''' e.Cancel, the function ends without a Return and yields Nothing.
  ''' </summary>
  Public Function NewRow() As CsvRow
    Dim e As New CsvRowBeforeEventArgs(Me)
    RaiseEvent BeforeNewCsvRow(Me, e)
    If Not e.Cancel Then
      If e.CsvRow Is Nothing Then
        e.CsvRow = New CsvRow(Me)
      End If
      Return e.CsvRow
    End If
  End Function

  Public Function AddNewRow() As CsvRow
    ' Rows loads the file on first use, so the new row lands after the rows already in the file.
    ' Whatever NewRow returned is added, including Nothing after a cancel.
    AddNewRow = NewRow()
    Rows.Add(AddNewRow)
  End Function
  Public Function AddNewRow(FieldsCount As Integer) As CsvRow
    AddNewRow = NewRow()
    Rows.Add(AddNewRow)
    AddNewRow.AddFields(FieldsCount)
  End Function

  Public Sub AddNewRows(Count As Integer)
    For n As Integer = 1 To Count
      Rows.Add(NewRow())
    Next
  End Sub

  Public Function AddRow(Data As String) As CsvRow
    AddRow = NewRow()
    AddRow.Data = Data
    Rows.Add(AddRow)
  End Function

  ''' <summary>
  ''' The first call only triggers the lazy load. Later calls empty the cached list in place and
  ''' reread the file, so references already held to the list see the new rows.
  ''' </summary>
  Public Sub RefreshRows()
    If mRows Is Nothing Then
      mRows = Rows()
    Else
      mRows.Clear()
      ReadRows()
    End If
  End Sub
  Public Function Rows() As CsvRows
    If mRows Is Nothing Then
      ' mRows is assigned before ReadRows runs because ReadRows adds to mRows directly. A
      ' BeforeNewCsvRow handler that calls Rows during the read then gets the partly filled list
      ' instead of starting a second read.
      mRows = New CsvRows
      ReadRows()
    End If
    Rows = mRows
  End Function

  Public Sub DoCanNotSave()
    cc.[Do].Msg([To].Language("Die Datei kann nicht gespeichert werden", _
                       "Impossibile salvare il file", _
                       "Unable to save the file"), _
                       LongName)
  End Sub

  Public Sub ReadStream()
    If Exists Then
      Try
        Dim TotalBytes As Integer = Length
        Dim BytesLoadedFromLines As Integer
        Dim LinesCount As Integer

        Dim e As New CsvFileReadLineBeforeEventArgs(Me)
        ' One event-args object is reused for every line. A handler ends the read by setting
        ' e.Cancel.
        Using sr As New StreamReader(LongName, Encoding)
          Do
            e.mLine = sr.ReadLine
            If Not e.mLine Is Nothing Then
              ' --------------------------------------------------------------------------------
              If mProgression IsNot Nothing Then
                ' ................................................................................
                ' Setzen der allgemeinen Daten:
                LinesCount += 1
                ' Total lines are estimated from the average characters per line so far. With
                ' Length 10000 and 4 lines totalling 200 characters, the average is 50, the
                ' estimate is 200 lines and one percent is 2, so DoState runs every second line.
                BytesLoadedFromLines = BytesLoadedFromLines + e.mLine.Length
                Dim AvgBytesPerLine As Integer = CInt(BytesLoadedFromLines / LinesCount)
                If AvgBytesPerLine = 0 Then AvgBytesPerLine = 1
                Dim ReadedLinesTotal As Integer = CInt(TotalBytes / AvgBytesPerLine)
                Dim OnePercentLines As Integer = CInt(ReadedLinesTotal / 100)
                If OnePercentLines = 0 Then OnePercentLines = 1
                If LinesCount Mod OnePercentLines = 0 Then
                  mProgression.DoState(LinesCount, ReadedLinesTotal)
                  If mProgression.IsBreak Then
                    Exit Do
                  End If
                End If
                ' ................................................................................
              End If
              ' --------------------------------------------------------------------------------

              e.mCsvRow = Nothing
              ' mCsvRow was reset just above, so the CsvRow property builds a fresh row from this
              ' line when a handler asks for it.
              RaiseEvent AfterReadLine(Me, e)
            End If
          Loop While Not e.mLine Is Nothing AndAlso Not e.Cancel

        End Using
      Catch ex As Exception
        ' ------------------------------------------------------------------------------------------
        cc.[Do].Msg("CsvFile.ReadStream", ex)
        LastEx = ex
      End Try
    End If
  End Sub

  Public Event AfterReadLine(sender As Object,
                             e As CsvFileReadLineBeforeEventArgs)

  ' Gets the rows via ReadAllText
  Private Sub ReadRows()
    If Exists Then
      Try
        Dim ReadEncoding As Encoding = Me.mEncoding
        If ReadEncoding Is Nothing Then ReadEncoding = GetEncoding()
        Dim i As String = My.Computer.FileSystem.ReadAllText(LongName, ReadEncoding)
        ' CRLF and lone LF become CR so that a single split covers all three line-break styles.
        ' Text ending with a line break leaves a final empty string, and so a trailing empty row.
        Dim rs As String() = i.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Split(vbCr)
        ' --------------------------------------------------------------------------------
        Dim Prog As New ProgressStateBeforeEventArgs(rs.Length)
        ' ********************************************************************************
        For Each lctTxtLine As String In rs
          ' ----------------------------------------
          If mProgression IsNot Nothing Then
            ' Progress work runs only while mProgression is set. A False result stops reading and
            ' keeps the rows read so far.
            If Not mProgression.DoState() Then Exit For
          End If
          ' ----------------------------------------
          If lctTxtLine.IndexOf(vbLf) >= 0 Then lctTxtLine = lctTxtLine.Replace(vbLf, String.Empty)
          If lctTxtLine.IndexOf(vbCr) >= 0 Then lctTxtLine = lctTxtLine.Replace(vbCr, String.Empty)
          If IsOEM Then lctTxtLine = AnsiOf(lctTxtLine)
          ' ----------------------------------------
          Dim lctNewDataRecord As CsvRow = NewRow()
          lctNewDataRecord.Data = lctTxtLine
          mRows.Add(lctNewDataRecord)
        Next
        ' --------------------------------------------------------------------------------
        If Not Prog.IsBreak Then
          Prog.SetData(Prog.Value, Prog.Value)
          RaiseEvent WhileReadingRows(Me, Prog)
        End If
        ' --------------------------------------------------------------------------------
      Catch ex As Exception
        ' ------------------------------------------------------------------------------------------
        cc.[Do].Msg("CsvFile.GetRows", ex)
        LastEx = ex
      End Try
    End If
  End Sub


  Class CsvFileReadLineEventArgs
    Inherits EventArgs

    ReadOnly CsvFile As CsvFile
    Friend Sub New(CsvFile As CsvFile)
      Me.CsvFile = CsvFile
    End Sub
    Friend mLine As String
    ReadOnly Property Line As String
      Get
        Return mLine
      End Get
    End Property
    Friend mCsvRow As CsvRow
    ReadOnly Property CsvRow As CsvRow
      Get
        If mCsvRow Is Nothing Then
          mCsvRow = New CsvRow(CsvFile)
          mCsvRow.Data = mLine
        End If
        Return mCsvRow
      End Get
    End Property
  End Class
  Class CsvFileReadLineBeforeEventArgs
    Inherits CsvFileReadLineEventArgs

    Public Cancel As Boolean

    Friend Sub New(CsvFile As CsvFile)
      MyBase.New(CsvFile)
    End Sub

  End Class

  Public Function Save() As Boolean
    If mRows Is Nothing Then
      Return True
    End If
    Try
      Dim Writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(LongName, False, Encoding)
      For Each cRow As CsvRow In Rows()
        Dim Data As String = cRow.Data
        If IsOEM Then Data = OemOf(Data)
        Writer.WriteLine(Data)
        ' Save becomes True only once a row is written, so an empty row list truncates the file
        ' and returns False.
        Save = True
      Next
      Writer.Flush()
      Writer.Close()
    Catch ex As Exception
      ' ------------------------------------------------------------------------------------------
      cc.[Do].Msg("CsvFile.Save", ex)
      LastEx = ex
      Return False
    End Try
  End Function

  Public Function AnsiOf(OemField As String) As String
    Dim e As String = OemField
    e = cc.NorlaRix.Text.Encoding.AnsiOf(OemField)
    AnsiOf = e
  End Function

  Public Function OemOf(AnsiField As String) As String
    Dim e As String = AnsiField
    e = cc.NorlaRix.Text.Encoding.OemOf(AnsiField)
    OemOf = e
  End Function


  Public Shared Function GetAnsiOf(OemField As String) As String
    Dim e As String = OemField
    e = cc.NorlaRix.Text.Encoding.AnsiOf(OemField)
    GetAnsiOf = e
  End Function

  Public Shared Function GetOemOf(AnsiField As String) As String
    Dim e As String = AnsiField
    e = cc.NorlaRix.Text.Encoding.OemOf(AnsiField)
    GetOemOf = e
  End Function


  Public Event BeforeNewCsvRow(sender As Object,
                               e As CsvRowBeforeEventArgs)
  Public Event AfterNewCsvRow(sender As Object,
                              e As CsvRowEventArgs)
  Public Event WhileReadingRows(sender As Object,
                                e As ProgressStateBeforeEventArgs)

  ''' <summary>
  ''' Stays Nothing until Progression is read or set. Reading the property is therefore enough to
  ''' turn on progress reporting in both readers, and setting it to Nothing turns it off.
  ''' </summary>
  Dim mProgression As Progression
  ' Progress Monitor 
  Public Property Progression As Progression
    Get
      If mProgression Is Nothing Then mProgression = New Progression
      Return mProgression
    End Get
    Set(value As Progression)
      mProgression = value
    End Set
  End Property


End Class
End Namespace
