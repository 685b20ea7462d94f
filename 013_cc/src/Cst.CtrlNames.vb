Partial Public Class Cst
   Partial Public Class Ctrl

#Region "Special"

      Partial Public Class Special

#Region "Filter"

         Partial Public Class Filter
            ''' <summary>
            ''' The ComparerControlContainer name is built from this prefix, so editing it renames
            ''' that container too; for example, "Cmp_" would give "CtrlContainer_compCmp_".
            ''' </summary>
            Public Const Comparer As String = "Comparer_"
            ''' <summary>
            ''' The container name ends with the comparer prefix: "CtrlContainer_compComparer_".
            ''' </summary>
            Public Const ComparerControlContainer As String = "CtrlContainer_comp" & Comparer
         End Class

#End Region

#Region "Order"

         Partial Public Class Order
            ''' <summary>
            ''' The SortComparerControlContainer name is built from this value, so both change
            ''' together; it differs from the filter container name only by this suffix.
            ''' </summary>
            Public Const SortComparer As String = "SortComparer_"
            ''' <summary>
            ''' Resolves to "CtrlContainer_compSortComparer_".
            ''' </summary>
            Public Const SortComparerControlContainer As String = "CtrlContainer_comp" & SortComparer
         End Class

#End Region

      End Class

#End Region

   End Class
End Class
