' Pairs a Windows Forms control with settable integer Maximum and Value properties.
Imports System.Windows.Forms

Namespace NorlaRix.Execution

   Public Interface IStateControl
      ReadOnly Property Control() As System.Windows.Forms.Control
      Property Maximum As Integer
      Property Value As Integer
   End Interface

End Namespace
