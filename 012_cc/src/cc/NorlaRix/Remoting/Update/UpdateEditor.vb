' Drives an application-update dialog whose texts come in German, Italian or English through
' [To].Language. Fill stores the UpdateMaster and must run before any button is used, since every
' handler reads Master. The update button asks Master.Web whether an update exists, then either
' starts a background update or downloads in the foreground, up to three passes. During a
' foreground download the WebClient events feed the progress bar, labels and the Update.Log file.
' The shared IsBreak flag lets the Break button cancel transfers, and the Close, Downloading and
' AfterProgressChange events report to the host.
Imports cc.NorlaRix.Remoting.Web

Namespace cc.NorlaRix.Remoting.Update
Public Class UpdateEditor
    Public Sub New()
        MyBase.new()
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Set only in Fill. Every event handler dereferences it, so clicking a button before Fill
    ''' throws.
    ''' </summary>
    Private Master As cc.NorlaRix.Remoting.Update.UpdateMaster
    ''' <summary>
    ''' After a foreground download or a failure, bProxy's visibility is reset to this value, which
    ''' starts as False.
    ''' </summary>
    Private ShowProxy As Boolean = False

#Region " Has Downloaded "
    ''' <summary>
    ''' True only once a background update has been started, or a foreground download has finished
    ''' without Break. Fill and Clear reset it to False.
    ''' </summary>
    Private mHasDownloaded As Boolean

    ''' <summary>
    ''' Master is stored first because FillText and FillValue read it. IsBreak is reset so a Break
    ''' from an earlier run does not cancel the next transfer.
    ''' </summary>
    Public Sub Fill(ByVal Master As cc.NorlaRix.Remoting.Update.UpdateMaster)
        Me.Master = Master
        Me.IsBreak = False
        FillText()
        FillValue()
        ' Without a DownloadImage the label keeps whatever image it already has.
        If Not Master.DownloadImage Is Nothing Then
            Me.lbImage.Image = Master.DownloadImage
        End If
        Me.mHasDownloaded = False

    End Sub
    Public Sub Clear()
        Me.mHasDownloaded = False
    End Sub
    Public ReadOnly Property HasDownloaded() As Boolean
        Get
            Return Me.mHasDownloaded
        End Get
    End Property

#End Region
#Region " Text "

    Private Sub FillText()
        ' [To].Language receives the German, Italian and English variants in that order.
        Me.Text = [To].Language("Anwendung aktualisieren", "Aggiornamento applicazione", "Application Update")
        ' The longer instruction mentions the automatic-update checkbox, so it is used only when
        ' background updating is enabled; otherwise the checkbox is hidden.
        If Me.Master.EnableBackgroundUpdate Then
            Me.Label1.Text = [To].Language("Um die letzte Programm Aktualisierung (Update) aus dem Web zu laden, klicken Sie auf 'Die letzte Programm Aktualisierung laden'. Falls die Aktualisierung automatisch erfolgen soll, kreuzen Sie die Option 'Aktualisierungen automatisch im Hintergrund vornehmen' an", _
               "Per scaricare l'ultimo aggiornameto dell' applicazione (Update) da Internet, cliccare su 'Scaricare l'ultimo aggiornamento da Internet'. Se volete automatizzare gli aggiornamenti mettete il visto sull' opzione 'Fare gli aggiornamenti automaticamente nello sfondo'", _
               "If you want download the latest Update for your application from the Internet, click on 'Download the last Update from the Internet'. If you want to update your application automatically in the background mark the checkbox 'Update my application automatically in the background'.")
        Else
            Me.Label1.Text = [To].Language("Um die letzte Programm Aktualisierung (Update) aus dem Web zu laden, klicken Sie auf 'Die letzte Programm Aktualisierung laden'.", _
                 "Per scaricare l'ultimo aggiornameto dell' applicazione (Update) da Internet, cliccare su 'Scaricare l'ultimo aggiornamento da Internet'.", _
                  "If you want download the latest Update for your application from the Internet, click on 'Download the last Update from the Internet'.")
            Me.CheckBox1.Visible = False
        End If
        Me.bUpdate.Text = [To].Language("Die letzte Programm Aktualisierung laden", "Scaricare l'ultimo aggiornamento da Internet", "Download the last Update from the Internet")
        If Me.Master.EnableBackgroundUpdate Then
            Me.CheckBox1.Text = [To].Language("Aktualisierungen automatisch im Hintergrund vornehmen", "Fare gli aggiornamenti automaticamente nello sfondo", "Update my application automatically in the background")
        Else
            Me.CheckBox1.Visible = False
        End If
        Me.bExit.Text = My.Texts.Cancel
        Me.bBreak.Text = [To].Language("Abbrechen", "Interrompere", "Break")
        Me.bProxy.Text = [To].Language("Proxy Einstellungen", "Impostazione Proxy", "Proxy Settings")
        ToolTip1.SetToolTip(Me.bProxy, [To].Language("Nur in Ausnahmefällen nötig", "È necessario solamente in casi particolare", "Only neccessary in particular cases"))
        ' Cleared so no progress text remains from a previous run.
        Me.LabelProgress.Text = ""

    End Sub

#End Region
#Region " Fill Value "
    ''' <summary>
    ''' Setting CheckBox1.Checked from code raises CheckedChanged. While this flag is True, that
    ''' handler returns early and does not write the value back to Master.Web.AutomaticUpdate.
    ''' </summary>
    Private OnFill As Boolean

    Private Sub FillValue()
        OnFill = True

        Me.CheckBox1.Checked = Me.Master.Web.AutomaticUpdate
        ' Manual downloading is disabled while automatic updating is on, and the checkbox handler
        ' keeps this rule.
        Me.bUpdate.Enabled = Not Me.CheckBox1.Checked

        OnFill = False
    End Sub

#End Region
#Region " Gui Eventhandling "

    Private Sub bBreak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bBreak.Click
        ' DirTransfer and BeforeFileTransfer copy IsBreak into e.Cancel, so the transfer stops at
        ' the next directory or file boundary. The button stays disabled until the next update
        ' click re-enables it.
        Me.IsBreak = True
        Me.bBreak.Enabled = False

    End Sub
    Private Sub bExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bExit.Click
        ' Only raises Close; the host decides whether and how the dialog closes.
        RaiseEvent Close(Me, New System.EventArgs())
    End Sub

    Public Event Close(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Downloading(ByVal sender As Object, ByVal e As System.EventArgs)


    ''' <summary>
    ''' Skipped during FillValue, so only user changes reach AutomaticUpdate.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If Me.OnFill Then
            Return
        End If
        Me.Master.Web.AutomaticUpdate = Me.CheckBox1.Checked
        Me.bUpdate.Enabled = Not Me.CheckBox1.Checked
    End Sub


#End Region
#Region " Get Update "
    ''' <summary>
    ''' Assigned from Master.Web.WebService right before a foreground download. WithEvents attaches
    ''' the Web_ handlers below to that instance.
    ''' </summary>
    Private WithEvents Web As cc.NorlaRix.Remoting.Web.WebClient(Of JALMETO.Update.WebFileId, JALMETO.Update.WebFile)
    Private OnDownload As Boolean


    ''' <summary>
    ''' Step1 records the stage reached, so the error message names it. For example, an exception
    ''' inside HasUpdate is reported as "UpdateEditor.GetUpdate.Step2".
    ''' </summary>
    Private Sub ButtonUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bUpdate.Click
        Dim Step1 As Integer
        Try
            Step1 = 1
            Dim BeforeArgs As New cc.NorlaRix.Remoting.Update.UpdateBeforeEventArgs
            ' Handlers of the before-event can set Cancel, and the method then returns before the
            ' cursor or any control is touched.
            Me.Master.Events.DoBeforeLookForUpdate(BeforeArgs)
            If (BeforeArgs.Cancel = True) Then
                Return
            End If
            Application.WaitCursor = True
            ' Starts a BackGroundMaster. It is cleared once the check finishes and again after a
            ' foreground download.
            Me.Rotate()
            Me.lbFileName.Text = ""
            Me.lbDownloadInfo.Text = ""
            Me.bBreak.Enabled = True

            Step1 = 2
            Dim HasUpdate As Boolean = Me.Master.Web.HasUpdate()

            Step1 = 3
            Dim AfterArgs As New LookForUpdateAfterEventArgs(HasUpdate)
            Me.Master.Events.DoAfterLookForUpdate(AfterArgs)

            BGMaster.Clear()
            Application.WaitCursor = False

            Step1 = 4
            If (HasUpdate = True) Then
                Step1 = 5
                Dim Text As String = [To].Language("Ein Update ist vorhanden. Möchten Sie das Update jetzt laden", "È presente un aggiornamento. Volete caricarlo?", "An Update is present. Do you want to download it")
                ' OrElse skips the Yes/No prompt when IsAskBeforeDownload is False, so the
                ' download starts at once.
                If Me.Master.IsAskBeforeDownload = False OrElse [Do].Msg(Text, MsgBoxStyle.Information Or MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                    Step1 = 6
                    IsBreak = False
                    Me.bUpdate.Enabled = False
                    ' In background mode the user is warned not to exit, Downloading is raised and
                    ' DoBackGroundUpdate(True) is called. mHasDownloaded becomes True as soon as
                    ' that call returns.
                    If Me.Master.EnableBackgroundUpdate Then
                        Step1 = 7
                        Text = [To].Language("Die Programmaktualisierung wird im Hintergrund geladen. Bitte das Programm erst nach Beendigung der Aktualisierung schliessen.", "L' aggiornamento del programma viene scaricato nello sfondo. Per favore non chiudere il programma prima del completamento del download", "The Update will be downloaded in the background. Please do not close the program before the update is completed")
                        [Do].Msg(Text, MsgBoxStyle.Information, Me.Text)
                        RaiseEvent Downloading(Me, New System.EventArgs())
                        Me.Master.Web.DoBackGroundUpdate(True)
                        Me.mHasDownloaded = True
                    Else
                        Step1 = 8
                        If (Me.IsLog) Then
                            Me.Log("DownLoad.STARTED", Now.ToString)
                        End If
                        ' Exit is swapped for Break during the download, so the only button
                        ' offered is the one that sets IsBreak.
                        OnDownload = True
                        Me.bBreak.Visible = True
                        Me.bExit.Visible = False

                        Me.Rotate()
                        RaiseEvent Downloading(Me, New System.EventArgs())
                        Application.WaitCursor = True
                        Me.ProgressBar1.Visible = True
                        Me.LabelProgress.Visible = True
                        Me.bProxy.Visible = False

                        Step1 = 9
                        If (Me.IsLog) Then
                            Me.Log("DownLoad.Start1", Now.ToString)
                        End If
                        ' Must come before DownloadUpdate so the progress and cancel handlers
                        ' receive that download's events.
                        Me.Web = Me.Master.Web.WebService
                        Me.Master.Web.DownloadUpdate()
                        Step1 = 10
                        If (Me.IsLog) Then
                            Me.Log("DownLoad.End1", Now.ToString)
                        End If


                        ' HasUpdate is asked again after each download and, while it stays True,
                        ' another download follows, for at most three passes. For example, if one
                        ' update is still pending after the first pass, the second pass starts and
                        ' the third is skipped when HasUpdate then returns False.
                        If Me.Master.Web.HasUpdate() Then
                            Step1 = 11
                            If (Me.IsLog) Then
                                Me.Log("DownLoad.Start2", Now.ToString)
                            End If
                            Me.Master.Web.DownloadUpdate()
                            If (Me.IsLog) Then
                                Me.Log("DownLoad.End1", Now.ToString)
                            End If

                            If Me.Master.Web.HasUpdate() Then
                                Step1 = 12
                                If (Me.IsLog) Then
                                    Me.Log("DownLoad.Start3", Now.ToString)
                                End If
                                Me.Master.Web.DownloadUpdate()
                                If (Me.IsLog) Then
                                    Me.Log("DownLoad.End3", Now.ToString)
                                End If

                            End If
                        End If

                        Step1 = 13
                        OnDownload = False
                        BGMaster.Clear()
                        Me.ProgressBar1.Visible = False
                        Me.LabelProgress.Visible = False


                        If (Me.IsLog) AndAlso (Not Me.LogFile Is Nothing) Then
                            Me.LogFile.Log("End Update", Now.ToString)
                        End If
                        Step1 = 14
                        Me.bProxy.Visible = ShowProxy
                        Application.WaitCursor = False

                        Step1 = 15
                        ' After a Break, mHasDownloaded stays False and RestartApp is not called.
                        If Not IsBreak Then
                            mHasDownloaded = True
                        End If
                        If (Not Me.IsBreak) AndAlso Me.Master.RestartApplication Then
                            Me.Master.RestartApp()
                        End If

                        Step1 = 16
                        Me.bBreak.Visible = False
                        Me.bExit.Visible = True
                    End If
                    ' Reached in both branches, so the button disabled above is enabled again once
                    ' the work has been started or done.
                    Me.bUpdate.Enabled = True
                    If (Me.IsLog) Then
                        Me.Log("DownLoad.ENDED", Now.ToString)
                    End If

                End If
            Else
                ' The "no update" message, and deleting the Temp folder under UpdateDir, happen
                ' only if the server was reached. Otherwise nothing is shown.
                If Me.Master.Web.WasConnected Then
                    Me.Master.UpdateDir.Dir("Temp").Delete()
                    Dim Text As String = [To].Language("Es ist keine neue Aktualisierung vorhanden", "Non si trova nessun nuovo aggiornamento in Internet", "There is no Update on the Web")
                    [Do].Msg(Text, MsgBoxStyle.Information, Me.Text)
                End If
            End If
        Catch ex As Exception
            ' Puts the controls back into their idle state, as the normal end of a foreground
            ' download does, before reporting the exception with the reached step.
            OnDownload = False
            If Not Me.BGMaster Is Nothing Then
                BGMaster.Clear()
            End If
            Application.WaitCursor = False
            Me.ProgressBar1.Visible = False
            Me.LabelProgress.Visible = False
            Me.bProxy.Visible = ShowProxy
            Me.bBreak.Visible = False
            Me.bExit.Visible = True
            Me.bUpdate.Enabled = True
            [Do].Msg("UpdateEditor.GetUpdate.Step" & Step1, ex)

        End Try

    End Sub

    Private WithEvents BGMaster As cc.NorlaRix.Threading.BackGroundMaster
    ''' <summary>
    ''' Every call replaces BGMaster with a new instance whose BackGroundTimer has the interval
    ''' argument 500.
    ''' </summary>
    Private Sub Rotate()
        Dim RotationTimer As New cc.NorlaRix.Threading.BackGroundTimer(500)
        Me.BGMaster = New cc.NorlaRix.Threading.BackGroundMaster(RotationTimer)
    End Sub

    Private IsBreak As Boolean
    Private Sub Web_DirTransfer(ByVal sender As Object, ByVal e As cc.NorlaRix.Remoting.Web.DirTransferEventArgs) Handles Web.DirTransfer
        ' Cancelling here and in BeforeFileTransfer lets a Break take effect between directories
        ' and between files.
        e.Cancel = Me.IsBreak
    End Sub

    Private Sub Web_Doing(ByVal Operation As String, ByVal Description As String, ByVal Result As String) Handles Web.Doing
    End Sub

    Private Sub Web_BeforeFileTransfer(ByVal sender As Object, ByVal e As cc.NorlaRix.Remoting.Web.FileTransferBeforeEventArgs) Handles Web.BeforeFileTransfer
        e.Cancel = Me.IsBreak
        ' Shows the file id and its length, for example "Id (length text)", with the text produced
        ' by cc.NorlaRix.Data.File.ToLenghtText.
        Me.lbFileName.Text = e.WebFileId.Id & " (" & cc.NorlaRix.Data.File.ToLenghtText(e.WebFileId.Length) & ")"

    End Sub
    Private Sub Web_AfterFileTransfer(ByVal sender As Object, ByVal e As cc.NorlaRix.Remoting.Web.FileTransferEventArgs) Handles Web.AfterFileTransfer
        Dim Step1 As Integer
        Try
            ' Once a file is finished, TotalBytes is passed as both the completed and the total
            ' value. For example, 2048 bytes as the second of three files gives "2.00 / 2.00 KB
            ' (2/3)". Display errors are ignored.
            Me.LabelProgress.Text = Me.TextOf(e.TotalBytes, e.TotalBytes) & "  (" & e.NumberOfFile & "/" & e.NumberOfFiles & ")"
            Me.Refresh()
        Catch ex As Exception
        End Try

        Try
            ' Each property is logged separately, and Step1 tells which one failed if a read or
            ' write throws.
            If (Me.IsLog) Then
                Step1 = 1
                Me.Log("FileTransferAfter", vbNewLine)
                Step1 = 2
                Me.Log("BytesTransfered", e.BytesTransfered.ToString)
                Step1 = 3
                Me.Log("FilePart", e.FilePart)
                Step1 = 4
                Me.Log("PartLength", e.PartLength)
                Step1 = 5
                Me.Log("FileParts", e.FileParts)
                Step1 = 6
                Me.Log("NumberOfFile", e.NumberOfFile)
                Step1 = 7
                Me.Log("NumberOfFiles", e.NumberOfFiles)
                Step1 = 8
                Me.Log("Text", e.Text)
                Step1 = 9
                Me.Log("TotalBytes", e.TotalBytes)
                Step1 = 10
                Me.Log("WebFileId.Id", e.WebFileId.Id)
                Step1 = 11
                Me.Log("WebFileId.Length", e.WebFileId.Length)
                Step1 = 12
                Me.Log("WebFileId.Time", e.WebFileId.Time.ToString)
                Step1 = 13
                Me.LogFile.NewLines(2)
            End If

        Catch ex As Exception
            Dim Text As String = [To].Language("Fehler bei der Fortschritsanzeige", "Errore visualizzazione progresso", "Error on viewing the progress") & ".Step" & Step1
            [Do].Msg(Text, ex)

        End Try

    End Sub

    Private Sub Web_BeforeProgressInfo(ByVal sender As Object, ByVal e As cc.NorlaRix.Remoting.Web.ProgressionEventArgs) Handles Web.BeforeProgressInfo
    End Sub
    Private Sub Web_AfterProgressInfo(ByVal sender As Object, ByVal e As cc.NorlaRix.Remoting.Web.ProgressionEventArgs) Handles Web.AfterProgressInfo
        ' The display is updated first, whether or not logging is on.
        Me.UpdateInfo(e)

        If Me.IsLog Then
            Dim Step1 As Integer
            Try
                Step1 = 1
                Me.Log("AfterProgressInfo", vbNewLine)
                Step1 = 2
                Me.Log("BytesCompleted", e.BytesCompleted)
                Step1 = 3
                Me.Log("PartialFilePart", e.PartialFilePart)
                Step1 = 4
                Me.Log("NumberOfFile", e.NumberOfFile)
                Step1 = 5
                Me.Log("NumberOfFiles", e.NumberOfFiles)
                Step1 = 6
                Me.Log("PercentCompleted", e.PercentCompleted)
                Step1 = 7
                Me.Log("Text", e.Text)
                Step1 = 8
                Me.Log("TotalBytes", e.TotalBytes)
                Step1 = 9
                Me.LogFile.NewLines(2)
            Catch ex As Exception
                [Do].Msg("AfterProgressInfo.Step" & Step1, ex)

            End Try


        End If

    End Sub

    Private Sub UpdateInfo(ByVal e As cc.NorlaRix.Remoting.Web.ProgressionEventArgs)
        Try
            ' Convert.ToInt32 rounds the percentage. An exception, for example from a value
            ' outside the bar's range, is caught by the outer Try and leaves the labels unchanged
            ' for that event.
            Me.ProgressBar1.Value = Convert.ToInt32(e.PercentCompleted)
            Me.ProgressBar1.Refresh()

            ' Uses the same TextOf format as AfterFileTransfer, with bytes completed so far
            ' against the total.
            Dim Text As String = TextOf(e.BytesCompleted, e.TotalBytes) & "  (" & e.NumberOfFile & "/" & e.NumberOfFiles & ")"
            Me.LabelProgress.Text = Text
            Me.lbDownloadInfo.Text = e.Text & " " & Text
            Me.Refresh()
            ' DownloadUpdate runs inside the click handler, so pending messages are pumped here to
            ' repaint and to let a Break click be handled.
            System.Windows.Forms.Application.DoEvents()
            Try
                ' Exceptions from listeners are swallowed so they cannot interrupt the progress
                ' update.
                RaiseEvent AfterProgressChange(ProgressBar1.Maximum, ProgressBar1.Value)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try

    End Sub

#Region " Log "
    ''' <summary>
    ''' The first call on this editor creates Log\Update.Log under BinDir, deletes its old content
    ''' and writes a header. Later calls append to the same file, including calls from later update
    ''' clicks.
    ''' </summary>
    Private Sub Log(ByVal Text As String, ByVal Value As String)
        If (Me.LogFile Is Nothing) Then
            Me.LogFile = New cc.NorlaRix.Data.LogFile(Application.BinDir.Dir("Log").File("Update.Log"))
            Me.LogFile.Delete()
            Me.LogFile.Log("Begin Update: " & Now.ToString)
            Me.LogFile.NewLines(2)
        End If
        Me.LogFile.Log(Text, Value)
    End Sub
    ''' <summary>
    ''' Logging is on unless this flag is changed, so every download step is written to the log.
    ''' </summary>
    Private IsLog As Boolean = True
    Private LogFile As cc.NorlaRix.Data.LogFile
#End Region

    ''' <summary>
    ''' The unit is chosen from Length alone, and Complete is shown in that same unit. For example,
    ''' Complete 524288 and Length 1572864 fall in the MB case and give "0.50 / 1.50 MB". A Length
    ''' of 800 gives "Complete/800 bytes".
    ''' </summary>
    Private Function TextOf(ByVal Complete As Integer, ByVal Length As Integer) As String
        Select Case Length
            Case Is < 1024 'Bytes 
                Return Complete & "/" & Length.ToString & " bytes"
            Case Is < 1048576 'kbytes
                Return Format(Complete / 1024, "#,0.00 ") & "/ " & Format(Length / 1024, "#,0.00 KB")
            Case Is < 1073741824 'Mbytes
                Return Format(Complete / 1048576, "#,0.00 ") & "/ " & Format(Length / 1048576, "#,0.00 MB")
            Case Else  'Gbytes
                Return Format(Complete / 1073741824, "#,0.00 ") & "/ " & Format(Length / 1073741824, "#,0.00 GB")
        End Select
    End Function
    
    Private Sub bProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bProxy.Click
        ' The proxy is reassigned to the web service only when Edit returns True.
        If Me.Master.ProxySettings.Edit Then
            Me.Master.Web.WebService.AssignProxy()
        End If
    End Sub

    ''' <summary>
    ''' The file-name and download-info labels follow the progress bar's visibility. When the bar
    ''' appears, listeners get its current Maximum and Value.
    ''' </summary>
    Private Sub ProgressBar1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProgressBar1.VisibleChanged
        Me.lbDownloadInfo.Visible = Me.ProgressBar1.Visible
        Me.lbFileName.Visible = Me.ProgressBar1.Visible
        If Me.ProgressBar1.Visible Then
            Try
                RaiseEvent AfterProgressChange(ProgressBar1.Maximum, ProgressBar1.Value)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Carries the progress bar's Maximum and Value. It is raised on each progress update and
    ''' whenever the bar becomes visible.
    ''' </summary>
    Friend Event AfterProgressChange(ByVal Maximum As Integer, ByVal Value As Integer)

#End Region

End Class
End Namespace
