' Declares the AfterRefreshData event with a matching DoAfterRefreshData method taking its
' arguments.
Namespace NorlaRix.Control

   Public Interface IDataListEditor
      Sub DoAfterRefreshData(e As EventArgs)
      Event AfterRefreshData(sender As Object, e As EventArgs)
   End Interface

End Namespace
