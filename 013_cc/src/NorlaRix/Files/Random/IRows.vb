' Defines an indexable list of rows that also exposes the table owning them.
Option Explicit On
Option Strict On

Imports cc.NorlaRix.Data.MSAccess
Imports System.ComponentModel

Namespace NorlaRix.Files.Random
    Public Interface IRows
        Inherits IList(Of IRow)

        ReadOnly Property Table() As ITable
    End Interface
End Namespace
