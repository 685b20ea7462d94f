Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.CompilerServices

Namespace NorlaRix.Class
Public Class Serializer

    Public Function Serialize(Value As Object) As Byte()
        Dim ms As New MemoryStream()
        Dim bf As BinaryFormatter = New BinaryFormatter()
        bf.Serialize(ms, Value)
        Return ms.ToArray()
    End Function
    Public Function Deserialize(Bytes As Byte()) As Object
        Try
            If Bytes Is Nothing OrElse Bytes.Length = 0 Then
                Return Nothing
            End If
            Dim ms As MemoryStream = New MemoryStream(Bytes)
            ms.Position = 0
            Dim bf As BinaryFormatter = New BinaryFormatter()
            Return bf.Deserialize(ms)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    Public Shared Function Clone(Value As Object) As Object
        Dim ms As New MemoryStream()
        Dim bf As BinaryFormatter = New BinaryFormatter()
        bf.Serialize(ms, Value)
        ms.Position = 0
        Return bf.Deserialize(ms)
    End Function
    Public Function Serialize(Of ClassType)(Value As ClassType) As Byte()
        Return Me.Serialize(CObj(Value))
    End Function
    Public Function Deserialize(Of ClassType)(Bytes As Byte()) As ClassType
        Return CType(Deserialize(Bytes), ClassType)
    End Function
    Public Shared Function Clone(Of ClassType)(Value As Object) As ClassType
        Return CType(Clone(Value), ClassType)
    End Function

End Class
End Namespace
