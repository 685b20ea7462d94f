' Models a fixed-width record file in which each row is one string and each column owns a run of
' characters in it. Columns keeps column sizes by name and derives a column's offset by adding the
' sizes of the columns enumerated before it. Row.ValueOf reads and writes a field by cutting out
' or splicing in that run. Field wraps one column of one row, converts through an optional
' assigner and offers typed views, raising before and after events when the table asks for them.
' Fields builds a row's Field objects from the columns of its record type.
Option Compare Text

Imports cc.NorlaRix
Imports System.Text

Namespace NorlaRix.Files.Random
    Public Class RandomFile
        Inherits Table
        Public Sub New(ByVal File As Data.File)
            MyBase.New(File)
        End Sub
    End Class
    Public Class Column
        Implements IColumn
        Private mAssigner As IFieldAssigner(Of String, Object)
        ''' <summary>
        ''' Mirrors whether the assigner is non-Nothing, so Field tests a flag before converting.
        ''' </summary>
        Private mHasAssigner As Boolean

        ''' <summary>
        ''' Size goes through the Size setter, so a size of zero or less leaves the column at size
        ''' 0.
        ''' </summary>
        Public Sub New(ByVal Columns As IColumns, ByVal Name As String,
                       ByVal Size As Int32)
            MyBase.New()
            mColumns = Columns
            Me.Name = Name
            Me.Size = Size
        End Sub

        Public Sub New(ByVal Columns As IColumns)
            MyBase.New()
            mColumns = Columns
        End Sub

        Public Property Assigner As IFieldAssigner(Of String, Object) Implements IColumn.Assigner
            Get
                Return mAssigner
            End Get
            Set(ByVal value As IFieldAssigner(Of String, Object))
                mAssigner = value
                mHasAssigner = Not IsNothing(value)
            End Set
        End Property

        Public ReadOnly Property HasAssigner As Boolean Implements IColumn.HasAssigner
            Get
                Return mHasAssigner
            End Get
        End Property


        Private mName As String
        Public Property Name As String Implements IColumn.Name
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Private mText As String
        Public Property Text As String Implements IColumn.Text
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = value
            End Set
        End Property


        ''' <summary>
        ''' Gives a one-based start, because Columns.StartPositionOf returns a zero-based offset.
        ''' With columns A(3), B(5) and C(2), column C starts at 9. A name Columns does not know
        ''' yields 0.
        ''' </summary>
        Public ReadOnly Property StartPosition As Int32 Implements IColumn.StartPosition
            Get
                Return Columns.StartPositionOf(Name) + 1
            End Get
        End Property

        Private mSize As Int32
        Public Property Size As Int32 Implements IColumn.Size
            Get
                Return mSize
            End Get
            Set(ByVal value As Int32)
                ' Sizes of zero or less are ignored and the previous size is kept.
                If value > 0 Then
                    mSize = value
                End If
            End Set
        End Property

        Private mColumns As IColumns
        Public ReadOnly Property Columns As IColumns Implements IColumn.Columns
            Get
                Return mColumns
            End Get
        End Property


        Public Sub FromBox(ByVal Box As Data.DataBox) Implements IColumn.FromBox
            Me.Size = Box.Value("Size")
        End Sub
        Public Sub FromXml(ByVal XmlString As String) Implements IColumn.FromXml
            Dim Box As New Data.DataBox("Box")
            Box.FromXml(XmlString)
            FromBox(Box)
        End Sub
        ''' <summary>
        ''' Writes a box named after the column that holds only Size as text; FromBox and FromXml
        ''' read only that value back, so name, text, format flag and description do not travel.
        ''' </summary>
        Public Function ToBox() As Data.DataBox Implements IColumn.ToBox
            Dim Box As New Data.DataBox(Name)
            Box.Value("Size") = Size.ToString()
            Return Box
        End Function
        Public Function ToXml() As String Implements IColumn.ToXml
            Return ToBox.ToXml
        End Function

        Public Property FormatFlag As String Implements IColumn.FormatFlag

        Public Property Description As String Implements IColumn.Description

    End Class
    Public Class Columns
        Inherits Dictionary(Of String, IColumn)
        Implements IColumns
        Friend mTable As ITable
        Public Sub New(ByVal Table As ITable)
            MyBase.new()
            mTable = Table
        End Sub

        Public ReadOnly Property StartPositionOf(ByVal Name As String) As Int32 Implements IColumns.StartPositionOf
            Get
                ' Adds up the sizes of the columns enumerated before the match, giving a
                ' zero-based offset: for A(3), B(5) and C(2), C is at 8 and A at 0. The key check
                ' uses the dictionary's own comparison, while the loop compares lower-cased names.
                ' An unknown name gives -1.
                If Me.ContainsKey(Name) Then

                    For Each Column As IColumn In Me.Values
                        If Column.Name.ToLower = Name.ToLower Then
                            Exit For
                        End If
                        StartPositionOf += Column.Size
                    Next
                Else
                    StartPositionOf = -1
                End If
            End Get
        End Property

        ''' <summary>
        ''' Size is narrowed to Int32 for the column, so a value beyond that range throws. A name
        ''' already present makes Dictionary.Add throw an ArgumentException.
        ''' </summary>
        Public Function NewCol(ByVal Name As String, ByVal Size As Int64) As IColumn Implements IColumns.NewCol
            Dim Column As IColumn
            Column = New Column(Me, Name, Size)
            Me.Add(Name, Column)
            Return Column
        End Function
        Public Function NewCol(ByVal Name As String, ByVal Size As Int64, FormatFlag As String, Description As String) As IColumn Implements IColumns.NewCol
            Dim Column As IColumn
            Column = NewCol(Name, Size)
            Column.FormatFlag = FormatFlag
            Column.Description = Description
            Return Column
        End Function

        ''' <summary>
        ''' Returns Nothing for an unknown name instead of throwing like the default indexer.
        ''' </summary>
        Public ReadOnly Property Column(ByVal Name As String) As IColumn
            Get
                If Me.ContainsKey(Name) Then
                    Column = Me.Item(Name)
                Else
                    Column = Nothing
                End If
            End Get
        End Property


        Public ReadOnly Property Table As ITable Implements IColumns.Table
            Get
                Return mTable
            End Get
        End Property

        ''' <summary>
        ''' Total width of a record, found by summing all column sizes: 10 for A(3), B(5) and C(2),
        ''' and 0 with no columns.
        ''' </summary>
        Public ReadOnly Property RecordLen As Int32 Implements IColumns.RecordLen
            Get
                For Each Column As IColumn In Me.Values
                    RecordLen += Column.Size
                Next
            End Get
        End Property
    End Class
    Public Class Field
        Implements IField

        Private mColumn As IColumn
        Private mRow As IRow

        Friend Sub New(ByVal Column As IColumn, ByVal Row As IRow)
            mColumn = Column
            mRow = Row
        End Sub

        Public ReadOnly Property Column As IColumn Implements IField.Column
            Get
                Return mColumn
            End Get
        End Property
        Public ReadOnly Property Row As IRow Implements IField.Row
            Get
                Return mRow
            End Get
        End Property

        ''' <summary>
        ''' Reads the row's text for this column through IRow.Value, then lets the assigner, if any,
        ''' turn it into the value handed out.
        ''' </summary>
        Public Property Value As String Implements IField.Value
            Get
                Value = Row.Value(Name)
                If mColumn.HasAssigner Then
                    Value = mColumn.Assigner.FromField(Value)
                End If
            End Get
            Set(ByVal value As String)
                ' Without events the value goes straight through the assigner into the row. With
                ' events, the order is BeforeSetValue, the table's DoBeforeSetValue, the write,
                ' DoAfterSetValue, then AfterSetValue. Cancel set in either before step stops the
                ' write and both after notifications. The event args hold the value before the
                ' assigner converts it. The table must be a Random.Table for the casts to succeed.
                If Not Row.Table.IsFireEvents Then
                    If mColumn.HasAssigner Then
                        value = mColumn.Assigner.ToField(value)
                    End If
                    Row.Value(Name) = value
                Else
                    Dim e As New RandomFieldValueBeforeEventArgs(Me, value)
                    RaiseEvent BeforeSetValue(Me, e)
                    If Not e.Cancel Then
                        DirectCast(Row.Table, Random.Table).DoBeforeSetValue(e)
                    End If
                    If Not e.Cancel Then
                        If mColumn.HasAssigner Then
                            value = mColumn.Assigner.ToField(value)
                        End If
                        Row.Value(Name) = value
                        DirectCast(Row.Table, Random.Table).DoAfterSetValue(e)
                        RaiseEvent AfterSetValue(Me, e)
                    End If
                End If
            End Set
        End Property
        Public Event BeforeSetValue(ByVal sender As Object, ByVal e As RandomFieldValueBeforeEventArgs)
        Public Event AfterSetValue(ByVal sender As Object, ByVal e As RandomFieldValueEventArgs)

        Public Function ToBox() As Data.DataBox Implements IField.ToBox
            Return Nothing
        End Function
        Public Function ToXml() As String Implements IField.ToXml
            Return Nothing
        End Function
        Public Sub FromBox(ByVal Box As Data.DataBox) Implements IField.FromBox

        End Sub
        Public Sub FromXml(ByVal XmlString As String) Implements IField.FromXml

        End Sub
        Public Function AnsiOf(ByVal Text As String) As String Implements IField.AnsiOf
            Return cc.NorlaRix.Text.Encoding.AnsiOf(Text)
        End Function
        Public ReadOnly Property Name As String Implements IField.Name
            Get
                Return Column.Name
            End Get
        End Property
        Public Function OemOf(ByVal Text As String) As String Implements IField.OemOf
            Return cc.NorlaRix.Text.Encoding.OemOf(Text)
        End Function
        Public Property ZeroValue As String Implements IField.ZeroValue
            Get
                Return Value
            End Get
            Set(ByVal value As String)
                ' Turns the input into a number before padding: empty or Nothing becomes 0 through
                ' Val, and a numeric string goes through Decimal. A non-numeric string is reported
                ' through [Do].Msg and kept as it is.
                If value = Nothing Then
                    value = String.Empty
                End If
                If Not IsNumeric(value) AndAlso value > "" Then
                    [Do].Msg("value not numeric")
                    value = value
                ElseIf IsNumeric(value) Then
                    value = CDec(value)
                Else
                    value = Val(value)
                End If
                ' Pads with zeros to the column width and keeps a leading minus in front. With
                ' size 5, 42 becomes 00042, -7 becomes -0007 and an empty value 00000. The row's
                ' setter cuts a longer value to the width.
                If Not value.StartsWith("-") Then
                    Me.Value = value.PadLeft(Column.Size, "0")
                Else
                    Me.Value = "-" & value.Substring(1).PadLeft(Column.Size - 1, "0")
                End If
            End Set
        End Property

        Public Property UpperValue As String Implements IField.UpperValue
            Get
                Dim sValue As String = Value
                If sValue > "" Then
                    Return Value.ToUpper
                Else
                    Return sValue
                End If
            End Get
            Set(ByVal value As String)
                If value > "" Then
                    value = value.ToUpper
                End If
                Me.Value = value
            End Set
        End Property
        Public Property IntegerValue As Int32 Implements IField.IntegerValue
            Get
                ' Val reads the leading number and ignores the rest, so 12abc gives 12 and an
                ' empty value 0.
                Return Val(Value)
            End Get
            Set(ByVal value As Int32)
                Me.Value = value.ToString
            End Set
        End Property
        Public Property LongValue As Int64 Implements IField.LongValue
            Get
                ' A non-numeric value returns the default 0; a numeric one is rounded through
                ' Decimal to a whole number, so 12.7 gives 13.
                If IsNumeric(Value) Then
                    Return CLng(CDec(Value))
                End If
            End Get
            Set(ByVal value As Int64)
                Me.Value = value.ToString
            End Set
        End Property

        Public Property BoolValue As Boolean Implements IField.BoolValue
            Get
                ' Any nonzero leading number counts as True; empty, 0 or plain text give False.
                ' The setter stores 1 or 0.
                If Val(Value) <> 0 Then
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    Me.Value = "1"
                Else
                    Me.Value = "0"
                End If
            End Set
        End Property

        Public Property DecimalValue As Decimal Implements IField.DecimalValue
            Get
                ' Val always expects a period as the decimal separator. The setter therefore
                ' replaces the separator given by Numeric.Number.DecimalSeparator with a period:
                ' when that is a comma, 3,25 is stored as 3.25 and reads back as 3.25.
                Return CDec(Val(Value))
            End Get
            Set(ByVal value As Decimal)
                Me.Value = value.ToString.Replace(Numeric.Number.DecimalSeparator, ".")
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Carries the field and the new value for the set events; Column and Table are looked up
    ''' through the field.
    ''' </summary>
    Public Class RandomFieldValueEventArgs
        Inherits EventArgs
        Public ReadOnly Field As IField
        Public ReadOnly Value As String
        Public Sub New(ByVal Field As IField, ByVal Value As String)
            MyBase.New
            Me.Field = Field
            Me.Value = Value
        End Sub
        Public ReadOnly Property Column As IColumn
            Get
                Return Field.Column
            End Get
        End Property
        Public ReadOnly Property Table As ITable
            Get
                Return Field.Row.Table
            End Get
        End Property
    End Class
    Public Class RandomFieldValueBeforeEventArgs
        Inherits RandomFieldValueEventArgs
        ''' <summary>
        ''' Set by a handler or by the table's DoBeforeSetValue to stop the pending write.
        ''' </summary>
        Public Cancel As Boolean
        Public Sub New(ByVal Field As IField, ByVal Value As String)
            MyBase.New(Field, Value)
        End Sub
    End Class
    Public Class Fields
        Inherits Dictionary(Of String, IField)
        Implements IFields
        Private mRow As IRow
        ''' <summary>
        ''' The fields are created at once from the columns of the row's record type, so columns
        ''' added later do not appear in an existing Fields.
        ''' </summary>
        Public Sub New(ByVal Row As IRow)
            MyBase.new()
            mRow = Row
            CreateFields()
        End Sub

        Friend Sub CreateFields()
            For Each Column As IColumn In Row.Table.Columns(Row.RecordType).Values
                Dim Field As Field = New Field(Column, Row)
                ' Keys are lower-cased, so two column names that differ only in case make Add
                ' throw an ArgumentException. Field lower-cases the name the same way for lookups
                ' and returns Nothing for an unknown one.
                Me.Add(Column.Name.ToLower, Field)
            Next
        End Sub
        Public ReadOnly Property Field(ByVal Name As String) As IField
            Get
                If Me.ContainsKey(Name.ToLower) Then
                    Field = Me.Item(Name.ToLower)
                Else
                    Field = Nothing
                End If
            End Get
        End Property
        Public ReadOnly Property Row As IRow Implements IFields.Row
            Get
                Return mRow
            End Get
        End Property
    End Class
    Public Class Row
        Implements IRow

        Public Sub New(ByVal Table As ITable)
            MyBase.New()
            mTable = Table
        End Sub
        Public Sub New(ByVal Table As ITable, ByVal Data As String)
            MyBase.New()
            mTable = Table
            mRecordType = ""
            mData = Data
        End Sub
        Public Sub New(ByVal Table As ITable, ByVal RecordType As String, ByVal Data As String)
            MyBase.New()
            mTable = Table
            mRecordType = RecordType
            mData = Data
        End Sub
        Private mTable As ITable
        Public ReadOnly Property Table As ITable Implements IRow.Table
            Get
                Return mTable
            End Get
        End Property

        Private mRecordType As String
        Public Property RecordType As String Implements IRow.RecordType
            Get
                ' A Nothing record type is treated as the empty one and stored, so column lookups
                ' always receive a string.
                If mRecordType Is Nothing Then
                    mRecordType = ""
                End If
                Return mRecordType
            End Get
            Set(ByVal value As String)
                mRecordType = value
            End Set
        End Property

        Private mFields As IFields
        Public ReadOnly Property Fields As IFields Implements IRow.Fields
            Get
                ' Fields are created on first access; changing RecordType afterwards does not
                ' rebuild them.
                If mFields Is Nothing Then
                    mFields = New Fields(Me)
                End If
                Return mFields
            End Get
        End Property
        Public Overridable Sub FromBox(ByVal Box As Data.DataBox) Implements IRow.FromBox

        End Sub
        Public Overridable Sub FromXml(ByVal XmlString As String) Implements IRow.FromXml

        End Sub
        Public Overridable Function ToBox() As Data.DataBox Implements IRow.ToBox

        End Function
        Public Overridable Function ToXml() As String Implements IRow.ToXml

        End Function

        Private mData As Object
        Public Property Data As String Implements IRow.Data
            Get
                Return mData
            End Get
            Set(ByVal value As String)
                mData = value
            End Set
        End Property
        Public Property ValueOf(ByVal FieldName As String) As String Implements IRow.Value
            Get
                Dim Field As IField = Fields(FieldName.ToLower)
                ' A blank row is first filled with spaces to the record length of its record type,
                ' so reading a field of an empty row changes Data.
                If Data = "" Then
                    Data = New String(" ", Table.Columns(RecordType).RecordLen)
                End If
                Dim iPosition As Int32 = Table.Columns(RecordType).StartPositionOf(FieldName)
                ' Takes Size characters from the zero-based offset, or fewer when the data ends
                ' early, and trims spaces. With A(3) and B(5), the data 001Smith gives Smith for
                ' B, and 001Sm gives Sm. An unknown name or an offset past the end gives an empty
                ' string.
                If iPosition >= 0 And Data.Length > iPosition Then
                    ValueOf = Data.Substring(iPosition, Math.Min(Field.Column.Size, Data.Length - iPosition)).Trim(" ")
                Else
                    ValueOf = String.Empty
                End If
            End Get
            Set(ByVal value As String)
                ' Splices the new value into the record: it is cut or right-padded with spaces to
                ' the column size and placed between the text before the offset and the text after
                ' the field. With A(3), B(5) and data 001Smith, setting B to Li gives 001Li plus
                ' three spaces, and Johnson is cut to Johns. Data must reach the end of the field,
                ' otherwise Substring throws.
                Dim iLen As Int32 = Fields(FieldName.ToLower).Column.Size
                If Data = "" Then
                    Data = New String(" ", Table.RecordLen)
                End If
                Dim iPos As Int32 = Table.Columns(RecordType).StartPositionOf(FieldName)
                Dim sPre As String = String.Empty
                If iPos > 0 Then
                    sPre = Data.Substring(0, iPos)
                End If
                If value = "" Then
                    value = String.Empty
                End If
                If value.ToString.Length > iLen Then
                    value = value.ToString.Substring(0, iLen)
                ElseIf value.ToString.Length < iLen Then
                    value = value.ToString.PadRight(iLen)
                End If
                Dim sPost As String = Data.Substring(iPos + iLen)
                Data = sPre & value & sPost
            End Set
        End Property

    End Class
    Public Class Rows
        Inherits List(Of IRow)
        Implements IRows
        Friend mTable As ITable
        Public Sub New(ByVal Table As ITable)
            MyBase.New()
            mTable = Table
        End Sub
        Public ReadOnly Property Row(ByVal Index As Int32) As IRow
            Get
                ' An index at or beyond Count returns Nothing, but a negative index still throws
                ' from the list.
                If Me.Count > Index Then
                    Return Me.Item(Index)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        Public ReadOnly Property Table As ITable Implements IRows.Table
            Get
                Return mTable
            End Get
        End Property

    End Class
End Namespace
