' Holds the shared data-layer helpers. A DataSet subclass has a Clear that takes the whole set
' apart. Event-argument classes cover datasets, tables, rows and filters, and the Before variants
' carry a Cancel flag. Building blocks for SQL text model tables with aliases, field lists that
' render as comma-separated Table.Field names, and required fields merged into a select
' expression. The static classes Do, Get and To sort tables, copy rows and read typed values from
' rows, deleted ones included. Option Compare Text makes the = and > string comparisons in this
' file case-insensitive, and VB treats a Nothing string as equal to "", which the alias and
' emptiness checks rely on.
Option Compare Text

Imports System
Imports System.Data
Imports System.Data.Common
Imports System.Drawing

Imports cc.NorlaRix.Text
Imports cc.NorlaRix.Field

Namespace NorlaRix.DB
''' <summary>
''' Only Clear adds behaviour; both constructors pass straight through to the base DataSet.
''' </summary>
Public Class [DataSet]

    Inherits Global.System.Data.DataSet

    Public Sub New()

        MyBase.New()

    End Sub

    Public Sub New(ByVal DataSetName As String)

        MyBase.New(DataSetName)

    End Sub

    ''' <summary>
    ''' Works on any DataSet, not only this subclass. It first disposes images in Image-typed
    ''' columns, then drops relations and constraints before clearing each table, so clearing a
    ''' parent cannot reach into a child that still holds data, and finally empties the table
    ''' collection. Any exception is handed to cc.[Do].Msg instead of being thrown, so a set that
    ''' failed halfway stays partly torn down.
    ''' </summary>
    Public Overloads Shared Sub Clear(ByVal ds As Global.System.Data.DataSet)

        Try

            ' table row and binary column values may contain Images, which should be disposed
            ' here since we can't rely solely on GC to do it in a timely manner.
            Dim dt As DataTable
            Dim dc As DataColumn
            Dim dr As DataRow
            For Each dt In ds.Tables
                For Each dc In dt.Columns
                    ' Only columns declared as Image are scanned; an Image kept in a column of
                    ' another type is not disposed here.
                    If dc.DataType Is GetType(Image) Then

                        For Each dr In dt.Rows
                            ' DBNull and non-Image cells are skipped; after disposal the cell is
                            ' overwritten so the row no longer refers to the disposed image.
                            If Not IsDBNull(dr(dc)) AndAlso TypeOf dr(dc) Is Image Then
                                CType(dr(dc), Image).Dispose()
                                dr(dc) = Nothing
                            End If
                        Next

                    End If
                Next
            Next

            ds.Dispose()
            ' clear the collections; leftover ParentRelations would otherwise cause crashes
            ds.Clear()
            ' ds.Clear() removes ALL Data from DS; but it LEAVES Parent relations, which should be completely Cleared so there is no state left at all 
            ds.Relations.Clear()
            'now try to disable constraints so a clear of parent tables doesnt corrupt other tables before we get to them
            ds.EnforceConstraints = False
            ' loop through all DT in DS
            Dim dtx As DataTable
            For Each dtx In ds.Tables
                ' now remove all Constraints/ParentForeignKeyConstraints so clear can proceed despite EnforceConstraints=False
                dtx.Constraints.Clear()
                dtx.Clear()
                dtx.Dispose()
            Next
            ' finally clear the tables and dispose the dataset;
            ' leaving them around seems to cause events to be called in the DataTables
            ds.Tables.Clear()
            ds.Dispose()

        Catch ex As Exception
            cc.[Do].Msg("DataSet.Clear", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Declared Overloads with the base signature, so it runs only when the call goes through a
    ''' variable typed as this class; a call through a System.Data.DataSet reference gets the base
    ''' Clear, which removes rows but does none of the teardown above.
    ''' </summary>
    Public Overloads Sub Clear()

        [DataSet].Clear(Me)

    End Sub

End Class

''' <summary>
''' The dataset field is ReadOnly, so handlers can read it but cannot replace it.
''' </summary>
Public Class DataSetEventArgs

    Inherits EventArgs

    Public ReadOnly DataSet As Global.System.Data.DataSet

    Public Sub New(ByVal DataSet As Global.System.Data.DataSet)

        Me.DataSet = DataSet

    End Sub

End Class

''' <summary>
''' Adds a writable Cancel flag, False by default, that handlers can set for the code that raised
''' the event to read afterwards.
''' </summary>
Public Class DataSetBeforeEventArgs

    Inherits DataSetEventArgs

    Public Cancel As Boolean

    Public Sub New(ByVal DataSet As Global.System.Data.DataSet)

        MyBase.New(DataSet)

    End Sub

End Class

''' <summary>
''' TableName and Columns read through to the table on every access, so a Nothing table makes them
''' throw NullReferenceException.
''' </summary>
Public Class DataTableEventArgs

    Inherits EventArgs

    Public ReadOnly DataTable As DataTable

    Public Sub New(ByVal DataTable As DataTable)

        Me.DataTable = DataTable

    End Sub

    Public ReadOnly Property TableName As String
        Get
            Return Me.DataTable.TableName
        End Get
    End Property

    Public ReadOnly Property Columns As DataColumnCollection
        Get
            Return Me.DataTable.Columns
        End Get
    End Property

End Class

''' <summary>
''' Same Cancel pattern as DataSetBeforeEventArgs, applied to table events.
''' </summary>
Public Class DataTableBeforeEventArgs

    Inherits DataTableEventArgs

    Public Cancel As Boolean

    Public Sub New(ByVal DataTable As DataTable)

        MyBase.New(DataTable)

    End Sub

End Class

Public Class DataRowEventArgs

    Inherits EventArgs

    Public ReadOnly DataRow As DataRow

    Public Sub New(ByVal DataRow As DataRow)

        Me.DataRow = DataRow

    End Sub

End Class

''' <summary>
''' Same Cancel pattern again, applied to row events.
''' </summary>
Public Class DataRowBeforeEventArgs

    Inherits DataRowEventArgs

    Public Cancel As Boolean

    Public Sub New(ByVal DataRow As DataRow)

        MyBase.New(DataRow)

    End Sub

End Class

''' <summary>
''' TableName is fixed at construction, while Text and the alias stay writable.
''' </summary>
Public Class SqlTable

    Public ReadOnly TableName As String
    Private mAliasTableName As String
    Public Text As String

    Public Sub New(ByVal TableName As String)

        Me.TableName = TableName

    End Sub

    Public Sub New(ByVal TableName As String, ByVal Text As String)

        Me.TableName = TableName
        Me.Text = Text

    End Sub

    ''' <summary>
    ''' Falls back to TableName while no alias is set. Under Option Compare Text a Nothing alias
    ''' equals "", so an unset alias and an empty one both give the table name, and assigning ""
    ''' removes the alias.
    ''' </summary>
    Public Property AliasTableName As String
        Get
            If Me.mAliasTableName = "" Then
                Return Me.TableName
            Else
                Return Me.mAliasTableName
            End If
        End Get
        Set(ByVal Value As String)
            Me.mAliasTableName = Value
        End Set
    End Property

End Class

''' <summary>
''' Base for a filter on one table; each subclass produces the filter text through GetValue.
''' </summary>
Public MustInherit Class SqlFilter

    Public TableName As String

    Public Sub New(ByVal TableName As String)

        Me.TableName = TableName

    End Sub

    Public Shared Function AddBrackets(ByRef Text As String) As String

        Return Add.Brackets(Text)

    End Function

    Public MustOverride Function GetValue() As String

End Class

Public Class SqlFilterEventArgs

	Inherits EventArgs

    Public ReadOnly SqlFilter As SqlFilter

    Public Sub New(ByVal SqlFilter As SqlFilter)

        Me.SqlFilter = SqlFilter

    End Sub

End Class

Public Class SqlFilterBeforeEventArgs

    Inherits SqlFilterEventArgs

    Public Cancel As Boolean

    Public Sub New(ByVal SqlFilter As SqlFilter)

        MyBase.New(SqlFilter)

        cc.[Get].NewId()

	End Sub

End Class

''' <summary>
''' Pairs one row with the SqlTable it was read for; QueryRowsResult does the same for an array of
''' rows.
''' </summary>
Public Class QueryRowResult

    Public ReadOnly Table As SqlTable
    Public ReadOnly dr As DataRow

    Public Sub New(ByVal Table As SqlTable, ByVal dr As DataRow)

        Me.Table = Table
        Me.dr = dr

    End Sub

End Class

Public Class QueryRowsResult

    Public ReadOnly Table As SqlTable
    Public ReadOnly dr As DataRow()

    Public Sub New(ByVal Table As SqlTable, ByVal dr As DataRow())

        Me.Table = Table
        Me.dr = dr

    End Sub

End Class

''' <summary>
''' Base for a sort order on one table; subclasses decide in AddDefault which default sorting they
''' add.
''' </summary>
Public MustInherit Class SqlOrder

    Public TableName As String

    Public Sub New(ByVal TableName As String)

        Me.TableName = TableName

    End Sub

    Public MustOverride Sub AddDefault()

End Class

''' <summary>
''' Holds row references only; removing a row from this list leaves its table untouched.
''' </summary>
Public Class DataRows

    Inherits List(Of DataRow)

    Public Sub New()

    End Sub

    Public Sub New(ByVal Rows As DataRow())

        Me.FromDataRows(Rows)

    End Sub

    ''' <summary>
    ''' Appends in the table's current row order and does not clear what the list already holds.
    ''' </summary>
    Public Sub FromDataTable(ByVal dt As DataTable)

        For Each dr As DataRow In dt.Rows
            Me.Add(dr)
        Next
    End Sub

    Public Sub FromDataRows(ByVal Rows As DataRow())

        For Each dr As DataRow In Rows
            Me.Add(dr)
        Next

    End Sub


    ''' <summary>
    ''' Enumerates a snapshot copy, because removing from a List while enumerating it throws
    ''' InvalidOperationException. Rows in every other state, Detached included, stay in the list.
    ''' </summary>
    Public Sub RemoveDeletedRows()

        Dim Rows As New DataRows
        Rows.AddRange(Me)
        For Each dr As DataRow In Rows
            If dr.RowState = DataRowState.Deleted Then
                Me.Remove(dr)
            End If
        Next

    End Sub

End Class

''' <summary>
''' Holds field names, bare or qualified as Table.Field, that must appear in a select list;
''' AddFields merges the ones for one table into an expression.
''' </summary>
Public Class RequiredDbFields

    Inherits StringCollection

    Public Sub New()

        MyBase.New()

    End Sub

    ''' <summary>
    ''' Expression is ByRef, so a Nothing expression comes back as "". With TableName "Cust": "Name"
    ''' becomes "Cust.Name", "cust.Id" is kept as written, and "Ord.Id" is skipped because it
    ''' belongs to another table. Returns True if at least one field was actually added.
    ''' </summary>
    Public Function AddFields(ByVal TableName As String, ByRef Expression As String) As Boolean

        If Expression Is Nothing Then
            Expression = String.Empty
        End If

        Dim Result As Boolean

        For Each ValueField As String In Me

            If ValueField > String.Empty Then

                If Not ValueField.StartsWith(TableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
                    ' Any other dotted name counts as qualified for a different table and is
                    ' dropped by emptying it.
                    If ValueField.IndexOf(".") < 0 Then
                        ValueField = TableName & "." & ValueField
                    Else
                        ValueField = String.Empty
                    End If
                End If

                If ValueField > String.Empty Then
                    If RequiredDbFields.AddSelectField(Expression, ValueField) Then
                        Result = True
                    End If
                End If

            End If

        Next

        Return Result

    End Function

    ''' <summary>
    ''' Checks three spots where the field could already appear: at the very start, after a comma,
    ''' or after a space, as in "DISTINCT Cust.Id" or "Cust.Id, Cust.Name". Appending a comma to
    ''' Expression lets the last entry match too. For "Cust.Id, Cust.Name" and "Cust.Name", the text
    ''' " Cust.Name," is found, so nothing is added and the result is False.
    ''' </summary>
    Public Shared Function AddSelectField(ByRef Expression As String, ByVal FieldName As String) As Boolean

        If Not (Expression & ",").StartsWith(FieldName & ",", StringComparison.CurrentCultureIgnoreCase) AndAlso _
        (Expression & ",").IndexOf("," & FieldName & ",", StringComparison.CurrentCultureIgnoreCase) < 0 AndAlso _
        (Expression & ",").IndexOf(" " & FieldName & ",", StringComparison.CurrentCultureIgnoreCase) < 0 Then
            cc.Add.CommaValue(Expression, FieldName)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Only a Field that implements IRequiredFields contributes; any other object, or a Nothing
    ''' field list for that Year, returns False and leaves Expression unchanged.
    ''' </summary>
    Public Shared Function AddRequiredFields(ByVal Field As Object, ByVal Year As Integer, ByVal TableName As String, ByRef Expression As String) As Boolean

        Dim Result As Boolean

        Dim reqFields As IRequiredFields = TryCast(Field, IRequiredFields)
        If reqFields IsNot Nothing Then
            Dim dbFields As RequiredDbFields = reqFields.GetRequiredDbFields(Year)
            If dbFields IsNot Nothing Then
                Result = dbFields.AddFields(TableName, Expression)
            End If
        End If

        Return Result

    End Function


End Class

''' <summary>
''' Each SqlExpression built from this list copies ParentFilter at construction, so replacing the
''' filter later would not reach existing items.
''' </summary>
Public Class SqlExpressions

	Inherits List(Of SqlExpression)
	
    Public ReadOnly ParentFilter As SqlFilter

    Public Sub New(ByVal Filter As SqlFilter)

        Me.ParentFilter = Filter

    End Sub

End Class


''' <summary>
''' The list constructor sets both Parent and ParentFilter; the filter constructor leaves Parent as
''' Nothing.
''' </summary>
Public MustInherit Class SqlExpression

    Public ReadOnly Parent As SqlExpressions
    Public ReadOnly ParentFilter As SqlFilter

    Public SourceType As SqlFieldSourceTypes
    Public Comparer As ISqlComparer

    Public Sub New(ByVal Parent As SqlExpressions)

        Me.Parent = Parent
        Me.ParentFilter = Parent.ParentFilter

    End Sub

    Public Sub New(ByVal ParentFilter As SqlFilter)

        Me.ParentFilter = ParentFilter

    End Sub

End Class


''' <summary>
''' Mirrors SqlExpressions for sorting: items built from the list copy ParentOrder from it.
''' </summary>
Public Class SqlSortExpressions

	Inherits List(Of SqlSortExpression)

    Public ReadOnly ParentOrder As SqlOrder

    Public Sub New(ByVal Order As SqlOrder)

        Me.ParentOrder = Order

    End Sub

End Class


''' <summary>
''' As with SqlExpression, building from an SqlOrder directly leaves Parent as Nothing.
''' </summary>
Public Class SqlSortExpression

    Public ReadOnly Parent As SqlSortExpressions
    Public ReadOnly ParentOrder As SqlOrder

    Public SourceType As SqlFieldSourceTypes
    Public Comparer As ISqlSortComparer

    Public Sub New(ByVal Parent As SqlSortExpressions)

        Me.Parent = Parent
        Me.ParentOrder = Parent.ParentOrder

    End Sub

    Public Sub New(ByVal ParentOrder As SqlOrder)

        Me.ParentOrder = ParentOrder

    End Sub

End Class


''' <summary>
''' Stores a field name without its own table prefix and rebuilds qualified names on demand; Type
''' starts as String.
''' </summary>
Public Class SqlField

    Public Type As Type
    Public ReadOnly Name As String
	Public ReadOnly ParentFields As SqlFields
    Private mAliasName As String
    Private mText As String

    ''' <summary>
    ''' Trims the name and strips the parent's table prefix, matched case-insensitively. With
    ''' TableName "Cust", "  cust.Id " is stored as "Id", while "Ord.Id" keeps its prefix.
    ''' </summary>
    Public Sub New(ByVal Parent As SqlFields, ByVal Name As String)

        Me.Type = GetType(String)
        Me.ParentFields = Parent

        Name = Name.Trim

        If Name.StartsWith(Parent.TableName & ".", StringComparison.CurrentCultureIgnoreCase) Then
            Name = Name.Substring(Parent.TableName.Length + 1)
        End If

        Me.Name = Name

    End Sub

    Public Property AliasName As String
        Get
            If mAliasName = "" Then
                Return Me.Name
            Else
                Return mAliasName
            End If
        End Get
        Set(ByVal Value As String)
            mAliasName = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds the table only when the parent has one and the name has no dot, so a name kept as
    ''' "Ord.Id" is returned unchanged.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            If Me.ParentFields.TableName > String.Empty AndAlso Me.Name.IndexOf(".") < 0 Then
                Return Me.ParentFields.TableName & "." & Me.Name
            Else
                Return Me.Name
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the parent's alias table name, which already falls back to TableName, and this field's
    ''' alias, which falls back to Name.
    ''' </summary>
    Public ReadOnly Property FullAliasName As String
        Get
            If Me.ParentFields.AliasTableName > "" Then
                Return Me.ParentFields.AliasTableName & "." & Me.AliasName
            Else
                Return Me.AliasName
            End If
        End Get
    End Property

    ''' <summary>
    ''' Display text falls back to Name while unset or empty.
    ''' </summary>
    Public Property Text As String
        Get
            If mText = "" Then
                Return Me.Name
            Else
                Return mText
            End If
        End Get
        Set(ByVal Value As String)
            mText = Value
        End Set
    End Property

End Class


''' <summary>
''' An ordered field list for one table; ToString renders it as a select list and FromString parses
''' one back.
''' </summary>
Public MustInherit Class SqlFields

    Inherits List(Of SqlField)

    Public ReadOnly TableName As String
    Private mAliasTableName As String
    Public IsSelectDistinct As Boolean

    Public Sub New(ByVal TableName As String)

        Me.TableName = TableName

    End Sub

    Public Property AliasTableName As String
        Get
            If Me.mAliasTableName = "" Then
                Return Me.TableName
            Else
                Return Me.mAliasTableName
            End If
        End Get
        Set(ByVal Value As String)
            Me.mAliasTableName = Value
        End Set
    End Property

	public ReadOnly Property IsEmpty As Boolean
		get
			return Count=0
		End get
	end Property
	
    ''' <summary>
    ''' Each overload builds the field against this list, so the table prefix is stripped, then
    ''' appends it and returns it for further setup.
    ''' </summary>
    Public Overridable Overloads Function Add(ByVal Name As String) As SqlField

        Dim Result As New SqlField(Me, Name)
        MyBase.Add(Result)
        Return Result

    End Function

    Public Overridable Overloads Function Add(ByVal Name As String, ByVal Text As String) As SqlField

        Dim Result As New SqlField(Me, Name)
        Result.Text = Text
        MyBase.Add(Result)
        Return Result

    End Function

    Public Overridable Overloads Function Add(ByVal Name As String, ByVal Text As String, ByVal Type As Type) As SqlField

        Dim Result As New SqlField(Me, Name)
        Result.Text = Text
        Result.Type = Type
        MyBase.Add(Result)
        Return Result

    End Function

    ''' <summary>
    ''' Replaces the whole content. "Id, ,Name" yields two fields, because blank pieces are dropped
    ''' after trimming. It calls MyBase.Add directly, so overrides of the Add overloads are not used
    ''' here.
    ''' </summary>
    Public Sub FromString(ByVal Value As String)

        Me.Clear()

        If Value > "" Then

            For Each FieldName As String In Value.Split(","c)
                FieldName = FieldName.Trim
                If FieldName > "" Then
                    Dim Field As New SqlField(Me, FieldName)
                    MyBase.Add(Field)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Same text as ToString.
    ''' </summary>
    Public Function Value() As String

        Return Me.ToString

    End Function

    ''' <summary>
    ''' Joins the FullName values with bare commas. With TableName "Cust" and fields Id and Name,
    ''' this gives "Cust.Id,Cust.Name", or "DISTINCT Cust.Id,Cust.Name" when IsSelectDistinct is
    ''' set. An empty list gives "".
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim Result As String = ""

        For Each Field As SqlField In Me
            If Result > "" Then
                Result &= ","
            End If
            Result &= Field.FullName
        Next

        If Me.IsSelectDistinct Then
            Result = "DISTINCT " & Result
        End If

        Return Result

    End Function

End Class

' DataRowComparer for DataTable sorting.
Public MustInherit Class DataRowComparer
    ''' <summary>
    ''' Must return exactly 1 when x belongs after y; Do.Sort swaps only on 1, so any other positive
    ''' value leaves the pair where it is.
    ''' </summary>
    Public MustOverride Function Compare(ByVal x As DataRow, ByVal y As DataRow) As Integer
End Class

Public Class [Do]
    ' sort a DataTable
    Public Shared Sub Sort(ByVal dt As DataTable, ByVal Comparer As DataRowComparer)
        ' Bubble sort done in place on the table's row collection, moving one row back a position
        ' per swap. Rows 3,1,2 become 1,3,2 and then 1,2,3 in the first pass; a second pass finds
        ' no swap and stops. The cost grows with the square of the row count.
        Dim rows As DataRowCollection = dt.Rows
        Dim z As Integer = rows.Count
        Dim swapped As Boolean
        Do
            swapped = False
            For i As Integer = 1 To z - 1
                Dim cmp As Integer = Comparer.Compare(rows.Item(i - 1), rows.Item(i))
                If cmp = 1 Then
                    Dim newrow As DataRow = rows.Item(i)
                    ' Removing a row drops its values and its state, so both are put back: an
                    ' unchanged row is accepted again, and a modified one gets its original values
                    ' accepted before its current values are set anew.
                    Dim State As DataRowState = newrow.RowState
                    Dim Values As Object() = newrow.ItemArray
                    Dim Originals As Object() = Nothing
                    If State = DataRowState.Modified Then Originals = dt.Columns.Cast(Of DataColumn).Select(Function(c) newrow(c, DataRowVersion.Original)).ToArray
                    rows.RemoveAt(i)
                    newrow.ItemArray = If(Originals, Values)
                    rows.InsertAt(newrow, i - 1)
                    ' Added rows skip AcceptChanges and stay Added. Unchanged and Modified rows
                    ' are accepted, which fixes their Original values, and Modified rows then get
                    ' their current values back.
                    If State <> DataRowState.Added Then newrow.AcceptChanges()
                    If Originals IsNot Nothing Then newrow.ItemArray = Values
                    swapped = True
                End If
            Next
        Loop Until swapped = False
    End Sub
    ' verplaats van _BO.Extentions; deze method is ook nuttig buiten BO's om
    '    ivm kopieren dr uit de ene dt in een andere dt; vergelijk ook met madatatable.assign
    '    d.m.v. addrow en fill
    Public Shared Sub Assign(ByVal OfRow As DataRow, ByVal ToRow As DataRow)
        ' Copies by the target's column names; the source row must have a column of each name or
        ' the indexer throws. Extra source columns are ignored.
        For Each dc As DataColumn In ToRow.Table.Columns
            ToRow(dc) = OfRow(dc.ColumnName)
        Next
    End Sub
    Public Shared Function AssignAndAdd(ByVal OfRow As DataRow, ByVal ToTable As DataTable) As DataRow
        ' Same copy as Assign, into a new row that is then added to ToTable, so the result is in
        ' the Added state.
        Dim Result As DataRow = ToTable.NewRow
        For Each dc As DataColumn In Result.Table.Columns
            Result(dc) = OfRow(dc.ColumnName)
        Next
        ToTable.Rows.Add(Result)
        Return Result
    End Function
    ' Set the DataTableName and TableText (for EFL Dataset use)
    Public Shared Sub SetDataTableName(ByVal dt As DataTable, ByVal TableName As String, ByVal TableText As String)
        ' The table text is stored under the "Text" extended property and header fields under
        ' "HeaderFields", for whatever reads those keys.
        dt.TableName = TableName
        dt.ExtendedProperties("Text") = TableText
    End Sub
    Public Shared Sub SetDataTableName(ByVal dt As DataTable, ByVal TableName As String, ByVal TableText As String, ByVal HeaderFields As DataTableHeaderExtentionFields)
        dt.TableName = TableName
        dt.ExtendedProperties("Text") = TableText
        dt.ExtendedProperties("HeaderFields") = HeaderFields
    End Sub
    Public Shared Sub SetDataTableHeaderFields(ByVal dt As DataTable, ByVal HeaderFields As DataTableHeaderExtentionFields)
        dt.ExtendedProperties("HeaderFields") = HeaderFields
    End Sub
End Class

''' <summary>
''' Static converters that turn row values into typed results, with DBNull and non-numeric input
''' mapped to the type's default.
''' </summary>
Public Class [Get]

    ' onderdeel van [Add]
    Public Shared Function AdoDateTime(ByVal Value As Date) As String

        ' A value at exactly midnight is written with a literal 00:00:00 time; any other value
        ' gets its own hours, minutes and seconds. The text is wrapped in # marks.
        If Value.TimeOfDay.TotalSeconds = 0 Then
            Return Format(Value, "\#yyyy\-MM\-dd\ 00:00:00#")
        Else
            Return Format(Value, "\#yyyy\-MM\-dd\ HH:mm:ss#")
        End If

    End Function

    Public Shared Function AdoDate(ByVal Value As Date) As String

        ' The slashes are escaped, so they stay literal whatever the culture's date separator is.
        Return Format(Value, "\#yyyy\/MM\/dd\#")

    End Function

    Public Shared Function AdoTime(ByVal Value As Date) As String

        Return Format(Value, "#HH:mm:ss#")

    End Function

    ' onderdeel van [Do]
    Public Shared Function IsStrNull(ByVal Value As Object) As Boolean

        ' True for DBNull, for Nothing (which CStr turns into "") and for an empty string.
        Return Not (Not IsDBNull(Value) AndAlso Not CStr(Value) = "")

    End Function

    ' onderdeel van [Do]
    Public Shared Function IsRowDeleted(ByVal Row As DataRow) As Boolean

        ' True for any row without a Current version, which includes deleted rows.
        Return Not Row.HasVersion(DataRowVersion.Current)

    End Function

    ' onderdeel van [Do]
    Public Shared Function IsNumNull(ByVal Value As Object) As Boolean

        ' True for DBNull or for a value equal to zero under late-bound comparison; Nothing also
        ' compares equal to 0.
        Return Not (Not IsDBNull(Value) AndAlso Not Value = 0)

    End Function

    Public Shared Function GetText(ByVal Value As Object) As String

        ' Returns the value converted to String, and "" for DBNull or empty.
        If Not IsDBNull(Value) AndAlso Not CStr(Value) = "" Then
            Return Value
        Else
            Return ""
        End If

    End Function

    Public Shared Function GetText(ByVal dr As DataRow, ByVal FieldName As String) As String

        ' A deleted row has only its Original version, and reading the current one would throw, so
        ' the overloads on a row read Original for deleted rows.
        If dr.RowState <> DataRowState.Deleted Then
            Return GetText(dr(FieldName))
        Else
            Return GetText(dr(FieldName, DataRowVersion.Original))
        End If

    End Function

    Public Shared Function GetDecimal(ByVal Value As Object) As Decimal

        ' A string containing "." goes through Val, which always uses "." as the decimal point, so
        ' "3.75" gives 3.75. Other numeric values convert implicitly, and DBNull or non-numeric
        ' input returns 0.
        If Not IsDBNull(Value) AndAlso IsNumeric(Value) Then
            If TypeOf Value Is String AndAlso Value.ToString.IndexOf(".") >= 0 Then
                Return Val(Value)
            Else
                Return Value
            End If
        End If

    End Function

    Public Shared Function GetDecimal(ByVal dr As DataRow, ByVal FieldName As String) As Decimal

        If dr.RowState <> DataRowState.Deleted Then
            Return GetDecimal(dr(FieldName))
        Else
            Return GetDecimal(dr(FieldName, DataRowVersion.Original))
        End If

    End Function
	
    Public Shared Function GetInteger(ByVal Value As Object) As Integer

        If Not IsDBNull(Value) AndAlso IsNumeric(Value) Then
            ' Any value whose text holds "." goes through Val and is then narrowed to Integer with
            ' banker's rounding, so "2.5" gives 2 and "3.5" gives 4.
            If Value.ToString.IndexOf(".") >= 0 Then
                Return Val(Value)
            Else
                Return Value
            End If
        End If

    End Function

    Public Shared Function GetInteger(ByVal dr As DataRow, ByVal FieldName As String) As Integer

        If dr.RowState <> DataRowState.Deleted Then
            Return GetInteger(dr(FieldName))
        Else
            Return GetInteger(dr(FieldName, DataRowVersion.Original))
        End If

    End Function

    Public Shared Function GetLong(ByVal Value As Object) As Long

        If Not IsDBNull(Value) AndAlso IsNumeric(Value) Then
            ' Same rule as GetInteger, narrowed to Long instead.
            If Value.ToString.IndexOf(".") >= 0 Then
                Return Val(Value)
            Else
                Return Value
            End If
        End If

    End Function

    Public Shared Function GetLong(ByVal dr As DataRow, ByVal FieldName As String) As Long

        If dr.RowState <> DataRowState.Deleted Then
            Return GetLong(dr(FieldName))
        Else
            Return GetLong(dr(FieldName, DataRowVersion.Original))
        End If

    End Function

    Public Shared Function GetBoolean(ByVal Value As Object) As Boolean

        ' Numeric values convert implicitly, zero to False and anything else to True; DBNull and
        ' non-numeric input return False.
        If Not IsDBNull(Value) AndAlso IsNumeric(Value) Then
            Return Value
        End If

    End Function

    Public Shared Function GetBoolean(ByVal dr As DataRow, ByVal FieldName As String) As Boolean

        If dr.RowState <> DataRowState.Deleted Then
            Return GetBoolean(dr(FieldName))
        Else
            Return GetBoolean(dr(FieldName, DataRowVersion.Original))
        End If

    End Function

    Public Shared Function GetDate(ByVal Value As Object) As Date

        ' AndAlso binds tighter than OrElse, so this reads as "not DBNull, or numeric and equal to
        ' 0". When the condition fails, the default Date is returned.
        If Not IsDBNull(Value) OrElse IsNumeric(Value) AndAlso Value = 0 Then
            Return Value
        End If

    End Function

    Public Shared Function GetDate(ByVal dr As DataRow, ByVal FieldName As String) As Date

        If dr.RowState <> DataRowState.Deleted Then
            Return GetDate(dr(FieldName))
        Else
            Return GetDate(dr(FieldName, DataRowVersion.Original))
        End If

    End Function

	' Added function to retrieve bag
    Public Shared Function GetBag(ByVal Value As Object) As Data.Bag

        ' DBNull gives a Bag built with no argument; any other value is passed in as text.
        If Not IsDBNull(Value)Then
            Return New Data.Bag(CStr(Value))
        Else
            Return new Data.Bag
        End If

    End Function

    Public Shared Function GetBag(ByVal Row As DataRow, ByVal TableName As String, ByVal FieldName As String) As Data.Bag

        ' Prefers a column named "Table.Field" when the row's table has one. With "Order" and
        ' "Note", it reads "Order.Note" if that column exists and "Note" otherwise.
        If Row.Table.Columns.Contains(TableName & "." & FieldName) Then
            FieldName = TableName & "." & FieldName
        End If
        Return GetBag(Row(FieldName))

    End Function

End Class

Public Class [To]

    Public Shared Function [String](ByVal Row As DataRow) As String

        Dim Result As String = ""

        ' One "ColumnName: value" line per column, joined by CRLF; DBNull leaves nothing after the
        ' colon.
        For Each Col As DataColumn In Row.Table.Columns
            If Result > "" Then
                Result &= vbCrLf
            End If
            Result &= Col.ColumnName & ": "
            Dim Value As Object = Row(Col)
            If Not IsDBNull(Value) Then
                Result &= Value.ToString
            End If
        Next

        Return Result

    End Function

    Public Shared Function SqlQueryDate(ByVal [Date] As DateTime) As String

        ' Keeps only the date part, as quoted yyyyMMdd digits; the time of day is dropped.
        Return "'" & [Date].ToString("yyyyMMdd") & "'"

    End Function

End Class
End Namespace
