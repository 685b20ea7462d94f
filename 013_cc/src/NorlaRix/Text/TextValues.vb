' Keeps an ordered list of name/text pairs under a caption, with lookup, removal, sorting, and
' copying to and from StringCollection, DataBox and Bag storage. Every lookup scans from the start
' and stops at the first match. Comparisons are case-insensitive under Option Compare Text.
' Duplicate names are allowed, but only the first one is found. Add is the path that links each
' entry back to this list, and the tree adapters rely on that link to find a value's parent node.
Option Compare Text


Namespace NorlaRix.Text
<Serializable> Public Class TextValues
    Inherits System.Collections.Generic.List(Of TextValue)

    ''' <summary>
    ''' Caption of the list. TextValuesItem shows it as its text and builds it into its name.
    ''' </summary>
    Public Text As String = [To].Language("Werte", "Valori", "Values")

    Public Sub New()
    End Sub

    Public Sub New(ByVal Text As String)
        Me.Text = Text
    End Sub

    ''' <summary>
    ''' Uses the parent constructor so the new entry's ParentItem resolves to this list's node.
    ''' Entries added through the inherited Add(TextValue) keep whatever Parent they already had.
    ''' </summary>
    Public Overloads Function Add(ByVal Name As String, ByVal Text As String) As TextValue
        Dim Value As New TextValue(Me)
        Value.Name = Name
        Value.Text = Text
        MyBase.Add(Value)
        Return Value
    End Function

    Public Function Contains(ByVal Name As String) As Boolean
        For Each Value As TextValue In Me
            If Value.Name = Name Then Return True
        Next
    End Function

    Public Function ContainsText(ByVal Text As String) As Boolean
        For Each Value As TextValue In Me
            If Value.Text = Text Then Return True
        Next
    End Function

    ''' <summary>
    ''' Default indexer by name, as in values("x"). It returns the first match or Nothing, and the
    ''' inherited integer index stays available.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal Name As String) As TextValue
        Get
            For Each Value As TextValue In Me
                If Value.Name = Name Then Return Value
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns from inside the loop right after Remove, so the enumeration never continues over the
    ''' changed list. Only the first match is removed, and the Boolean default False comes back when
    ''' nothing matches.
    ''' </summary>
    Public Overloads Function RemoveByName(ByVal Name As String) As Boolean
        For Each Value As TextValue In Me
            If Value.Name = Name Then
                Return Remove(Value)
            End If
        Next
    End Function

    Public Overloads Function GetItemByText(ByVal Text As String) As TextValue
        For Each Value As TextValue In Me
            If Value.Text = Text Then Return Value
        Next
        Return Nothing
    End Function

    Public Function GetText(ByVal Name As String) As String
        Return GetText(Name, String.Empty)
    End Function

    Public Function GetText(ByVal Name As String, ByVal DefaultText As String) As String
        For Each Value As TextValue In Me
            If Value.Name = Name Then Return Value.Text
        Next
        Return DefaultText
    End Function

    Public Function GetNames() As StringCollection
        Dim Names As New StringCollection
        For Each Value As TextValue In Me
            Names.Add(Value.Name)
        Next
        Return Names
    End Function

    Public Function GetTexts() As StringCollection
        Dim Texts As New StringCollection
        For Each Value As TextValue In Me
            Texts.Add(Value.Text)
        Next
        Return Texts
    End Function

    Public Overrides Function ToString() As String
        Dim s As String = String.Empty
        For Each Value As TextValue In Me
            cc.Add.CommaValue(s, Value.Text)
        Next
        Return s
    End Function

    <NonSerialized> Private mTreeItem As TextValuesItem
    Public ReadOnly Property TreeItem As cc.NorlaRix.Build.ITreeItem
        Get
            If mTreeItem Is Nothing Then mTreeItem = New TextValuesItem(Me)
            Return mTreeItem
        End Get
    End Property

    ''' <summary>
    ''' Each string serves as both name and text, so "A" becomes the pair ("A", "A").
    ''' </summary>
    Public Sub FromStringCollection(ByVal StringCollection As StringCollection)
        Clear()
        For Each Text As String In StringCollection
            Add(Text, Text)
        Next
    End Sub

    Public Sub FromBox(ByVal Box As cc.NorlaRix.Data.DataBox)
        Clear()
        For Each b As cc.NorlaRix.Data.DataBox In Box.Boxes
            Add(b.TextValue("Name"), b.TextValue("Text"))
        Next
    End Sub

    ''' <summary>
    ''' Writes one child box per entry, keyed Value0, Value1 and so on, each holding Name and Text.
    ''' FromBox reads every child box back without looking at those keys.
    ''' </summary>
    Public Sub ToBox(ByVal Box As cc.NorlaRix.Data.DataBox)
        Box.Clear()
        Dim i As Integer
        For Each t As TextValue In Me
            With Box.Box("Value" & i)
                .TextValue("Name") = t.Name
                .TextValue("Text") = t.Text
            End With
            i += 1
        Next
    End Sub

    Public Sub FromBag(ByVal Bag As cc.NorlaRix.Data.Bag)
        Clear()
        For i As Integer = 0 To Bag.IntegerValue("BagCount") - 1
            Add(Bag.TextValue("Name" & i), Bag.TextValue("Text" & i))
        Next
    End Sub

    ''' <summary>
    ''' Flat layout: two entries give Name0, Text0, Name1, Text1 and BagCount = 2. FromBag reads
    ''' exactly BagCount pairs by those keys.
    ''' </summary>
    Public Sub ToBag(ByVal Bag As cc.NorlaRix.Data.Bag)
        Bag.Clear()
        Dim i As Integer
        For Each t As TextValue In Me
            Bag.TextValue("Name" & i) = t.Name
            Bag.TextValue("Text" & i) = t.Text
            i += 1
        Next
        Bag.IntegerValue("BagCount") = i
    End Sub

    Public Sub SortByNameAscending()
        Sort(New Sorter(Sorter.SortTypes.Name, True))
    End Sub

    Public Sub SortByTextAscending()
        Sort(New Sorter(Sorter.SortTypes.Text, True))
    End Sub

    Public Sub SortByName(ByVal IsAscending As Boolean)
        Sort(New Sorter(Sorter.SortTypes.Name, IsAscending))
    End Sub

    Public Sub SortByText(ByVal IsAscending As Boolean)
        Sort(New Sorter(Sorter.SortTypes.Text, IsAscending))
    End Sub

    ''' <summary>
    ''' Orders by the chosen field and breaks ties on the other one, case-insensitively. For
    ''' example, sorting by name, ("b", "x") and ("B", "a") tie on name, so the text puts ("B", "a")
    ''' first. Any other SortType, such as Empty, leaves Result at 0.
    ''' </summary>
    Private Class Sorter
        Inherits System.Collections.Generic.Comparer(Of TextValue)

        Private ReadOnly SortType As SortTypes

        Public Enum SortTypes
            Empty
            Name
            Text
        End Enum

        Private ReadOnly IsAsceding As Boolean

        Public Sub New(ByVal SortType As SortTypes, ByVal IsAsceding As Boolean)
            Me.SortType = SortType
            Me.IsAsceding = IsAsceding
        End Sub

        Public Overrides Function Compare(ByVal x As TextValue, ByVal y As TextValue) As Integer
            Dim Result As Integer
            Select Case SortType
                Case SortTypes.Name
                    If x.Name > y.Name Then
                        Result = 1
                    ElseIf x.Name < y.Name Then
                        Result = -1
                    ElseIf x.Text > y.Text Then
                        Result = 1
                    ElseIf x.Text < y.Text Then
                        Result = -1
                    End If
                Case SortTypes.Text
                    If x.Text > y.Text Then
                        Result = 1
                    ElseIf x.Text < y.Text Then
                        Result = -1
                    ElseIf x.Name > y.Name Then
                        Result = 1
                    ElseIf x.Name < y.Name Then
                        Result = -1
                    End If
            End Select
            ' Result is only -1, 0 or 1, so negating it simply reverses the order for a descending
            ' sort.
            If Not IsAsceding Then Result = -Result
            Return Result
        End Function

    End Class

End Class
End Namespace
