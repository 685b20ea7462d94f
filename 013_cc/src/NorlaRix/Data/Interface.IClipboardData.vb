' Converts an object to and from a DataBox and names its clipboard format.
Namespace NorlaRix.Data
   Public Interface IClipboardData
      Sub FromBox(Data As DataBox)
      Function ToBox() As DataBox
      ReadOnly Property ClipboardFormat() As String
   End Interface
End Namespace
