' Shared helpers for talking to the user: message boxes, confirmations, the wait cursor, pauses
' and trimming. Every Msg overload ends in the one taking text, style and title. That overload
' raises a cancellable before-event and hides the splash screen. It then shows a MsgBox, or with
' ExcludeMessages set it optionally logs and optionally shows a desktop-only box, and finally
' raises the after-event. The cursor methods share mCallerId and mCursorForm: a wait cursor set
' with a caller id stays until a reset with that id, and SetCursor applies cursors to the last
' open form.
Option Compare Text
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class [Do]

#Region "Message"
   ''' <summary>
   ''' When True, Msg shows no normal MsgBox and the parameterless CursorWait and CursorReset do
   ''' nothing.
   ''' </summary>
   Public Shared ExcludeMessages As Boolean
   ''' <summary>
   ''' Only takes effect together with ExcludeMessages: it switches the log file on and writes title
   ''' and text to it.
   ''' </summary>
   Public Shared LogMessages As Boolean
   ''' <summary>
   ''' Only takes effect together with ExcludeMessages: it shows a plain OK box on the default
   ''' desktop instead of nothing.
   ''' </summary>
   Public Shared DefaultDesktopOnly As Boolean

   <DebuggerStepThrough()>
   Overloads Shared Function Msg(Text As String) As MsgBoxResult
      Return Msg(Text, MsgBoxStyle.Information)
   End Function

   <DebuggerStepThrough()>
   Overloads Shared Function Msg(Text As String, Value As String) As MsgBoxResult
      Return Msg(Text, Value, MsgBoxStyle.Information)
   End Function

   <DebuggerStepThrough()>
   Overloads Shared Function Msg(Text As String, Style As MsgBoxStyle) As MsgBoxResult
      ' The window title falls back to the Windows Forms product name when the application text is
      ' empty.
      Dim Title As String = cc.NorlaRix.Application.Text
      If Title = "" Then Title = Global.System.Windows.Forms.Application.ProductName
      Return Msg(Text, Style, Title)
   End Function

   <DebuggerStepThrough()>
   Overloads Shared Function Msg(Text As String, Value As String, Style As MsgBoxStyle) As MsgBoxResult
      ' A non-empty Value goes after a colon and a blank line, e.g. ("File not found", "a.txt")
      ' shows "File not found:", an empty line, then "a.txt". An empty Value leaves the text
      ' alone.
      If Value > String.Empty Then
         Return Msg(Text & ":" & vbCrLf & vbCrLf & Value, Style)
      Else
         Return Msg(Text, Style)
      End If
   End Function

   ''' <summary>
   ''' Each Confirm overload fills a ConfirmationFormArgs, with an empty code when none is given,
   ''' and returns that object's Confirm result.
   ''' </summary>
   Overloads Shared Function Confirm() As Boolean
      Dim Args As New cc.NorlaRix.Security.ConfirmationFormArgs
      Return Args.Confirm
   End Function

   Overloads Shared Function Confirm(Description As String) As Boolean
      Return Confirm(Description, String.Empty)
   End Function

   Overloads Shared Function Confirm(Description As String, ConfirmationCode As String) As Boolean
      Dim Args As New cc.NorlaRix.Security.ConfirmationFormArgs With {.Description = Description,
         .ConfirmationCode = ConfirmationCode}
      Return Args.Confirm
   End Function

   Overloads Shared Function Confirm(Args As cc.NorlaRix.Security.ConfirmationFormArgs) As Boolean
      Return Args.Confirm
   End Function

   <DebuggerStepThrough()>
   Overloads Shared Function Msg(Text As String, Style As MsgBoxStyle, Title As String) As MsgBoxResult
      ' This stays at its default value 0, which matches no MsgBoxResult member, when the message
      ' is cancelled or suppressed without the desktop box.
      Dim ReturnValue As MsgBoxResult
      Dim e As New cc.NorlaRix.MsgBeforeEventArgs(Title, Text, Style)
      ' Handlers can set e.Cancel; then nothing is shown or logged and the after-event is not
      ' raised.
      My.SystemMaster.Events.DoBeforeMsg(e)
      If Not e.Cancel Then
         If cc.NorlaRix.Application.SplashScreen IsNot Nothing Then cc.NorlaRix.Application.SplashScreen.Hide()
         If ExcludeMessages Then
            If LogMessages Then
               cc.NorlaRix.Application.LogFile.Enabled = True
               ' The log entry is title and text joined by a space and trimmed, with the style
               ' name as second argument.
               cc.NorlaRix.Application.Log((Title & " " & Text).Trim, Style.ToString)
            End If
            If DefaultDesktopOnly Then
               ' This box ignores Style: it always has an OK button and a question icon. Its
               ' DialogResult is stored as MsgBoxResult, where OK is 1 in both.
               ReturnValue = MessageBox.Show(Text, Title, MessageBoxButtons.OK, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly, False)
            End If
         Else
            ReturnValue = MsgBox(Text, Style, Title)
         End If
         ' Raised whenever the message was not cancelled, even if ExcludeMessages kept it from
         ' being displayed.
         My.SystemMaster.Events.DoAfterMsg(e)
      End If
      Return ReturnValue
   End Function

   <DebuggerStepThrough()>
   Overloads Shared Function Msg(Ex As Exception) As MsgBoxResult
      Return Msg(Ex.Message, MsgBoxStyle.Critical)
   End Function

   <DebuggerStepThrough()>
   Overloads Shared Function Msg(Text As String, Ex As Exception) As MsgBoxResult
      ' ": " is added only when the trimmed text lacks a final colon. So "Save failed" gives "Save
      ' failed: Disk full", while "Save failed:" gives "Save failed:Disk full".
      If Not Text.Trim.EndsWith(":") Then Text = Text & ": "
      Return Msg(Text & Ex.Message, MsgBoxStyle.Critical)
   End Function

#End Region

#Region "General"

   Shared Sub Events()
      ' Processes pending window messages so forms can repaint and react during long work.
      Application.DoEvents()
   End Sub

#End Region

#Region "Control"

#Region "Cursor"

   ''' <summary>
   ''' Id of the caller that set the wait cursor; empty means no caller owns it.
   ''' </summary>
   Private Shared mCallerId As String
   ''' <summary>
   ''' Form that received the wait cursor, kept so it can be reset even if another form is last by
   ''' then.
   ''' </summary>
   Private Shared mCursorForm As Form

   Shared Sub CursorWait()
      ' A program without user interface (ExcludeMessages: a service) has no cursor, maybe no display.
      If ExcludeMessages Then Return
      ' Runs when no caller owns the cursor or Cursor.Current is not the wait cursor; this
      ' anonymous call then drops any owner id.
      If mCallerId = String.Empty OrElse Global.System.Windows.Forms.Cursor.Current <> Cursors.WaitCursor Then
         mCallerId = String.Empty
         SetCursor(Cursors.WaitCursor)
      End If
   End Sub

   ''' <summary>
   ''' Unlike the parameterless overload, this one also runs when ExcludeMessages is set.
   ''' </summary>
   Shared Sub CursorWait(CallerId As String)
      If mCallerId = String.Empty OrElse Global.System.Windows.Forms.Cursor.Current <> Cursors.WaitCursor Then
         mCallerId = CallerId
         SetCursor(Cursors.WaitCursor)
      End If
   End Sub

   Shared Sub Cursor(IsWaitCursor As Boolean)
      If IsWaitCursor Then
         CursorWait()
      Else
         CursorReset()
      End If
   End Sub

   Shared Sub Cursor(IsWaitCursor As Boolean, CallerId As String)
      If IsWaitCursor Then
         CursorWait(CallerId)
      Else
         CursorReset(CallerId)
      End If
   End Sub

   Shared Sub CursorReset()
      If ExcludeMessages Then Return
      ' A wait cursor set with a caller id survives this call: after CursorWait("load"),
      ' CursorReset() changes nothing, and only CursorReset("load") restores the default.
      If mCallerId = String.Empty Then
         SetCursor(Cursors.Default)
      End If
   End Sub

   Shared Sub CursorReset(CallerId As String)
      ' Restores the cursor when the id matches or no one owns it, then clears the owner. Under
      ' Option Compare Text, "LOAD" matches "load".
      If mCallerId = String.Empty OrElse mCallerId = CallerId Then
         SetCursor(Cursors.Default)
         mCallerId = String.Empty
      End If
   End Sub

   Shared Sub SetCursor(Cursor As Cursor)
      ' Cursor.Current is always set back to default; the chosen cursor is applied through
      ' Form.Cursor instead.
      Global.System.Windows.Forms.Cursor.Current = Cursors.Default
      ' With no open form nothing changes, and mCursorForm is left as it is.
      If [Get].LastOpenForm IsNot Nothing Then
         Try
            Dim LastForm As Form = [Get].LastOpenForm
            LastForm.Cursor = Cursor
            If Cursor = Cursors.WaitCursor Then
               mCursorForm = LastForm
            ElseIf mCursorForm IsNot Nothing Then
               ' On reset, the form that got the wait cursor is reset too if it is no longer the
               ' last form, and is then forgotten.
               If mCursorForm IsNot LastForm Then mCursorForm.Cursor = Cursor
               mCursorForm = Nothing
            End If
         Catch ex As Exception

         End Try
      End If
   End Sub

#End Region

#Region "Waiting"

   Shared Sub Wait(Seconds As Double)
      cc.NorlaRix.Time.WaitFor.Wait(Seconds)
   End Sub

   Shared Sub WaitWithEvents(Seconds As Double)
      cc.NorlaRix.Time.WaitFor.WaitWithEvents(Seconds)
   End Sub

#End Region

#End Region

#Region "Text"

   ''' <summary>
   ''' With no chars passed the array is empty, so String.TrimStart removes leading white space;
   ''' TrimEnd below behaves the same at the end.
   ''' </summary>
   Public Shared Function TrimStart(Text As String, ParamArray chars() As Char) As String
      Return Text.TrimStart(chars)
   End Function

   Public Shared Function TrimEnd(Text As String, ParamArray chars() As Char) As String
      Return Text.TrimEnd(chars)
   End Function

#End Region

End Class
