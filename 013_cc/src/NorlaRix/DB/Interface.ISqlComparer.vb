' Contracts for filtering and sorting DataRow arrays. A filter comparer belongs to an SqlFilter
' and can test one row, return a subset as DataRows, or filter an array passed ByRef, so the
' caller's array may be replaced. A sort comparer belongs to an SqlOrder, is an IComparer(Of
' DataRow) and sorts a row array in a fixed direction. Field interfaces create these comparers
' from compare values and an operator, or from a direction. Both kinds report the field names they
' need, and a value provider yields a row's compare value.
Imports System.Data

Namespace NorlaRix.DB

#Region "Interfaces"

   Public Interface ISqlComparer

      ReadOnly Property Name() As String

      ReadOnly Property ParentFilter() As SqlFilter

      Sub Filter(ByRef Rows() As DataRow)

      Function GetSubSet(ByVal Rows() As DataRow) As DataRows

      Function IsIncluded(Row As DataRow) As Boolean

      Function GetRequiredFieldNames() As Text.StringCollection

   End Interface

   Public Interface ISqlSortComparer
      Inherits IComparer(Of DataRow)

      ReadOnly Property Name() As String

      ReadOnly Property ParentOrder() As SqlOrder

      ReadOnly Property IsAscending() As Boolean

      Sub Sort(ByVal Rows() As DataRow)

      Function GetRequiredFieldNames() As Text.StringCollection

   End Interface


   Public Interface ISqlComparerValueProvider

      Function GetCompareValue(Row As DataRow) As Object

   End Interface

   Public Interface ISqlComparerField

      Function GetComparer(ParentFilter As SqlFilter,
                           CompareValue As String,
                           CompareValue2 As String,
                           CompareOperator As SqlCompareOperators) As ISqlComparer

   End Interface

   Public Interface ISqlSortComparerField

      Function GetSortComparer(ParentOrder As SqlOrder,
                               IsAscending As Boolean) As ISqlSortComparer

   End Interface


#End Region

End Namespace
