Imports System.Data
Imports cc.NorlaRix.DB

''' <summary>013: the SQL and DataSet helpers (DB.*) on a DataTable.</summary>
Public Class Core013DbTests

    Class ByAmount
        Inherits DataRowComparer
        Public Overrides Function Compare(x As DataRow, y As DataRow) As Integer
            Return [Get].GetDecimal(x, "Amount").CompareTo([Get].GetDecimal(y, "Amount"))
        End Function
    End Class

    Class OrderFields
        Inherits SqlFields
        Sub New()
            MyBase.New("Orders")
        End Sub
    End Class

    Shared Function Orders() As DataTable
        Dim T As New DataTable("Orders")
        T.Columns.Add("Id", GetType(Integer))
        T.Columns.Add("Name", GetType(String))
        T.Columns.Add("Amount", GetType(Decimal))
        T.Columns.Add("Paid", GetType(Boolean))
        T.Columns.Add("Day", GetType(Date))
        T.Rows.Add(1, "Rossi", 30.5D, True, New Date(2024, 5, 1))
        T.Rows.Add(2, "Bianchi", 10D, False, New Date(2024, 5, 2))
        T.Rows.Add(3, DBNull.Value, 20D, DBNull.Value, DBNull.Value)
        T.AcceptChanges()
        Return T
    End Function

    <Fact>
    Sub RowValuesAlsoOfDeletedRows()
        Dim T = Orders()
        Dim R = T.Rows(2)
        Assert.Equal("", [Get].GetText(R, "Name"))
        Assert.False([Get].GetBoolean(R, "Paid"))
        Assert.True([Get].IsStrNull(R("Name")))
        Assert.Equal(("3", False), ([Get].GetText(R, "Id"), [Get].IsStrNull(R("Id"))))
        Assert.True([Get].IsNumNull(0))
        Assert.Equal(30.5D, [Get].GetDecimal(T.Rows(0), "Amount"))
        Assert.Equal(12.5D, [Get].GetDecimal("12.5"))
        Assert.Equal(3L, [Get].GetLong(R, "Id"))
        Assert.Equal(New Date(2024, 5, 2), [Get].GetDate(T.Rows(1), "Day"))
        Assert.Equal("Id: 1" & vbCrLf & "Name: Rossi" & vbCrLf & "Amount: 30.5" & vbCrLf & "Paid: True" & vbCrLf & "Day: " & New Date(2024, 5, 1).ToString,
                     cc.NorlaRix.DB.[To].String(T.Rows(0)))
        T.Rows(0).Delete()
        Assert.True([Get].IsRowDeleted(T.Rows(0)))
        Assert.Equal("Rossi", [Get].GetText(T.Rows(0), "Name"))
        Assert.Equal(1, [Get].GetInteger(T.Rows(0), "Id"))
        Dim Rows As New DataRows
        Rows.FromDataTable(T)
        Rows.RemoveDeletedRows()
        Assert.Equal({2, 3}, Rows.Select(Function(x) CInt(x("Id"))))
        Dim Bags As New DataTable
        Bags.Columns.Add("Orders.Options", GetType(String))
        Dim B As New cc.NorlaRix.Data.Bag
        B.TextValue("Color") = "red"
        Bags.Rows.Add(B.ToString)
        Assert.Equal("red", [Get].GetBag(Bags.Rows(0), "Orders", "Options").TextValue("Color"))
    End Sub

    <Fact>
    Sub SortCopyAndSqlText()
        Dim T = Orders()
        T.Rows(2)("Name") = "Verdi"
        [Do].Sort(T, New ByAmount)
        Assert.Equal({2, 3, 1}, T.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("Id"))))
        ' The moved rows keep their states and original values.
        Assert.Equal({DataRowState.Unchanged, DataRowState.Modified, DataRowState.Unchanged}, T.Rows.Cast(Of DataRow).Select(Function(x) x.RowState).ToArray)
        Assert.Equal(DBNull.Value, T.Rows(1)("Name", DataRowVersion.Original))
        Assert.Equal("Rossi", T.Rows(2)("Name"))

        Dim Copy = T.Clone
        Dim Added = [Do].AssignAndAdd(T.Rows(0), Copy)
        Assert.Equal("Bianchi", Added("Name"))
        [Do].Assign(T.Rows(2), Added)
        Assert.Equal(30.5D, Copy.Rows(0)("Amount"))
        [Do].SetDataTableName(Copy, "Copy", "A copy")
        Assert.Equal("A copy", Copy.ExtendedProperties("Text"))

        Assert.Equal("#2024-05-01 00:00:00#", [Get].AdoDateTime(New Date(2024, 5, 1)))
        Assert.Equal("#2024-05-01 13:45:10#", [Get].AdoDateTime(New Date(2024, 5, 1, 13, 45, 10)))
        Assert.Equal("#2024/05/01#", [Get].AdoDate(New Date(2024, 5, 1, 13, 45, 10)))
        Assert.Equal("'20240501'", cc.NorlaRix.DB.[To].SqlQueryDate(New Date(2024, 5, 1, 13, 45, 10)))

        Dim F As New OrderFields
        F.FromString(" Orders.Id, Name,,Cust.Town ")
        F.IsSelectDistinct = True
        Assert.Equal("DISTINCT Orders.Id,Orders.Name,Cust.Town", F.ToString)
        F.AliasTableName = "o"
        Assert.Equal("o.Name", F(1).FullAliasName)

        Dim Required As New RequiredDbFields From {"Id", "Amount", "Cust.Town", "Orders.Name"}
        Dim Expression = "Orders.Id"
        Assert.True(Required.AddFields("Orders", Expression))
        Assert.Equal("Orders.Id, Orders.Amount, Orders.Name", Expression)
        Assert.False(RequiredDbFields.AddSelectField(Expression, "orders.amount"))
    End Sub
End Class
