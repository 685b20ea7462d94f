Namespace NorlaRix.Execution
    ''' <summary>
    ''' The running processes of one program, found by its name with or without ".exe", the current
    ''' process included.
    ''' </summary>
    Public Class Processes
        Inherits System.Collections.Generic.List(Of Process)

        Public Sub New(ByVal ExeName As String)
            AddRange(Process.GetProcessesByName(ProcessNameOf(ExeName)))
        End Sub

        ''' <summary>
        ''' True when a process of that name runs besides the current one.
        ''' </summary>
        Public Shared Function IsRunning(ByVal ExeName As String) As Boolean
            For Each P As Process In Process.GetProcessesByName(ProcessNameOf(ExeName))
                If P.Id <> CurrentProcess.Id Then Return True
            Next
            Return False
        End Function

        Public Shared ReadOnly Property CurrentProcess() As Process
            Get
                Return Process.GetCurrentProcess
            End Get
        End Property

        ''' <summary>
        ''' Opens a new mail in the default mail program through a mailto: link.
        ''' </summary>
        Public Shared Sub SendMail(ByVal Address As String, ByVal Subject As String, ByVal Body As String)
            Process.Start("mailto:" & Address & "?subject=" & Uri.EscapeDataString(Subject) & "&body=" & Uri.EscapeDataString(Body))
        End Sub

        Private Shared Function ProcessNameOf(ByVal ExeName As String) As String
            If ExeName.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then Return ExeName.Substring(0, ExeName.Length - 4)
            Return ExeName
        End Function

    End Class
End Namespace
