' Converts values both ways between a source type and a target type.
Namespace NorlaRix.Files.Csv

   Public Interface IFieldAssigner(Of SourceType, TargetType)

      Function FromField(Value As SourceType) As TargetType
      Function ToField(Value As TargetType) As SourceType

   End Interface

End Namespace
