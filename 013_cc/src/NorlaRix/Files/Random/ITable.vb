' Defines a selector and a table with a name, a backing File and a Save operation. The table
' raises events before and after a field value is set, and has switches for OEM handling and event
' firing, plus a record length.
Option Explicit On
Option Strict On

Imports cc.NorlaRix.Data.MSAccess
Imports cc.NorlaRix.Files.Random
Imports cc.NorlaRix.Data

Namespace NorlaRix.Files.Random

    Public Interface ISelector
        Function IsSelected(ByVal Row As IRow) As Boolean
    End Interface

    Public Interface ITable

        Property Name() As String
        ''' <summary>
        ''' Rows are filtered by the given ISelector, whose IsSelected is asked about each candidate
        ''' row.
        ''' </summary>
        ReadOnly Property Rows(ByVal Selector As ISelector) As IRows
        ReadOnly Property Columns(ByVal RecordType As String) As IColumns
        ReadOnly Property File() As cc.NorlaRix.Data.File
        Function Save() As Boolean

        Event BeforeSetValue(ByVal sender As Object, ByVal e As RandomFieldValueBeforeEventArgs)
        Event AfterSetValue(sender As Object, e As RandomFieldValueEventArgs)

        Property IsOem() As Boolean

        Property IsFireEvents() As Boolean
        ReadOnly Property RecordLen() As Integer
    End Interface
End Namespace
