' Lists POP3 connection states with None as zero, and declares callback shapes for trace text and
' for a warning paired with a server response.
Imports System
Imports System.Configuration.Install

Namespace cc.NorlaRix.Remoting.Mail

    Public Enum Pop3ConnectionStateEnum
        None = 0
        Disconnected = 1
        Authorization = 2
        Connected = 3
        Closed = 4
    End Enum

    Public Delegate Sub TraceHandler(ByVal TraceText As String)
    Public Delegate Sub WarningHandler(ByVal WarningText As String, ByVal Response As String)
End Namespace
