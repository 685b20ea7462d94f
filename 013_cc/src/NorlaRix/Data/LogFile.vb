' Appends lines to a text file in one of three layouts: plain text, a fixed-width first column
' followed by a tab, or that column plus timing columns. Each write opens, appends and closes the
' file through WriteAllText, so no handle stays open between calls. The size is checked on Init,
' on every 30th write and whenever MaxFileSizeKB is set. A file over the limit is deleted, and the
' next write starts a new one. Write errors are caught and dropped, and Enabled set to False skips
' all writing.
Option Compare Text
Imports cc.NorlaRix.Tool
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO
Imports System.io
Namespace NorlaRix.Data
''' <summary>
''' Loggt ASCII-Text in .txt File
''' </summary>
''' <remarks></remarks>
Public Class LogFile
    Inherits TextFile
    Public Enum LogFileTypes
        LogText = 0
        LogFixedWideText = 1
        LogTime = 2
    End Enum
    Public Enabled As Boolean = True
    Private LogFileType As LogFileTypes
    Private WriteCount As Integer
    ''' <summary>
    ''' The limit is in KB and defaults to 4096. A value of zero or less turns the size check off.
    ''' </summary>
    Private mMaxFileSizeKB As Integer = 4096
    Public FirstColPadLength As Short = 64

    Public Sub New(File As File)
        MyBase.New(File.LongName)
        LogFileType = LogFileTypes.LogText
        Init()
    End Sub

    Public Sub New(FileName As String)
        MyBase.New(FileName)
        LogFileType = LogFileTypes.LogText
        Init()
    End Sub
    Public Sub New(File As File, LogFileType As LogFileTypes)
        MyBase.New(File.LongName)
        Me.LogFileType = LogFileType
        Init()
    End Sub
    Public Sub New(FileName As String, LogFileType As LogFileTypes)
        MyBase.New(FileName)
        Me.LogFileType = LogFileType
        Init()
    End Sub
    ''' <summary>
    ''' Deletes the file and resets the timer state, so the next timing line measures from zero
    ''' again. In LogTime mode, Init then writes a new Start line.
    ''' </summary>
    Public Sub CreateLogFile()
        Delete()
        lTime = Nothing : LastHundredths = 0
        Init()
    End Sub
    Public Sub CloseLogFile()
        Log("End Logging", Now.ToString)
    End Sub
    Private Sub Init()
        If LogFileType = LogFileTypes.LogTime Then Log("Start", Now.ToString)
        checkfile()
    End Sub
    Public Sub Log(Text As String, Value As String)
        ' An empty Value writes only the text. Otherwise a colon is added unless the text already
        ' ends with one: Log("Count", "5") and Log("Count:", "5") both write "Count:", two spaces,
        ' a tab, then "5".
        If Value = "" Then
            Log(Text)
        ElseIf Not Text.Trim.EndsWith(":") Then
            Log(Text & ":  " & vbTab & Value)
        Else
            Log(Text & "  " & vbTab & Value)
        End If
    End Sub

    Public Sub Log(Text As String)
        Try

            If Me.Enabled Then
                Text = PadText(Text)
                If LogFileType = LogFileTypes.LogTime Then Text += Times()
                ' The True argument appends, and the file is created if it does not exist.
                My.Computer.FileSystem.WriteAllText(LongName, Text & vbCrLf, True)
                WriteCount += 1
                ' The size check runs only on every 30th write, so the file can grow past the
                ' limit by up to 29 lines before it is deleted.
                If WriteCount Mod 30 = 0 Then checkfile()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Log(Text As String, Value As String, AddLine As Boolean)
        Log(Text, Value)
        If AddLine Then NewLine()
    End Sub
    Public Sub NewLine()
        Try
            If Me.Enabled Then
                My.Computer.FileSystem.WriteAllText(LongName, vbCrLf, True)
            End If
        Catch ex As Exception
        End Try

    End Sub
    Public Sub NewLines(Count As Integer)
        For i = 1 To Count
            NewLine()
        Next
    End Sub
    Public Property MaxFileSizeKB As Integer
        Get
            Return mMaxFileSizeKB
        End Get
        Set(value As Integer)
            mMaxFileSizeKB = value
            checkfile()
        End Set
    End Property

    Private Sub checkfile()
        ' Length is divided by 1024 as a byte count. For example, 4,200,000 bytes gives about
        ' 4101.6, which is over the default 4096, so the file is deleted.
        If (Length / 1024) > MaxFileSizeKB AndAlso MaxFileSizeKB > 0 Then Delete()
    End Sub

    Private Function PadText(Text As String) As String
        If LogFileType = LogFileTypes.LogText Then Return Text
        ' The text is padded or cut to exactly FirstColPadLength characters. With the default of
        ' 64, "Name" gets 60 trailing spaces, and an 80-character text loses its last 16.
        Text = Text.PadRight(FirstColPadLength)
        If Text.Length > FirstColPadLength Then Text = Text.Substring(0, FirstColPadLength)
        Return Text & vbTab
    End Function
    Private lTime As Date
    Private LastHundredths As Integer
    Private Function Times() As String
        ' An unset Date equals Nothing, so the first timed line sets the start point.
        If lTime.Equals(Nothing) Then lTime = Now
        ' The result holds three columns, each 12 wide: hundredths since the previous timed line,
        ' seconds since the start, and the clock time. For example, a call 1.5 s after the start,
        ' with the previous call at 0, gives 150 and 1.5.
        Dim Hundredths As Integer = CInt(((Now - lTime).TotalSeconds * 100))
        Dim x As String = (Hundredths - LastHundredths).ToString.PadLeft(12) & ((Hundredths / 100).ToString.PadLeft(12)) & Now.ToShortTimeString.PadLeft(12)
        LastHundredths = Hundredths
        Return x
    End Function


End Class
End Namespace
