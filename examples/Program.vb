''' <summary>
''' Examples of the library parts: the first argument names the example, the rest is its input.
''' Each library part adds its module and its names here.
''' </summary>
Module Program

    Function Main(Args As String()) As Integer
        If Args.Length = 0 Then
            Console.WriteLine("usage: Examples <name> [input...]; names: threading, core, controls, dccontrols, tcpserver, tcpservice, tcpclient, mailsend, mailread, mailopen, websync, zip, ai, word, license")
            Return 1
        End If
        Dim Rest = Args.Skip(1).ToArray
        Select Case Args(0).ToLowerInvariant
            Case "threading" : Return ThreadingExample.Run(Rest)
            Case "core" : Return CoreExample.Run(Rest)
            Case "controls" : Return ControlsExample.Run(Rest)
            Case "dccontrols" : Return DCControlsExample.Run(Rest)
            Case "zip" : Return CompressionExample.Run(Rest)
            Case "tcpserver" : Return RemotingTcpExample.Server(Rest, False)
            Case "tcpservice" : Return RemotingTcpExample.Server(Rest, True)
            Case "tcpclient" : Return RemotingTcpExample.Client(Rest)
            Case "ai" : Return AIExample.Run(Rest)
            Case "word" : Return Word014Example.Run(Rest)
            Case "license" : Return License011Example.Run(Rest)
            Case "mailsend" : Return RemotingMailExample.Send(Rest)
            Case "mailread" : Return RemotingMailExample.Read(Rest)
            Case "mailopen" : Return RemotingMailExample.Open(Rest)
            Case "websync" : Return RemotingWebExample.Sync(Rest)
            Case Else
                Console.WriteLine("unknown example: " & Args(0))
                Return 1
        End Select
    End Function

End Module
