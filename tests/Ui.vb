''' <summary>
''' Test helpers for windows under Xvfb: a modal box that the code under test opens is closed by a
''' timer that ticks inside the box's own message loop.
''' </summary>
Module Ui

    ''' <summary>Runs Action and answers every modal window it opens with Answer; returns their captions.</summary>
    Function AnswerDialogs(Action As Action, Optional Answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Timer As New Timer With {.Interval = 150}
        AddHandler Timer.Tick, Sub()
                                   For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
                                       If F.Modal Then
                                           Seen.Add(F.Text)
                                           F.DialogResult = Answer
                                       End If
                                   Next
                               End Sub
        Timer.Start()
        Try
            Action()
        Finally
            Timer.Stop()
            Timer.Dispose()
        End Try
        Return Seen
    End Function

    ''' <summary>
    ''' Runs Action; each modal form of type T that it opens is handed once to Work, as the user's part.
    ''' Work runs from the form's message queue, not inside the timer, so the timer still ticks for
    ''' boxes that Work opens.
    ''' </summary>
    Sub WorkDialogs(Of T As Form)(Action As Action, Work As Action(Of T))
        Dim Done As New List(Of Form)
        Dim Failed As Exception = Nothing
        Dim Timer As New Timer With {.Interval = 150}
        AddHandler Timer.Tick, Sub()
                                   For Each F In Application.OpenForms.OfType(Of T).Where(Function(x) x.Modal AndAlso x.Visible AndAlso Not Done.Contains(x)).ToList
                                       Done.Add(F)
                                       Dim Form = F
                                       F.BeginInvoke(Sub()
                                                         Try
                                                             Work(Form)
                                                         Catch ex As Exception
                                                             Failed = ex
                                                             Form.DialogResult = DialogResult.Abort
                                                         End Try
                                                     End Sub)
                                   Next
                               End Sub
        Timer.Start()
        Try
            Action()
        Finally
            Timer.Stop()
            Timer.Dispose()
            If Failed IsNot Nothing Then Throw New Exception("in the dialog: " & Failed.ToString, Failed)
        End Try
    End Sub

    ''' <summary>Runs Action; the first modal window it opens gets Work (posted into that window's own
    ''' loop), every later one is answered Others. Returns the captions.</summary>
    Function WorkDialog(Action As Action, Work As Action(Of Form), Optional Others As DialogResult = DialogResult.OK) As List(Of String)
        Dim Seen As New List(Of Form)
        Dim Timer As New Timer With {.Interval = 150}
        AddHandler Timer.Tick, Sub()
                                   For Each F In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso Not Seen.Contains(x)).ToList
                                       Seen.Add(F)
                                       If Seen.Count = 1 Then F.BeginInvoke(Sub() Work(F)) Else F.DialogResult = Others
                                   Next
                               End Sub
        Timer.Start()
        Try
            Action()
        Finally
            Timer.Dispose()
        End Try
        Return Seen.Select(Function(F) F.Text).ToList
    End Function

    ''' <summary>Runs Action and clicks the accept button of each modal box it opens (as the user's OK, a file dialog's Open).</summary>
    Function AcceptDialogs(Action As Action) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Timer As New Timer With {.Interval = 150}
        AddHandler Timer.Tick, Sub()
                                   For Each F In Application.OpenForms.Cast(Of Form).ToList
                                       If F.Modal AndAlso F.AcceptButton IsNot Nothing Then
                                           Seen.Add(F.Text)
                                           F.AcceptButton.PerformClick()
                                       End If
                                   Next
                               End Sub
        Timer.Start()
        Try
            Action()
        Finally
            Timer.Stop()
            Timer.Dispose()
        End Try
        Return Seen
    End Function

    ''' <summary>Clicks of the real mouse (X pointer events, xdotool) at Where in Control (its middle unless
    ''' given), with Button (1 left, 3 right); the events they raise have run when this returns.</summary>
    Sub MouseClick(Control As System.Windows.Forms.Control, Optional Button As Integer = 1, Optional Clicks As Integer = 1, Optional Where As Drawing.Point? = Nothing)
        Application.DoEvents()
        Dim P = Control.PointToScreen(If(Where, New Drawing.Point(Control.Width \ 2, Control.Height \ 2)))
        Process.Start(New ProcessStartInfo("xdotool", $"mousemove {P.X} {P.Y} click --repeat {Clicks} --delay 80 {Button}") With {.UseShellExecute = False}).WaitForExit()
        Dim Limit = Now.AddMilliseconds(600)   ' past the double-click time: the next click counts alone
        Do While Now < Limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>A new empty folder under the temp folder.</summary>
    Function NewTempDir(Name As String) As String
        Dim D = Path.Combine(Path.GetTempPath, "nrx-tests", Name & "-" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Directory.CreateDirectory(D)
        Return D
    End Function

End Module
