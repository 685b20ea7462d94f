Namespace NorlaRix.Class
Public Class Activator
    Public Shared Function NewInstance(Of Type)(ParamArray Args As Object()) As Type
        Return System.Activator.CreateInstance(GetType(Type), Args)
    End Function
End Class
End Namespace
