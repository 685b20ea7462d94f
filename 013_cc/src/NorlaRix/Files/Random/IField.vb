' Declares a name-keyed collection of fields that links back to its owning row, and a converter
' that maps values both ways between a field's SourceType and a TargetType.
Option Explicit On
Option Strict On

Imports cc.NorlaRix.Data.MSAccess
Imports System.ComponentModel

Namespace NorlaRix.Files.Random
    Public Interface IFields
        Inherits IDictionary(Of String, IField)
        ReadOnly Property Row() As IRow
    End Interface

    Public Interface IFieldAssigner(Of SourceType, TargetType)
        Function FromField(ByVal Value As SourceType) As TargetType
        Function ToField(ByVal Value As TargetType) As SourceType
    End Interface
End Namespace
