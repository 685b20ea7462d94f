' An identifier with name, index, key, holder and parent Id, a Copy returning an Id, and a
' read-only Path.
Namespace NorlaRix
   Public Interface IId
      Property Name() As String
      Property Index() As Integer
      Property Key() As Object
      Property Holder() As Object
      Property ParentId() As Id
      Function Copy() As Id
      ReadOnly Property Path() As String
   End Interface
End Namespace
