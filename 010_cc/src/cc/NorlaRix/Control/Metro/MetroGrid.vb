' MetroGrid binds a DataTable to a DataGridView-based grid, styles its columns by value type and
' tracks one selected row by index. That index can also be read or set as a DataRow or by the text
' of a "Name" column. SetData clears the grid, stores the table and binds it. Binding runs
' OnColumnAdded, which sets captions and fonts, and OnRowsAdded, which raises the cancellable add
' events. SetColumnWidth then sizes the columns, and the first GotFocus afterwards re-renders the
' rows. Entering a row raises the cancellable select events and updates the stored index, which
' every selection setter also routes through SelectedRowIndex.
Namespace cc.NorlaRix.Control.Metro

''' <remarks>
''' 常用操作说明
''' 
''' 置入數據表：方法 SetData(DataTable As DataTable)
''' 索引行： 屬性 SelectedRowIndex
''' 選定表中行：屬性 SelectedDataRow
''' </remarks>
''' 
Public Class MetroGrid

    ''' <summary>
    ''' Runs the parameterless constructor first, then registers with the designer container so that
    ''' disposing the container also disposes this grid.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#Region " 定數"
    ''' <summary>
    ''' The table last given to SetData; OnColumnAdded and the selection properties read its Columns
    ''' and Rows, so they expect SetData to have run.
    ''' </summary>
    Private DataTable As DataTable
    ''' <summary>
    ''' True from the end of SetData until the next GotFocus or Clear, so the re-render in the focus
    ''' handler runs once per binding.
    ''' </summary>
    Private IsAfterSet As Boolean
#End Region

#Region " 實例變數 "
    ''' <summary>
    ''' Index of the selected grid row, -1 for none; written by OnRowEnter and the SelectedRowIndex
    ''' setter, and forced back to -1 by the getter once the grid is empty.
    ''' </summary>
    Private mSelectedRowIndex As Integer = -1
#End Region

#Region " 外露方法屬性 "

    ''' <summary>
    ''' Applies a fixed read-only, single-selection look with displayed-cell column sizing; it binds
    ''' no data.
    ''' </summary>
    Public Sub Fill()
        AllowUserToAddRows = False
        MultiSelect = False
        AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.SystemColors.InactiveBorder
        AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        [ReadOnly] = True
    End Sub

    ''' <summary>
    ''' 清除 DataTable 及 Data
    ''' </summary>
    Public Sub Clear()
        ' Unbinding first lets the Rows and Columns clears below run, since DataGridView refuses
        ' to clear rows programmatically while bound.
        Me.DataSource = Nothing
        ' mSelectedRowIndex is not reset here; the SelectedRowIndex getter reports -1 once Rows is
        ' empty.
        UnSelectAll()
        Me.Rows.Clear()
        Me.Columns.Clear()
        ' Set to None first, so the next assignment is always a real change of value and is
        ' applied again (the enum has no valid zero value).
        AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        IsAfterSet = False
    End Sub

    ''' <summary>
    ''' 解除所有選取行
    ''' </summary>
    Private Sub UnSelectAll()
        For Each Row As DataGridViewRow In SelectedRows
            Row.Selected = False
        Next
    End Sub

    ''' <summary>
    ''' 置入數據表
    ''' </summary>
    ''' <param name="DataTable">數據表</param>
    Public Sub SetData(ByVal DataTable As DataTable)
        ' Layout stays suspended across clearing, binding and width sizing, so the grid lays out
        ' once at ResumeLayout.
        SuspendLayout()
        Clear()
        ' Stored before DataSource is assigned, because binding raises OnColumnAdded, which reads
        ' captions from this table.
        Me.DataTable = DataTable
        ' Bound without the new-row line that Fill takes away: Mono sizes each new column over that row,
        ' which has no cell for it yet, when SetData comes first.
        AllowUserToAddRows = False
        ' Binding creates the columns, then the rows, running OnColumnAdded and OnRowsAdded for
        ' them.
        Me.DataSource = DataTable
        SetColumnWidth()
        ResumeLayout()
        ' Set last, so the re-render in the focus handler only follows a finished bind.
        IsAfterSet = True
    End Sub

    ''' <summary>
    ''' 获得焦点后，渲染
    ''' </summary>
    Private Sub MetroGrid_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' The flag is cleared before the work, so later focus changes skip it; an empty grid does
        ' nothing.
        If IsAfterSet Then
            IsAfterSet = False
            If Rows.Count > 0 Then
                ' Shrinking row 0 by one pixel and restoring it, with [Do].Events called in
                ' between, makes the grid lay its rows out again after binding.
                Rows(0).Height -= 1
                [Do].Events()
                Rows(0).Height += 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' 離開此表
    ''' </summary>
    Public Sub Quit()
        ' The control is disposed and cannot be used afterwards.
        Dispose()
    End Sub

    ''' <summary>
    ''' 自動設定行寬
    ''' </summary>
    Private Sub SetColumnWidth()
        For Each Column As DataGridViewColumn In Columns
            ' Each column takes the grid-wide sizing mode and starts at its preferred width for
            ' that mode, measured without a fixed height.
            Column.AutoSizeMode = AutoSizeColumnsMode
            Column.Width = Column.GetPreferredWidth(AutoSizeColumnsMode, False)

            ' Integer columns are centred and Decimal columns right-aligned, both in Arial at
            ' DefaultFontSize; this replaces the style from OnColumnAdded, and other types keep
            ' that style.
            If Column.ValueType Is GetType(Integer) Then
                Dim DataGridViewCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
                DataGridViewCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                DataGridViewCellStyle.Font = New System.Drawing.Font("Arial", DefaultFontSize)
                Column.DefaultCellStyle = DataGridViewCellStyle

            ElseIf Column.ValueType Is GetType(Decimal) Then
                Dim DataGridViewCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
                DataGridViewCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DataGridViewCellStyle.Font = New System.Drawing.Font("Arial", DefaultFontSize)
                Column.DefaultCellStyle = DataGridViewCellStyle
            End If
        Next
    End Sub

    ''' <summary>
    ''' 是否有許擇行
    ''' </summary>
    Public ReadOnly Property HasSelectedRow() As Boolean
        Get
            ' Both checks are needed, because mSelectedRowIndex can still hold an old index after
            ' the rows are gone.
            Return Rows.Count > 0 AndAlso mSelectedRowIndex >= 0
        End Get
    End Property

    ''' <summary>
    ''' 選取行之索引
    ''' </summary>
    Public Property SelectedRowIndex() As Integer
        Get
            If Rows.Count = 0 Then
                mSelectedRowIndex = -1
            End If
            Return mSelectedRowIndex
        End Get
        Set(Index As Integer)
            ' The value is stored before the grid is touched; only Selected is changed, so the
            ' current row does not move and OnRowEnter is not raised.
            mSelectedRowIndex = Index
            ' A non-negative index must be below Rows.Count or Rows(Index) throws; a negative one
            ' deselects every row.
            If Index >= 0 Then
                Rows(Index).Selected = True
            Else
                ' With 3 rows Count is 2, so rows 0 to 2 are checked; the parameter Index doubles
                ' as the loop variable.
                Dim Count As Integer = Rows.Count - 1
                For Index = 0 To Count
                    If Rows(Index).Selected Then
                        Rows(Index).Selected = False
                    End If
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' 取得或設定選取行裡的資料行內容 之 Name 項目
    ''' 若未有 Name 項目，則取 RowIndex
    ''' </summary>
    Public Property SelectedRowName() As String
        Get
            ' With a "Name" column this gives that cell's text, otherwise the index as text, for
            ' example "2"; with nothing selected it gives Nothing.
            If HasSelectedRow Then
                If DataTable.Columns.Contains("Name") AndAlso SelectedDataRow IsNot Nothing Then
                    Return SelectedDataRow("Name").ToString
                Else
                    Return SelectedRowIndex.ToString
                End If
            Else
                Return Nothing
            End If
        End Get
        Set(Name As String)
            ' A string comparison that is true for any non-empty text, so both Nothing and ""
            ' clear the selection.
            If Name > "" Then
                If DataTable.Columns.Contains("Name") Then
                    Dim Count As Integer = DataTable.Rows.Count - 1
                    ' The first row whose Name text matches is selected; if none matches, the
                    ' selection is left as it was.
                    For Index = 0 To Count
                        Dim DataRow As DataRow = Me.DataRow(Index)
                        If Not IsDBNull(DataRow("Name")) AndAlso DataRow("Name").ToString = Name Then
                            SelectedRowIndex = Index
                            Exit For
                        End If
                    Next
                Else
                    ' Without a "Name" column the text is read as a number: "3" selects row 3, and
                    ' "abc" gives Val 0 and selects row 0.
                    SelectedRowIndex = Val(Name)
                End If

            Else
                SelectedRowIndex = -1
            End If
        End Set
    End Property

    Public Property SelectedDataRow() As DataRow
        Get
            ' Gives Nothing when nothing is selected or when the index is at or beyond the table's
            ' row count.
            If (SelectedRowIndex >= 0 AndAlso DataTable.Rows.Count > SelectedRowIndex) Then
                Return DataRow(SelectedRowIndex)
            Else
                Return Nothing
            End If
        End Get
        Set(DataRow As DataRow)
            If DataRow IsNot Nothing Then
                ' With a "Name" column, rows are matched by Name text, so a different row with the
                ' same name selects the first local match; the given row must have a "Name" column
                ' too.
                If DataTable.Columns.Contains("Name") Then
                    Dim Name As String = DataRow("Name").ToString
                    Dim Count As Integer = DataTable.Rows.Count - 1
                    For Index = 0 To Count
                        Dim xDataRow As DataRow = Me.DataRow(Index)
                        If Not IsDBNull(xDataRow("Name")) AndAlso xDataRow("Name").ToString = Name Then
                            SelectedRowIndex = Index
                            Exit For
                        End If
                    Next
                Else
                    Dim Count As Integer = DataTable.Rows.Count - 1
                    For Index = 0 To Count
                        ' Without a "Name" column, Is compares references, so only a row that is
                        ' bound in this grid is found.
                        If Me.DataRow(Index) Is DataRow Then
                            SelectedRowIndex = Index
                            Exit For
                        End If
                    Next
                End If
            Else
                ' Assigning Nothing clears the selection.
                SelectedRowIndex = -1
            End If
        End Set
    End Property

#End Region

#Region " 屬性 "
    <System.ComponentModel.Category("Advanced"), System.ComponentModel.Browsable(True)> _
    Public Property AlternatingRowColor() As System.Drawing.Color
        Get
            Return mAlternatingRowColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The setter writes straight into the alternating-row style; the backing field only
            ' returns what was last set through this property.
            mAlternatingRowColor = Value
            Me.AlternatingRowsDefaultCellStyle.BackColor = Value
        End Set
    End Property
    Private mAlternatingRowColor As System.Drawing.Color

    <System.ComponentModel.Category("Advanced")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property DefaultRowHeight() As Integer
        Get
            Return mDefaultRowHeight
        End Get
        Set(ByVal Value As Integer)
            mDefaultRowHeight = Value
            ' RowTemplate affects rows created after the assignment; the initial 32 reaches
            ' RowTemplate only once this setter runs.
            Me.RowTemplate.Height = Value
        End Set
    End Property
    Private mDefaultRowHeight As Integer = 32

    <System.ComponentModel.Category("Advanced")> _
    <System.ComponentModel.Browsable(True)> _
    Public Property DefaultFontSize() As Single
        Get
            Return mDefaultFontSize
        End Get
        Set(ByVal Value As Single)
            ' Read when columns are added or sized, so a change does not restyle columns that
            ' already exist.
            mDefaultFontSize = Value
        End Set
    End Property
    Private mDefaultFontSize As Single = 11

#End Region

#Region " 取數 "
    ''' <summary>
    ''' 取得指定行之資料行
    ''' </summary>
    Private Function DataRow(ByVal RowIndex As Integer) As DataRow
        ' When bound to a DataTable each DataBoundItem is a DataRowView; Row is resolved at run
        ' time, and an unbound row has no item here.
        Return Rows(RowIndex).DataBoundItem.Row
    End Function

#End Region

    ''' <summary>
    ''' 新增行之前
    ''' </summary>
    Protected Overrides Sub OnRowsAdded(e As DataGridViewRowsAddedEventArgs)
        ' Only the first added row, e.RowIndex, is wrapped, even when e.RowCount is larger.
        Dim Args As MetroGridRowBeforeEventArgs = New MetroGridRowBeforeEventArgs(e.RowIndex, DataRow(e.RowIndex))
        DoBeforeAddRow(Args)
        ' A cancel skips the base RowsAdded event and AfterAddRow; the row stays, since it is
        ' already in Rows when this runs.
        If Not Args.Cancel Then
            MyBase.OnRowsAdded(e)
            ' The after event gets the same args object, so it sees any Cancel value and row the
            ' before handlers saw.
            DoAfterAddRow(Args)
        End If
    End Sub

    Protected Overrides Sub OnColumnAdded(e As System.Windows.Forms.DataGridViewColumnEventArgs)
        ' Assumes grid column index equals table column index, as with the columns generated by
        ' SetData.
        If DataTable.Columns.Item(e.Column.Index).Caption > "" Then
            e.Column.HeaderText = DataTable.Columns.Item(e.Column.Index).Caption
        End If
        ' Integer columns are centred; every other column gets only the Arial font, which
        ' SetColumnWidth later overrides for Integer and Decimal.
        If e.Column.ValueType Is GetType(Integer) Then
            Dim DataGridViewCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
            DataGridViewCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridViewCellStyle.Font = New System.Drawing.Font("Arial", DefaultFontSize)
            e.Column.DefaultCellStyle = DataGridViewCellStyle
        Else
            Dim DataGridViewCellStyle As DataGridViewCellStyle = New DataGridViewCellStyle
            DataGridViewCellStyle.Font = New System.Drawing.Font("Arial", DefaultFontSize)
            e.Column.DefaultCellStyle = DataGridViewCellStyle

        End If

        MyBase.OnColumnAdded(e)
    End Sub

    ''' <summary>
    ''' 選取行之前
    ''' </summary>
    Protected Overrides Sub OnRowEnter(e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' While it removes a bound row, Mono enters a row whose item the list has already lost; it is not chosen.
        If Rows(e.RowIndex).DataBoundItem Is Nothing Then Return
        ' A cancel keeps the previous mSelectedRowIndex and skips the base RowEnter event and
        ' AfterSelectRow.
        Dim Args As MetroGridRowBeforeEventArgs = New MetroGridRowBeforeEventArgs(e.RowIndex, DataRow(e.RowIndex))
        DoBeforeSelectRow(Args)
        If Not Args.Cancel Then
            mSelectedRowIndex = e.RowIndex
            MyBase.OnRowEnter(e)
            DoAfterSelectRow(Args)
        End If
    End Sub

    Protected Overrides Sub OnRowLeave(e As System.Windows.Forms.DataGridViewCellEventArgs)
        MyBase.OnRowLeave(e)
    End Sub

#Region " 非同步發生事件 "

    ''' <summary>
    ''' Each Do wrapper raises its event and passes any handler exception to [Do].Msg with its own
    ''' name, so the exception does not escape into adding or selecting; Cancel keeps whatever a
    ''' handler set before throwing.
    ''' </summary>
    Public Sub DoBeforeAddRow(e As MetroGridRowBeforeEventArgs)
        Try
            RaiseEvent BeforeAddRow(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeAddRow", ex)
        End Try
    End Sub

    Public Sub DoAfterAddRow(e As MetroGridRowEventArgs)
        Try
            RaiseEvent AfterAddRow(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterAddRow", ex)
        End Try
    End Sub

    Public Sub DoBeforeSelectRow(e As MetroGridRowBeforeEventArgs)
        Try
            RaiseEvent BeforeSelectRow(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeSelectRow", ex)
        End Try
    End Sub

    Public Sub DoAfterSelectRow(e As MetroGridRowEventArgs)
        Try
            RaiseEvent AfterSelectRow(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterSelectRow", ex)
        End Try
    End Sub

#End Region

#Region " 事件 "

    ''' <summary>
    ''' Before events get MetroGridRowBeforeEventArgs, whose Cancel a handler may set, and the
    ''' matching After event receives the same object.
    ''' </summary>
    Public Event BeforeAddRow(sender As Object, e As MetroGridRowBeforeEventArgs)
    Public Event AfterAddRow(sender As Object, e As MetroGridRowEventArgs)
    Public Event BeforeSelectRow(sender As Object, e As MetroGridRowBeforeEventArgs)
    Public Event AfterSelectRow(sender As Object, e As MetroGridRowEventArgs)
    Public Event AfterDoubleClick(sender As Object, e As MetroGridRowEventArgs)

    Private Sub MetroGrid_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Me.CellDoubleClick
        ' The header row gives RowIndex -1 and is ignored; this event is raised without a wrapper,
        ' so handler exceptions propagate.
        If e.RowIndex >= 0 Then
            Dim Args As MetroGridRowEventArgs = New MetroGridRowEventArgs(e.RowIndex, DataRow(e.RowIndex))
            RaiseEvent AfterDoubleClick(Me, Args)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' RowIndex and dataRow are read-only fields, set once by the constructor.
''' </summary>
Public Class MetroGridRowEventArgs
    Inherits EventArgs

    Public Sub New(RowIndex As Integer, dataRow As DataRow)
        Me.RowIndex = RowIndex
        Me.dataRow = dataRow
    End Sub

    Public ReadOnly RowIndex As Integer
    Public ReadOnly dataRow As DataRow

    Public ReadOnly Property Name As String
        Get
            ' Gives the Name text when the row's table has that column, else the index as text,
            ' for example "4", else an empty string.
            If dataRow IsNot Nothing AndAlso dataRow.Table.Columns.Contains("Name") Then
                Return dataRow("Name").ToString
            ElseIf RowIndex >= 0 Then
                Return RowIndex.ToString
            Else
                Return String.Empty
            End If
        End Get
    End Property
End Class

Public Class MetroGridRowBeforeEventArgs
    Inherits MetroGridRowEventArgs

    ''' <summary>
    ''' 是否取消此項動作
    ''' </summary>
    Public Cancel As Boolean

    Public Sub New(RowIndex As Integer, dataRow As DataRow)
        MyBase.New(RowIndex, dataRow)
    End Sub
End Class

End Namespace
