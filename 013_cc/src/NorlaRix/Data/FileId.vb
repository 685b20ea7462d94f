' Handles file names with a backslash delimiter, splitting Name at its last dot into ShortName and
' Ext through temporary dot-delimited DataPath objects. ShortName, Ext and NamePart edits all end
' in the Name setter, so the directory part is kept. Reading LongName or Dir on a name without a
' path prefixes the current directory to the stored name, so the first such read changes the
' object.
Option Compare Text
Imports cc.NorlaRix.Data, System.IO

Namespace NorlaRix.Data
    Public Class FileId : Inherits DataPath

#Region " Constructors "

        Public Sub New(ByVal FileName As String)
            ' Blanks and every double quote are removed, so a quoted "C:/a/b.txt" becomes
            ' C:\a\b.txt through the slash-normalising constructor.
            MyBase.New(FileName.Trim.Replace("""", String.Empty), "\"c, True)
        End Sub

#End Region

#Region " Properties "

#Region "Path and Name related "

        ''' <summary>
        ''' Overloads shadows the base property, so code holding a DataPath reference gets the base
        ''' getter without the Dir side effect.
        ''' </summary>
        Public Overloads Property LongName() As String
            Get
                If Not HasPath Then
                    ' The value is discarded; the read matters because Dir prefixes the current
                    ' directory to a path-less name.
                    Dim s As Dir = Me.Dir
                End If
                Return MyBase.LongName
            End Get
            Set(ByVal Value As String)
                MyBase.LongName = Value
            End Set
        End Property

        Public Property ShortName() As String
            Get
                ' "a.b.txt" gives "a.b", ".txt" gives an empty string, and a name with no dot is
                ' returned whole.
                If Name.IndexOf(".") >= 0 Then
                    Dim tmp As DataPath = New DataPath(Name)
                    Return tmp.Path
                Else
                    Return Name
                End If
            End Get
            Set(ByVal Value As String)
                ' Keeps the extension: "old.txt" renamed with "new" becomes "new.txt".
                Dim s As String = Name
                Dim k As Int16 = s.LastIndexOf(".")
                If k < 0 Then
                    s = Value
                Else
                    Dim t As String = s.Substring(k)
                    s = Value & t
                End If
                Me.Name = s
            End Set
        End Property

        Default Public Property NamePart(ByVal Nth As Int16, ByVal Delimiter As Char) As String
            Get
                Dim DataPath As DataPath =
                If(Name.IndexOf(Delimiter) > ShortName.Length, New DataPath(Name, Delimiter), New DataPath(ShortName, Delimiter))
                If DataPath.Elements.Length >= Nth + 1 Then
                    Return DataPath.Elements(Nth)
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                ' Always splits ShortName; an Nth past the end grows the array, and the added
                ' Nothing elements join as empty parts.
                Dim tmp As DataPath = New DataPath(ShortName, Delimiter)
                Dim SubNames As String() = tmp.Elements
                'Verify input
                If SubNames.Length < Nth + 1 Then
                    ReDim Preserve SubNames(Nth)
                End If
                'Make it
                SubNames(Nth) = Value
                Dim toRet As String = String.Empty
                For i As Int16 = 0 To SubNames.Length - 1
                    If i < SubNames.Length - 1 Then
                        ' The delimiter is left out before the part being set when it is empty, so
                        ' "a_b_c" with part 1 set to "" becomes "a_c".
                        If Not (SubNames(i + 1) = "" And i + 1 = Nth) Then _
                            toRet &= SubNames(i) & Delimiter Else toRet &= SubNames(i)
                    Else
                        toRet &= SubNames(i)
                    End If
                Next
                ' Clearing part 0 of "a_b" yields "_b"; the leading delimiter is removed here.
                If toRet > "" Then _
                If toRet.StartsWith(Delimiter) And toRet.Length > 1 Then toRet = toRet.Substring(1)
                ShortName = toRet
            End Set
        End Property

        Public Sub IncrName(ByVal IsShortName As Boolean)
            Dim sName As String
            If IsShortName Then
                sName = ShortName
            Else
                sName = Name
            End If
            Dim Seq As Integer
            Dim HasSeq As Boolean = False
            ' A counter needs "(", at least one character and ")", and must read back unchanged as
            ' a number: "report(3)" becomes "report(4)", "report" becomes "report(1)",
            ' "report(03)" becomes "report(03)(1)". On the full name "a.txt" gives "a.txt(1)".
            Dim k As Integer = sName.LastIndexOf("(")
            If k >= 0 AndAlso k + 2 <= sName.Length Then
                Dim j As Integer = sName.IndexOf(")", k + 2)
                If j > 0 Then
                    Dim number As String = sName.Substring(k + 1, j - k - 1)
                    If IsNumeric(number) Then
                        If Val(number).ToString = number Then
                            Seq = CInt(Val(number))
                            HasSeq = True
                            sName = sName.Substring(0, k + 1) & "?" & sName.Substring(j)
                        End If
                    End If
                End If
            End If
            If Not HasSeq Then sName = sName & "(?)"
            Seq += 1
            Dim newName As String = sName.Replace("?", Seq.ToString)
            If IsShortName Then
                ShortName = newName
            Else
                Name = newName
            End If
        End Sub
#End Region

#Region " Extension Related "

        ''' <summary>
        ''' Gets the Extension of the FileName
        ''' </summary>
        ''' <value>Set value including the dot(.) or not</value>
        ''' <returns>Without dot</returns>
        Public Property Ext() As String
            Get
                ' The text after the last dot: "a.b.txt" gives "txt".
                If Name.IndexOf(".") >= 0 Then
                    Dim tmp As DataPath = New DataPath(Name)
                    Return tmp.Name
                Else
                    Return String.Empty
                End If
            End Get
            Set(ByVal Value As String)
                ' Adds a missing dot; an existing extension is replaced via ShortName, otherwise
                ' the value is appended, so an empty value turns "a.txt" into "a".
                If Value > "" And Not Value.StartsWith(".") Then Value = "." & Value
                Dim s As String = Name
                Dim k As Int16 = s.LastIndexOf(".")
                If k < 0 Then
                    s &= Value
                Else
                    s = ShortName & Value
                End If
                Me.Name = s
            End Set
        End Property

        Public ReadOnly Property IsExt(ByVal Ext As String) As Boolean
            Get
                ' Accepts ".txt", "*.txt" or "txt", all ignoring case; only the dotted form checks
                ' the end of the name, so ".tar.gz" can match.
                If Ext.StartsWith(".") Then
                    Return Name.EndsWith(Ext, StringComparison.InvariantCultureIgnoreCase)
                ElseIf Ext.StartsWith("*.") Then
                    Ext = Ext.Substring(2)
                End If
                Return (Me.Ext.ToLower = Ext.ToLower)
            End Get
        End Property

#End Region

        Public Property AliasName() As String
        Public Property Description() As String

#End Region

#Region " Methods "

        Public Overloads Sub CleanFileName()
            Me.Name = CleanFileName(Name)
        End Sub

        Public Overloads Shared Function CleanFileName(ByVal FileName As String) As String
            Return CleanFileName(FileName, " ")
        End Function

        Public Overloads Shared Function CleanFileName(ByVal FileName As String, ByVal ReplacementChar As String) As String
            Dim sName As String = FileName
            If sName = String.Empty Then Return String.Empty
            ' An empty replacement falls back to a space; quotes, tabs, line feeds and carriage
            ' returns are deleted instead.
            If ReplacementChar = String.Empty Then ReplacementChar = " "
            sName = Replace(sName, "/", ReplacementChar)
            sName = Replace(sName, "\", ReplacementChar)
            sName = Replace(sName, ":", ReplacementChar)
            sName = Replace(sName, "*", ReplacementChar)
            sName = Replace(sName, "?", ReplacementChar)
            sName = Replace(sName, "<", ReplacementChar)
            sName = Replace(sName, ">", ReplacementChar)
            sName = Replace(sName, "|", ReplacementChar)
            sName = Replace(sName, """", String.Empty)
            sName = Replace(sName, ChrW(&H9).ToString, String.Empty)
            sName = Replace(sName, ChrW(&HA).ToString, String.Empty)
            sName = Replace(sName, ChrW(&HD).ToString, String.Empty)
            'Check if it is a Proscribed WinFileName
            If sName > String.Empty Then
                Dim sUcase As String = sName.ToUpper
                ' The check is a string range, so "com3" and also "COM3.txt" get a trailing
                ' underscore.
                If (sUcase >= "COM1" AndAlso sUcase <= "COM9") _
                        OrElse sUcase >= "LPT1" AndAlso sUcase <= "LPT9" Then sName &= "_"
                Return sName
            Else
                Return String.Empty
            End If
        End Function

        Public Overrides Function ToString() As String
            Dim s As String = ""
            s &= "Description:  " & Description & vbNewLine
            s &= "Shortname:  " & ShortName & vbNewLine
            s &= "Ext:  " & Ext & vbNewLine
            s &= MyBase.ToString
            Return s
        End Function

        Private mDir As Dir
        Public ReadOnly Property Dir() As Dir
            Get
                ' Created once, from Path or from the current directory when there is none.
                If mDir Is Nothing Then
                    If Path > "" Then
                        mDir = New Dir(Path)
                    Else
                        mDir = New Dir(Environment.CurrentDirectory)
                    End If
                End If
                ' A path-less backslash name resets mDir to the current directory and prefixes the
                ' base long name with mDir.FileDir, whose setter recomputes HasPath; otherwise
                ' mDir follows Path.
                If Not HasPath AndAlso Delimiter = "\" Then
                    mDir.LongName = Environment.CurrentDirectory
                    MyBase.LongName = mDir.FileDir & MyBase.LongName
                Else
                    If HasPath Then mDir.LongName = Path
                End If
                Return mDir
            End Get
        End Property

#End Region

    End Class 'FileId
End Namespace 'NorlaRix.Data
