Namespace NorlaRix.Numeric
    ''' <summary>
    ''' A set of up to 32 bool values.
    ''' </summary>
    Public Class Flag32
        Inherits Generic.Flag32(Of Integer)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Integer is not an enum, so the base sets MaxFlags to 32.
        ''' </summary>
        Public Sub New(ByVal Value As Integer)
            MyBase.New(Value)
        End Sub

    End Class
End Namespace
