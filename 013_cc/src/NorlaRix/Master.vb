' Holds one Application object for the program, created on first access. The two-argument
' constructor names it and sets its text through that lazy property before Fill runs.
Namespace NorlaRix
Public Class Master
    Implements IMaster

    Private mApplication As Application

    Public Sub New()
        Fill()
    End Sub
    Public Sub New(ByVal AppName As String, ByVal AppText As String)
        Application.Name = AppName
        Application.Text = AppText
        Fill()
    End Sub

    Private Sub Fill()

    End Sub

    Public ReadOnly Property Application() As Application Implements IMaster.Application
        Get
            If mApplication Is Nothing Then
                mApplication = New Application
            End If
            Return mApplication
        End Get
    End Property
End Class
End Namespace
