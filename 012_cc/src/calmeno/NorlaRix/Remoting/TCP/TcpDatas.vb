' Serializable list of TcpData with linear lookups by Name or ValueType plus a Text field,
' together with event args that carry such a list. Single lookups return the first match or
' Nothing, so later duplicates stay hidden.
Namespace cc.NorlaRix.Remoting.TCP
<Serializable()> Public Class TcpDatas
    Inherits List(Of TcpData)
    Public Text As String = String.Empty
    Public Function GetDataByName(ByVal ValueName As String) As TcpData
        For Each TcpData In Me
            If TcpData.Name = ValueName Then Return TcpData
        Next
        Return Nothing
    End Function
    Public Function HasDataByValueName(ByVal ValueName As String) As Boolean
        For Each TcpData In Me
            If TcpData.Name = ValueName Then Return True
        Next
        Return False
    End Function
    Public Function GetDataByValueType(ByVal ValueType As String) As TcpData
        For Each TcpData In Me
            If TcpData.ValueType = ValueType Then Return TcpData
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Always returns a new list, which is empty when nothing matches; its items are the same
    ''' objects held in this list.
    ''' </summary>
    Public Function GetDatasByValueType(ByVal ValueType As String) As TcpDatas
        Dim TcpDatas As New TcpDatas
        For Each TcpData In Me
            If TcpData.ValueType = ValueType Then
                TcpDatas.Add(TcpData)
            End If
        Next
        Return TcpDatas

    End Function
    Public Function HasDataByValueType(ByVal ValueType As String) As Boolean
        For Each TcpData In Me
            If TcpData.ValueType = ValueType Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Removes only the first item with that name. Returning right after the removal means the For
    ''' Each never continues over the changed list, which would throw.
    ''' </summary>
    Public Overloads Function Remove(ByVal Name As String) As Boolean
        For Each TcpData In Me
            If TcpData.Name = Name Then
                MyBase.Remove(TcpData)
                Return True
            End If
        Next
        Return False
    End Function
    Public Function RemoveDatasByValueType(ByVal ValueType As String) As Boolean
        Dim Result As Boolean
        ' Iterates a snapshot copy so every matching item can be removed from this list without
        ' breaking enumeration; the result is True if at least one item was removed.
        Dim TcpDatas As New TcpDatas
        TcpDatas.AddRange(Me)
        For Each TcpData In TcpDatas
            If TcpData.ValueType = ValueType Then
                MyBase.Remove(TcpData)
                Result = True
            End If
        Next
        Return Result
    End Function
End Class
<Serializable()> _
Public Class TcpDatasEventArgs
    Inherits EventArgs
    Public ReadOnly TcpDatas As TcpDatas
    Sub New(ByVal TcpDatas As TcpDatas)
        Me.TcpDatas = TcpDatas
    End Sub
End Class
End Namespace
