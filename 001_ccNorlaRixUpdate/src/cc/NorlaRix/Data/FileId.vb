' Represents a file name on top of the inherited DataPath, built with a backslash separator, and
' adds views of the name: the part without extension, the extension, and delimiter-separated
' segments of it. Every setter rebuilds the inherited Name through ShortName or Ext, so the
' extension from the last dot survives when the stem changes. Alias and description are free text
' carried with the name. A shared helper blanks out characters that Windows forbids in file names.
Imports clt = System.Collections.Generic
Imports io = System.IO
Imports tx = System.Text
Imports diag = System.Diagnostics

Namespace cc.NorlaRix.Data
    Public Class FileId
        Inherits DataPath

#Region "Fields"
        Private mAliasName As String
        Private mDescription As String
#End Region

#Region "Properties"

        Public Sub New(FileName As String)
            ' Double quotes are removed before parsing, so a quoted path parses like the bare one.
            MyBase.New(FileName.Replace("""", ""), "\"c, True)
        End Sub

#Region "Name"

        ''' <summary>
        '''     ShortName (Filename without extension)
        ''' </summary>
        Public Property ShortName As String
            Get

                ' Without a dot the whole Name is the short name; otherwise the result is the Path
                ' of a DataPath built from Name with its default separator.
                If Name.IndexOf(".") >= 0 Then
                    Dim mDataPath As New DataPath(Name)
                    Return mDataPath.Path
                Else
                    Return Name
                End If

            End Get
            Set(value As String)

                Dim mName As String
                Dim Pos As Int16
                mName = Name
                ' Everything from the last dot is kept as the extension, so with Name
                ' "report.v2.txt" setting "summary" gives "summary.txt"; a name without a dot is
                ' replaced entirely.
                Pos = mName.LastIndexOf(".")

                If Pos >= 0 Then
                    Dim Ext As String = mName.Substring(Pos)
                    mName = value & Ext
                Else
                    mName = value
                End If

                Name = mName
            End Set
        End Property

        ''' <summary>
        '''     Gets or sets the Nth segment of the name, where the segments
        '''     are separated by Delimiter.
        ''' </summary>
        ''' <param name="Nth">Zero-based index of the segment.</param>
        ''' <param name="Delimiter">Separator of the segments.</param>
        ''' <returns></returns>
        Default Public Property NamePart(Nth As Int16, Delimiter As Char) As String
            Get

                Dim DP As DataPath
                ' The whole Name is split only when the delimiter first occurs beyond the short
                ' name's length; otherwise only ShortName is split. An index past the last segment
                ' returns an empty string.
                If Name.IndexOf(Delimiter) > ShortName.Length Then
                    DP = New DataPath(Name, Delimiter)
                Else
                    DP = New DataPath(ShortName, Delimiter)
                End If
                Dim A() As String = DP.Elements
                If A.Length >= Nth + 1 Then Return A(Nth)

                Return String.Empty

            End Get
            Set(value As String)

                Dim DP As DataPath

                DP = New DataPath(ShortName, Delimiter)

                Dim A() As String = DP.Elements

                ' Setting a segment past the end grows the array; the new gap slots are Nothing
                ' and join as empty text.
                If A.Length < Nth + 1 Then ReDim Preserve A(Nth)

                A(Nth) = value

                Dim n As String = String.Empty
                For j As Int16 = 0 To A.Length - 1
                    If j < A.Length - 1 Then
                        ' The separator in front of a segment being set to empty is dropped: with
                        ' ShortName "a_b_c", delimiter "_", Nth 1 and value "", the loop builds
                        ' "a_c".
                        If A(j + 1) = "" And j + 1 = Nth Then
                            n &= A(j)
                        Else
                            n &= A(j) & Delimiter
                        End If
                    Else
                        n &= A(j)
                    End If
                Next
                If n > "" Then
                    ' Clearing the first segment yields a leading delimiter, as in "_b_c" from
                    ' "a_b_c", and it is cut here to give "b_c".
                    If n.StartsWith(Delimiter) And n.Length > 1 Then
                        n = n.Substring(1)
                    End If
                End If
                ShortName = n

            End Set
        End Property

        ''' <summary>
        ''' Increments the trailing number of the short name, or appends 1 when there is none, and
        ''' keeps the extension: "file9" becomes "file10" and "file" becomes "file1". ShortName must
        ''' not be empty.
        ''' </summary>
        Public Sub IncrName()

            Dim n As String = ShortName

            If IsNumeric(n.Substring(n.Length - 1)) Then

                Dim e1 As String = ""

                For j As Int16 = n.Length - 1 To 0 Step -1
                    Dim c As Char = n.Substring(j, 1)
                    If IsNumeric(c) Then e1 = c & e1 : n = n.Substring(0, j) Else Exit For
                Next

                ' Val drops leading zeros, so "file09" and "file009" both become "file10".
                e1 = (Val(e1) + 1).ToString
                n &= e1

            Else
                n &= "1"
            End If

            ShortName = n

        End Sub

        Public Property Ext As String
            Get

                If Name.IndexOf(".") >= 0 Then
                    Dim mDataPath As New DataPath(Name)
                    Return mDataPath.Name
                Else
                    Return String.Empty
                End If

            End Get
            Set(value As String)

                ' A missing leading dot is added, so "txt" and ".txt" both give ShortName &
                ' ".txt"; an empty value removes the extension.
                If value > "" And Not value.StartsWith(".") Then
                    value = "." & value
                End If

                Name = ShortName & value

            End Set
        End Property

        ReadOnly Property IsExt(Ext As String) As Boolean
            Get
                Return Me.Ext.ToLower = Ext.ToLower
            End Get
        End Property

#End Region

#Region "Alias & Description"

        Public Property AliasName() As String
            Get
                Return mAliasName
            End Get
            Set(value As String)
                mAliasName = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return mDescription
            End Get
            Set(value As String)
                mDescription = value
            End Set
        End Property

#End Region

#End Region

#Region "Methods"

        Public Sub CleanFileName()
            Name = CleanFileName(Name)
        End Sub

        ''' <summary>
        ''' retrieves a file name from given filename where certain special
        ''' characters have been replaced by blank.
        ''' </summary>
        ''' <param name="FileName">Plain file name</param>
        ''' <returns>Filename adopted</returns>
        Public Shared Function CleanFileName(FileName As String) As String

            ' Each of the nine characters reserved in Windows file names becomes a blank, and tab,
            ' line feed and carriage return are removed outright: "a:b?.txt" becomes "a b .txt".
            Dim newFileName As String = FileName

            newFileName = Replace(newFileName, "/", " ")
            newFileName = Replace(newFileName, "\", " ")
            newFileName = Replace(newFileName, ":", " ")
            newFileName = Replace(newFileName, "*", " ")
            newFileName = Replace(newFileName, "?", " ")
            newFileName = Replace(newFileName, """", " ")
            newFileName = Replace(newFileName, "<", " ")
            newFileName = Replace(newFileName, ">", " ")
            newFileName = Replace(newFileName, "|", " ")
            newFileName = Replace(newFileName, vbTab, "")
            newFileName = Replace(newFileName, vbLf, "")
            newFileName = Replace(newFileName, vbCr, "")

            Return newFileName

        End Function

        Overrides Function ToString() As String
            Dim s As String = ""
            s &= "Description:  " & Description & vbCrLf
            s &= "Shortname:  " & ShortName & vbCrLf
            s &= "Ext:  " & Ext & vbCrLf
            s &= MyBase.ToString
            Return s
        End Function

#End Region

    End Class
End Namespace
