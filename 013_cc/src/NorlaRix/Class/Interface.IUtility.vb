' Passes an object in through SetData, which returns a Boolean, and gets one out through GetData.
Namespace NorlaRix.Class

   Public Interface IUtility
      Function SetData(Value As Object) As Boolean
      Function GetData(Args As Object) As Object
   End Interface

End Namespace
