' Minimal component contract with only Fill and Quit methods.
Namespace NorlaRix.Class
   Public Interface IDynamicComponent
      Sub Fill()
      Sub Quit()
   End Interface


End Namespace
