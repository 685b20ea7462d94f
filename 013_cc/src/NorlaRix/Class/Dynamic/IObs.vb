' Declares an interface whose implementers must provide a parameterless Hallo method.
Namespace NorlaRix.Class.Dynamic
Public Interface IObs
    Sub Hallo()
End Interface
End Namespace
