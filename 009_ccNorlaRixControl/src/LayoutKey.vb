' Builds layout identifiers by prefixing each id with a fixed base id.
Imports System
Imports System.Diagnostics.Debug

Public Class LayoutKey
    Public ReadOnly BaseId As String

    Sub New(ByVal BaseId As String)
        Me.BaseId = BaseId
    End Sub

    ''' <summary>
    ''' For a BaseId of "Main" and an Id of "Grid", this returns "Main.Grid".
    ''' </summary>
    Public Function IdOf(ByVal Id As String) As String
        Return BaseId & "." & Id
    End Function
End Class
