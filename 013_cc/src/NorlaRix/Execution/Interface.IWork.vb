' Work object that exposes its Progression through one read-only property.
Namespace NorlaRix.Execution

   Public Interface IWork
      ReadOnly Property Progression() As Progression
   End Interface

End Namespace
