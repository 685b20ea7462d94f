' Holds a bank's BIC as text, optionally bound to a named field of a DataBox. Every assignment
' goes through FromString, which stores the value, copies it into the bound field when a box is
' set, and raises Changed. Validate only checks that the length is 8 or 11.
Option Compare Text

Imports cc.NorlaRix.Data

Namespace Country.Italy
''' <summary>
''' Individual identifier (Business Identifier Code) of the bank
''' </summary>
Public Class BIC

    Private Box As DataBox
    Private FieldName As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal BIC As String)
        FromString(BIC)
    End Sub

    Public Sub New(ByVal Box As DataBox, ByVal FieldName As String)
        ' FromString runs before Box and FieldName are set, so loading the initial value does not
        ' write it back into the box. Changed still fires, but no handler can be attached yet
        ' while the object is being constructed.
        FromString(Box.TextValue(FieldName))
        Me.Box = Box
        Me.FieldName = FieldName
    End Sub

    Private mBIC As String
    Public Property Text() As String
        Get
            Return mBIC
        End Get
        Set(ByVal Value As String)
            FromString(Value)
        End Set
    End Property

    Public Sub FromString(ByVal Value As String)
        mBIC = Value
        If Box IsNot Nothing Then
            Box.TextValue(FieldName) = Value
        End If
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

    Public Overloads Overrides Function ToString() As String
        Return mBIC
    End Function


    Friend Sub Clear()
        mBIC = ""
        RaiseEvent Changed(Me, New EventArgs)
    End Sub

    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return ToString() = ""
        End Get
    End Property

    Public ReadOnly Property Validate() As Boolean
        Get
            Dim Value As String = ToString()
            Return Value IsNot Nothing AndAlso (Value.Length = 8 OrElse Value.Length = 11)
        End Get
    End Property

    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

End Class
End Namespace
