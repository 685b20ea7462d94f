' Groups small shared UI helpers: timed waits, message boxes that end up in MsgBox, and switching
' the wait cursor on and off. The Msg overloads feed into the three-argument form, which adds a
' default title, Information style, or Critical style with the exception message.
Imports Microsoft.VisualBasic
Imports System.Threading

Namespace cc
Public Class [Do]

    Public Shared ExcludeMessages As Boolean
    Public Shared LogMessages As Boolean

    Public Shared DefaultDesktopOnly As Boolean


    ''' <summary>
    ''' Fixes its deadline at construction. Wait blocks the thread, while WaitWithEvents keeps
    ''' pumping window messages until the deadline passes.
    ''' </summary>
    Class WaitFor

        Dim Seconds As Double
        Dim ElapseTime As Date

        Sub New(Seconds As Double)
            Me.Seconds = Seconds
            ElapseTime = Now.AddSeconds(Seconds)
        End Sub

        ReadOnly Property Elapsed() As Boolean
            Get
                Return Now >= ElapseTime
            End Get
        End Property

        Overloads Sub Wait()
            Do
                ' Each pass sleeps for the full duration, so the loop usually runs once; for
                ' example, 1.5 seconds becomes a single 1500 ms sleep, then the deadline is
                ' checked.
                Threading.Thread.Sleep(CInt(Seconds * 1000))
            Loop Until Elapsed
        End Sub

        Overloads Shared Sub Wait(Seconds As Double)
            Dim Waiter As New WaitFor(Seconds)
            Waiter.Wait()
        End Sub

        Overloads Sub WaitWithEvents()
            Do
                ' Short 10 ms slices with DoEvents keep forms repainting and taking input, which
                ' also lets event handlers run re-entrantly during the wait.
                Threading.Thread.Sleep(10)
                Application.DoEvents()
            Loop Until Elapsed
        End Sub

        Overloads Shared Sub WaitWithEvents(Seconds As Double)
            Dim Waiter As New WaitFor(Seconds)
            Waiter.WaitWithEvents()
        End Sub

    End Class

    Overloads Shared Sub WaitWithEvents(Seconds As Double)
        Dim Waiter As New WaitFor(Seconds)
        Waiter.WaitWithEvents()
    End Sub


    <DebuggerStepThrough> Public Overloads Shared Function Msg(Text As String) As MsgBoxResult
        Return Msg(Text, MsgBoxStyle.Information)
    End Function

    <DebuggerStepThrough> Public Overloads Shared Function Msg(Text As String, Value As String) As MsgBoxResult
        Return Msg(Text, Value, MsgBoxStyle.Information)
    End Function

    <DebuggerStepThrough> Public Overloads Shared Function Msg(Text As String, Style As MsgBoxStyle) As MsgBoxResult
        Dim Title = "AI Master Setup"
        Return Msg(Text, Style, Title)
    End Function

    <DebuggerStepThrough> Public Overloads Shared Function Msg(Text As String, Value As String, Style As MsgBoxStyle) As MsgBoxResult
        ' VB treats Nothing as equal to an empty string here, so both cases show Text alone.
        ' Otherwise Msg("File", "a.txt") shows "File:", then a blank line, then "a.txt".
        If Value > String.Empty Then
            Return Msg(Text & ":" & vbNewLine & vbNewLine & Value, Style)
        Else
            Return Msg(Text, Style)
        End If
    End Function

    <DebuggerStepThrough> Public Overloads Shared Function Msg(Text As String, Style As MsgBoxStyle, Title As String) As MsgBoxResult
        Return MsgBox(Text, Style, Title)
    End Function

    <DebuggerStepThrough> Public Overloads Shared Function Msg(Ex As Exception) As MsgBoxResult
        Return Msg(Ex.Message, MsgBoxStyle.Critical)
    End Function

    <DebuggerStepThrough> Public Overloads Shared Function Msg(Text As String, Ex As Exception) As MsgBoxResult
        ' Adds a colon separator unless the trimmed text already ends in one. In that case no
        ' space is added, so "Failed:" is followed directly by the message.
        If Not Text.Trim.EndsWith(":") Then Text &= ": "
        Return Msg(Text & Ex.Message, MsgBoxStyle.Critical)
    End Function


    Public Shared Sub CursorWait()
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
    End Sub

    Public Shared Sub CursorReset()
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

End Class
End Namespace
