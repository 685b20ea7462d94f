' Defines a table record with a settable record type, named fields, raw Data text and per-field
' values looked up by name. A row can also be turned into and rebuilt from XML text or a DataBox.
Option Explicit On
Option Strict On

Imports cc.NorlaRix.Data.MSAccess
Imports cc.NorlaRix.Data


Namespace NorlaRix.Files.Random
    Public Interface IRow
        ReadOnly Property Table() As ITable
        Property RecordType() As String
        ReadOnly Property Fields() As IFields
        Property Data() As String
        Property Value(ByVal FieldName As String) As String

        Function ToXml() As String
        Sub FromXml(ByVal XmlString As String)
        Function ToBox() As DataBox
        Sub FromBox(ByVal Box As DataBox)
    End Interface

End Namespace
