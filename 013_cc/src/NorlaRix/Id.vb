Option Compare Text
Namespace NorlaRix
Public Class Id
    Implements IId
    Private mName As String
    ''' <summary>
    ''' Holds the index plus one, so a new instance whose field is still zero reports Index as -1
    ''' until Index is set.
    ''' </summary>
    Private mIndex As Integer
    Private mKey As Object
    Private mHolder As Object
    Private mParentId As Id
    Public Sub New()
    End Sub
    Public Sub New(ByVal Name As String)
        Me.mName = Name
    End Sub
    Public Property Name() As String Implements cc.NorlaRix.IId.Name
        Get
            Return Me.mName
        End Get
        Set(ByVal Value As String)
            Me.mName = Value
        End Set
    End Property
    Public Property Index() As Integer Implements cc.NorlaRix.IId.Index
        Get
            Return Me.mIndex - 1
        End Get
        Set(ByVal Value As Integer)
            Me.mIndex = Value + 1
        End Set
    End Property
    Public Property Key() As Object Implements cc.NorlaRix.IId.Key
        Get
            Return Me.mKey
        End Get
        Set(ByVal Value As Object)
            Me.mKey = Value
        End Set
    End Property
    Public Property Holder() As Object Implements cc.NorlaRix.IId.Holder
        Get
            Return Me.mHolder
        End Get
        Set(ByVal Value As Object)
            Me.mHolder = Value
        End Set
    End Property
    Public Property ParentId() As Id Implements cc.NorlaRix.IId.ParentId
        Get
            Return Me.mParentId
        End Get
        Set(ByVal Value As Id)
            Me.mParentId = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns a shallow copy: the new Id shares the same Key, Holder and ParentId objects as this
    ''' one, so changes made inside those objects show through both.
    ''' </summary>
    Public Function Copy() As Id Implements cc.NorlaRix.IId.Copy
        Dim R As New Id(Me.Name)
        R.Name = Me.Name
        R.Index = Me.Index
        R.Key = Me.Key
        R.Holder = Me.Holder
        R.ParentId = Me.ParentId
        Return R
    End Function
    ''' <summary>
    ''' Builds a dotted path by walking the ParentId links from this Id up to the root and putting
    ''' each segment in front. For example, a root named "A" with an unnamed child of Index 2 gives
    ''' "2." and then "A.2.", and cutting the trailing dot leaves "A.2".
    ''' </summary>
    Public ReadOnly Property Path() As String Implements cc.NorlaRix.IId.Path
        Get
            Dim Result As String = Nothing
            Dim Id As Id = Me
            While Id IsNot Nothing
                Try
                    ' Under Option Compare Text, a Nothing name and an empty name both compare
                    ' equal to Nothing, so either one falls back to the index.
                    If Id.Name = Nothing Then
                        Result = Id.Index & "." & Result
                    Else
                        Result = Id.Name & "." & Result
                    End If
                    Id = Id.ParentId
                Catch ex As Exception
                    Exit While
                End Try
            End While
            ' Every segment is followed by a dot, so the last dot is cut off.
            If Not IsNothing(Result) AndAlso Result.EndsWith(".") Then Result = Result.Substring(0, Result.Length - 1)
            Return Result
        End Get
    End Property
End Class
End Namespace
