' Wraps a list of strings with conversions to and from delimited text, arrays and other instances.
' Option Compare Text makes every =, < and > between strings here compare case-insensitively,
' including the emptiness checks against String.Empty. FromString and the separator form of
' ToString are the parsing and joining ends; the other members delegate to them or to Add.
Option Compare Text

Imports System.Text

Namespace NorlaRix.Text
<Serializable> Public Class StringCollection
    Inherits System.Collections.Generic.List(Of String)

    Public Sub New()
    End Sub

    Public Overloads Sub Add(ByVal Text As String)
        MyBase.Add(Text)
    End Sub

    Public Overloads Sub Add(ByVal Value As StringCollection)
        For Each Text As String In Value
            Add(Text)
        Next
    End Sub

    Public Sub FromString(ByVal Value As String)
        FromString(Value, Nothing, False)
    End Sub

    ''' <summary>
    ''' Turns CRLF into CR, splits on CR, then trims each line and, when a separator is given, each
    ''' field. Blank entries are dropped unless IncludeEmptyLines is True. Example: "a, b" CRLF CRLF
    ''' "c" with separator "," gives a, b, c. Clear runs first, so null or empty input leaves the
    ''' list empty.
    ''' </summary>
    Public Sub FromString(ByVal Value As String, ByVal FieldSeparator As Char, ByVal IncludeEmptyLines As Boolean)
        Clear()
        If Value Is Nothing OrElse Value <= String.Empty Then Exit Sub
        Value = Value.Replace(vbCrLf, vbCr)
        Dim Lines As String() = Value.Split(vbCr)
        For Each Line As String In Lines
            If Line.Trim > String.Empty OrElse IncludeEmptyLines Then
                If FieldSeparator > String.Empty Then
                    Dim Values As String() = Line.Split(FieldSeparator)
                    For Each Text As String In Values
                        If Text.Trim > String.Empty OrElse IncludeEmptyLines Then MyBase.Add(Text.Trim)
                    Next
                Else
                    MyBase.Add(Line.Trim)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Declared Overloads, not Overrides, so this version runs only through a
    ''' StringCollection-typed reference. A single item comes back with no trailing newline;
    ''' otherwise every item gets one.
    ''' </summary>
    Public Overloads Function ToString() As String
        If Count = 1 Then Return Me(0)
        Dim sb As New StringBuilder
        For Each Line As String In Me
            sb.AppendLine(Line)
        Next
        Return sb.ToString
    End Function

    Public Overloads Function ToString(ByVal FieldSeparator As String) As String
        Return ToString(FieldSeparator, False)
    End Function

    ''' <summary>
    ''' An empty separator puts each trimmed item on its own line. Otherwise Written puts the
    ''' separator only between items, so ["a", "", "b"] with ", " gives "a, b".
    ''' </summary>
    Public Overloads Function ToString(ByVal FieldSeparator As String, ByVal IncludeEmptyLines As Boolean) As String
        Dim sb As New StringBuilder
        Dim Written As Boolean = False
        For Each Line As String In Me
            If IncludeEmptyLines OrElse Line > String.Empty Then
                If FieldSeparator = String.Empty Then
                    sb.AppendLine(Line.Trim)
                Else
                    If Written Then sb.Append(FieldSeparator)
                    Written = True
                    sb.Append(Line.Trim)
                End If
            End If
        Next
        Return sb.ToString
    End Function

    Public Sub FromValues(ByVal ParamArray Values As String())
        Clear()
        For Each Value As String In Values
            Add(Value)
        Next
    End Sub

    Public Function ToLines() As String
        Return ToString(vbCrLf, False)
    End Function

    ''' <summary>
    ''' Reverses ToLines: the lines come back trimmed, with blank ones dropped.
    ''' </summary>
    Public Sub FromLines(ByVal Value As String)
        FromString(Value, vbCr, False)
    End Sub

    Public Sub New(ByVal Array As String())
        FromArray(Array)
    End Sub

    Public Sub FromArray(ByVal Value As String())
        Clear()
        If Value Is Nothing Then Exit Sub
        For Each Text As String In Value
            Add(Text)
        Next
    End Sub

    ''' <summary>
    ''' An empty collection leaves the caller's array untouched instead of resizing it to zero
    ''' length.
    ''' </summary>
    Public Sub ToArray(ByRef Value As String())
        If IsEmpty Then Exit Sub
        ReDim Value(Count - 1)
        Dim i As Integer
        For Each Text As String In Me
            Value(i) = Text
            i += 1
        Next
    End Sub

    Public Sub FromCollection(ByVal Value As StringCollection)
        Clear()
        Add(Value)
    End Sub

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Count = 0
        End Get
    End Property

End Class
End Namespace
