' Models a path string split by one delimiter character ('.' by default, backslash for file paths)
' and derives the last name, the parent path and the elements from it. LongName is the single
' source of truth. Setting it resets the cached Name and Path, recomputes IsEmpty and HasPath, and
' normalizes slashes when the delimiter is a backslash. Name and Path are cut from LongName on
' their first read. The constructors strip one trailing delimiter and clear LongName when the
' license check fails.
Namespace cc.NorlaRix.Data
Public Class DataPath
    Inherits MarshalByRefObject
    Public Property Name As String
        Get
            If Not IsEmpty Then
                If mName = "" Then
                    ' Takes the text after the last delimiter, for example "a.b.c" gives "c". With
                    ' no delimiter, LastIndexOf returns -1 and the whole string is used.
                    mName = LongName.Substring(LongName.LastIndexOf(Delimiter) + 1)
                End If
                Return mName
            Else
                Return Nothing
            End If
        End Get
        Set(value As String)
            ' Rebuilds LongName from the current parent and the new name, for example Path "a.b"
            ' and value "x" give "a.b.x".
            If Path > "" Then
                LongName = Path & Delimiter & value
            Else
                LongName = value
            End If
        End Set
    End Property
    Private mName As String
    Public ReadOnly Property Path As String
        Get
            If HasPath Then
                If mPath = "" Then
                    ' Everything before the last delimiter, for example "a.b.c" gives "a.b". It is
                    ' "" when LongName holds no delimiter.
                    mPath = LongName.Substring(0, LongName.LastIndexOf(Delimiter))
                End If
                Return mPath
            End If
            Return ""
        End Get
    End Property
    Private mPath As String

    Public ReadOnly Property Elements As String()
        Get
            Return ElementsOf(LongName)
        End Get
    End Property

    Public ReadOnly Property PathElements As String()
        Get
            Return ElementsOf(Path)
        End Get
    End Property

    Private Function ElementsOf(FullName As String) As String()
        Dim Result As String() = {}
        If FullName > "" Then
            ' A leading delimiter is dropped so that "\a\b" splits into {"a","b"} with no empty
            ' first element.
            If FullName.StartsWith(Delimiter) Then FullName = FullName.Substring(1)
            If FullName > "" Then
                Result = FullName.Split(Delimiter)
                Return Result
            End If
        End If
        Return Result
    End Function

    Public Property LongName() As String
        Get
            Return mLongName
        End Get
        Set(ByVal value As String)
            ' The cached parts are cleared before the new value is applied. An empty value only
            ' marks the path empty, and mLongName keeps its earlier text.
            If Not IsEmpty Then
                mName = ""
                mPath = ""
                mIsEmpty = True
            End If
            If value <> "" Then
                If Delimiter = "\" Then
                    If value.Length > 2 Then
                        ' Only slashes are converted in the first two characters, and doubled
                        ' backslashes are collapsed only after them. This keeps a UNC prefix, for
                        ' example "//srv/a//b" becomes "\\srv\a\b".
                        value = value.Substring(0, 2).Replace("/", "\") & _
                        value.Substring(2).Replace("/", "\").Replace("\\", "\")
                    Else
                        value = value.Replace("/", "\")
                    End If
                End If
                mLongName = value
                mIsEmpty = value = ""
                mHasPath = value.IndexOf(Delimiter) >= 0
            End If
        End Set
    End Property
    Private mLongName As String

    Public ReadOnly Delimiter As Char

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return mIsEmpty
        End Get
    End Property
    ''' <summary>
    ''' Starts as True, so the very first LongName assignment skips the reset.
    ''' </summary>
    Private mIsEmpty As Boolean = True
    Public ReadOnly Property HasPath As Boolean
        Get
            Return mHasPath
        End Get
    End Property
    Private mHasPath As Boolean

    Public Sub New(LongName As String)
        Me.New(LongName, "."c)
    End Sub
    Public Sub New(LongName As String, Delimiter As Char)
        Me.Delimiter = Delimiter
        ' One trailing delimiter is removed, for example "C:\x\" with a backslash delimiter
        ' becomes "C:\x".
        If LongName.EndsWith(Delimiter) Then
            LongName = LongName.Substring(0, LongName.Length - 1)
        End If
        Me.LongName = LongName
        If Not Licenser.Validate() Then Me.LongName = ""
    End Sub
    Public Sub New(LongName As String, Delimiter As Char, IsFileName As Boolean)
        ' Slashes are normalized here before the delimiter is known, so backslashes result even
        ' when another delimiter is passed.
        If LongName.Length > 2 Then
            LongName = LongName.Substring(0, 2).Replace("/", "\") & _
                LongName.Substring(2).Replace("/", "\").Replace("\\", "\")
        Else
            LongName = LongName.Replace("/", "\")
        End If
        Me.Delimiter = Delimiter
        If LongName.EndsWith(Delimiter) Then
            LongName = LongName.Substring(0, LongName.Length - 1)
        End If
        Me.LongName = LongName
        If Not Licenser.Validate() Then Me.LongName = ""
    End Sub
    Public Overrides Function ToString() As String
        Dim Result As String = ""
        Result &= "Name:  " & Name & vbCrLf
        Result &= "Path:  " & Path & vbCrLf
        Result &= "Delimiter:  " & Delimiter & vbCrLf
        If HasPath Then
            Result &= "Elements:  " & Elements.Length.ToString & vbCrLf
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Returns the text after the last dot, or the whole string when there is no dot, for example
    ''' "a.b.c" gives "c".
    ''' </summary>
    Public Shared Function IdOf(LongName As String) As String
        Dim x As Integer = LongName.LastIndexOf(".")
        Return LongName.Substring(x + 1)
    End Function
End Class
End Namespace
