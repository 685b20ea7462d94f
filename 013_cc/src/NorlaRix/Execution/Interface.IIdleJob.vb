' Job with a Fill method and a number of idle seconds to wait.
Namespace NorlaRix.Execution

   Public Interface IIdleJob
      Sub Fill()
      ReadOnly Property WaitIdleSeconds() As Integer
   End Interface

End Namespace
