' Holds one named string value for a DataBox node. Option Compare Text makes every string
' comparison in the file ignore case, including those in Equals and IsEmpty.
Option Compare Text

Imports cc.NorlaRix.Int

Namespace NorlaRix.Data
''' <summary>
''' DataBox的结点数据
''' </summary>
Public Structure DataBoxField
    Private mName As String
    Private mValue As String

#Region " 操作方法 "

    Public Sub New(ByVal Name As String)
        mName = Name
        mValue = String.Empty
    End Sub
    Public Sub New(ByVal Name As String, ByVal Value As String)
        mName = Name
        mValue = Value
    End Sub

#End Region '操作方法

#Region " 属性 "
    Public Property Name() As String
        Get
            Name = mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
    Public ReadOnly Property xmlName() As String
        Get
            ' Computed on every read by passing the name to DataBox.Encode; the stored name is
            ' left unchanged.
            xmlName = DataBox.Encode(mName)
        End Get
    End Property
    Public Property Value() As String
        Get
            Value = mValue
        End Get
        Set(ByVal Val As String)
            mValue = Val
        End Set
    End Property
#End Region '属性

#Region " 方法 "
    Public Overrides Function ToString() As String
        ToString = mName & "=" & mValue
    End Function
    Public Overloads Function Equals(ByVal Value As DataBoxField) As Boolean
        ' Compares the "name=value" texts ignoring case, so "A=x" equals "a=X".
        Equals = (ToString() = Value.ToString())
    End Function

    Public Function IsEmpty() As Boolean
        ' True after New(Name), which sets the value to String.Empty, and also when the value is
        ' Nothing, since the VB = operator treats Nothing as "".
        Return Value = ""
    End Function

#End Region '方法


End Structure
End Namespace
