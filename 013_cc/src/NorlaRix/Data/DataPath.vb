' Splits a long name on a delimiter (a dot by default, a backslash for file paths) into Name, the
' text after the last delimiter, and Path, everything before it. The LongName setter is the one
' place state changes: it normalises slashes for backslash names, clears the cached Name and Path,
' recomputes IsEmpty and HasPath and may raise NameChanged. Name and Path are rebuilt lazily on
' their next read. Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text
Imports cc.NorlaRix.Data, System.IO

Namespace NorlaRix.Data
    Public Class DataPath : Inherits MarshalByRefObject
#Region " Declarations "
        ''' <summary>
        ''' mName and mPath cache Name and Path; an empty value means not yet computed, and the
        ''' LongName setter clears both.
        ''' </summary>
        Private mName, mPath, mLongName As String
        Public RaiseEvents As Boolean
        Public Event NameChanged(ByVal sender As Object, ByVal e As EventArgs)
        Public ReadOnly Delimiter As Char
        ''' <summary>
        ''' True until a non-empty long name is assigned; assigning an empty value sets it back to
        ''' True.
        ''' </summary>
        Private mIsEmpty As Boolean = True
        Private mHasPath As Boolean
#End Region


#Region " Constructors "

        ''' <summary>
        ''' Sets application file name
        ''' </summary>
        ''' <param name="LongName">Sets the file name and path</param>
        Public Sub New(ByVal LongName As String)
            Me.New(LongName, "."c)
        End Sub

        Public Sub New(ByVal LongName As String, ByVal Delimiter As Char)
            Me.Delimiter = Delimiter
            If LongName.EndsWith(Delimiter) Then LongName = LongName.Substring(0, LongName.Length - 1)
            Me.LongName = LongName
            ' A failed Licenser.Validate runs the setter with an empty value, which marks the
            ' instance empty so Name returns Nothing.
            If Not Licenser.Validate Then _
                Me.LongName = ""
        End Sub

        Public Sub New(ByVal LongName As String, ByVal Delimiter As Char, ByVal IsFileName As Boolean)
            If LongName.Length > 2 Then
                ' The first two characters are handled apart from the rest so a leading double
                ' backslash survives the collapse of doubled ones: "//srv//a" becomes "\\srv\a".
                ' This runs whatever the delimiter is.
                LongName = LongName.Substring(0, 2).Replace("/", "\") + LongName.Substring(2).Replace("/", "\").Replace("\\", "\")
            Else
                LongName = LongName.Replace("/", "\")
            End If
            Me.Delimiter = Delimiter
            If LongName.EndsWith(Delimiter) Then LongName = LongName.Substring(0, LongName.Length - 1)
            Me.LongName = LongName
            If Not Licenser.Validate Then _
                Me.LongName = ""
        End Sub

#End Region

#Region " Properties "

        Public Property Name() As String
            Get
                If Not IsEmpty Then
                    If mName = "" Then
                        ' With no delimiter LastIndexOf gives -1, so the whole long name is the
                        ' name; "C:\dir\a.txt" with "\" gives "a.txt".
                        mName = LongName.Substring(LongName.LastIndexOf(Delimiter) + 1)
                    End If
                    Return mName
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As String)
                ' Goes back through the LongName setter, keeping the path: Path "C:\dir" and value
                ' "b.txt" give "C:\dir\b.txt".
                If Path > "" Then
                    LongName = Path & Delimiter & Value
                Else
                    LongName = Value
                End If
            End Set
        End Property

        Public ReadOnly Property Path() As String
            Get
                If HasPath Then
                    If mPath = "" Then
                        Dim k As Integer = LongName.LastIndexOf(Delimiter)
                        ' A delimiter at index 0, or none at all as in "C:x" (which has a path
                        ' through its colon), leaves the path empty.
                        If k > 0 Then
                            mPath = LongName.Substring(0, k)
                        Else
                            mPath = String.Empty
                        End If
                    End If
                    Return mPath
                Else
                    Return ""
                End If
            End Get
        End Property

        Public ReadOnly Property Elements() As String()
            Get
                Return ElementsOf(LongName)
            End Get
        End Property

        Public ReadOnly Property PathElements() As String()
            Get
                Return ElementsOf(Path)
            End Get
        End Property

        ''' <summary>
        ''' Drops one leading delimiter, then splits and keeps empty elements: "\a\b" gives {"a",
        ''' "b"}, and "a..b" with a dot gives {"a", "", "b"}. Empty input gives an empty array.
        ''' </summary>
        Private Function ElementsOf(ByVal FullName As String) As String()
            Dim e() As String = New String() {}
            If FullName > "" Then
                If FullName.StartsWith(Delimiter) Then FullName = FullName.Substring(1)
                If FullName > "" Then Return FullName.Split(New Char() {Delimiter})
            End If
            Return e
        End Function

        Public Property LongName() As String
            Get
                Return mLongName
            End Get
            Set(ByVal Value As String)
                mName = "" : mPath = "" : mIsEmpty = True
                If Value <> "" Then
                    If Delimiter = "\" Then
                        If Value.Length > 2 Then
                            Value = Value.Substring(0, 2).Replace("/", "\") + Value.Substring(2).Replace("/", "\").Replace("\\", "\")
                        Else
                            Value = Value.Replace("/", "\")
                        End If
                    End If
                    If Delimiter = "\" AndAlso Value.EndsWith(Delimiter) Then Value = Value.Substring(0, Value.Length - 1)
                    mLongName = Value
                    mIsEmpty = (Value = "")
                    ' A backslash name also has a path when a colon appears after index 0, so
                    ' "C:file" counts.
                    mHasPath = (Value.IndexOf(Delimiter) >= 0) OrElse (Delimiter = "\" And Value.IndexOf(":") > 0)
                End If
                If RaiseEvents Then RaiseEvent NameChanged(Me, New System.EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Default property: truncates only when the name exceeds Length by more than six
        ''' characters; with Length 10 a 17-character name becomes its first 10 characters plus
        ''' "...", while a 16-character name is returned whole.
        ''' </summary>
        Default Public Overloads ReadOnly Property ShortedFileName(ByVal Length As Integer) As String
            Get
                Dim n As String = Name
                If Not n Is Nothing AndAlso n.Length - 6 > Length Then
                    Return n.Substring(0, Length) + "..."
                Else
                    Return n
                End If
            End Get
        End Property

        Public ReadOnly Property ShortedPath(ByVal Length As Integer) As String
            Get
                Dim s As String = LongName
                ' Prefixes path elements to the name from the last one back while the result plus
                ' the "..\" prefix fits, keeping the previous result at the first that does not.
                ' "C:\a\bb\f.txt" with Length 12: "bb\f.txt" fits (8 + 3), "a\bb\f.txt" does not,
                ' giving "..\bb\f.txt".
                If s.Length > Length Then
                    Dim n As String = Name
                    For i As Integer = PathElements.Length - 1 To 0 Step -1
                        s = PathElements(i) & "\" & n
                        If s.Length + 3 > Length Then
                            s = n
                            Exit For
                        End If
                        n = s
                    Next
                    s = "..\" & s
                End If
                Return s
            End Get
        End Property

        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return mIsEmpty
            End Get
        End Property

        Public ReadOnly Property HasPath() As Boolean
            Get
                Return mHasPath
            End Get
        End Property

#End Region

#Region " Methods "
        ''' <summary>
        ''' Always splits on a dot, whatever the instance delimiter; "a.b.c" gives "c", and a string
        ''' with no dot is returned whole.
        ''' </summary>
        Public Shared Function GetNameOf(ByVal LongName As String) As String
            Dim k As Integer = LongName.LastIndexOf(".")
            Return LongName.Substring(k + 1)
        End Function
        Public Overrides Function ToString() As String
            Dim s As String = ""
            s &= "Name:  " & Name & vbNewLine
            s &= "Path:  " & Path & vbNewLine
            s &= "Delimiter:  " & Delimiter & vbNewLine
            If HasPath Then s &= "Elements:  " & Elements.Length & vbNewLine
            Return s
        End Function

#End Region

    End Class 'DataPath
End Namespace 'NorlaRix.Data
