' Groups named header fields so each group keeps its own list of name, text and value triples,
' plus a display GroupText and a free Tag table. The collection class just holds several such
' groups. Option Compare Text makes the name lookup in GetText case-insensitive.
Option Compare Text
Namespace NorlaRix.Field
Public Class DataTableHeaderExtentionFieldsCollection
    Inherits List(Of DataTableHeaderExtentionFields)
End Class
Public Class DataTableHeaderExtentionFields
    Inherits List(Of DataTableHeaderExtentionField)
    Public ReadOnly Name As String
    Public GroupText As String = String.Empty
    Public Tag As New Hashtable
    Public Sub New(Name As String)
        Me.Name = Name
    End Sub
    Public Sub New(Name As String, GroupText As String)
        Me.New(Name)
        Me.GroupText = GroupText
    End Sub
    ''' <summary>
    ''' With no separate value given, the field's Text doubles as its Value.
    ''' </summary>
    Public Sub AddField(Name As String, Text As String)
        Add(New DataTableHeaderExtentionField(Name, Text, Text))
    End Sub
    Public Sub AddField(Name As String, Text As String, Value As Object)
        Add(New DataTableHeaderExtentionField(Name, Text, Value))
    End Sub
    ''' <summary>
    ''' Scans in insertion order and returns the first field whose name matches ignoring case. It
    ''' returns an empty string, not Nothing, when nothing matches.
    ''' </summary>
    Public Function GetText(FieldName As String) As String
        For Each Header As DataTableHeaderExtentionField In Me
            If Header.Name = FieldName Then Return Header.Text
        Next
        Return String.Empty
    End Function
End Class
Public Class DataTableHeaderExtentionField
    Public ReadOnly Name As String
    Public ReadOnly Text As String
    Public ReadOnly Value As Object
    Public Sub New(Name As String, Text As String, Value As Object)
        Me.Name = Name
        Me.Text = Text
        Me.Value = Value
    End Sub
End Class
End Namespace
