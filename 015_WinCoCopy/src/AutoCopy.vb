''' <summary>
''' Copies a fixed set of .WCo data files from a configured source directory to a target directory,
''' then syncs an update directory into SystemFiles\Update beside the target, showing progress on
''' Form1. Settings come from an INI-style file that is read once into a cached bag, and the source,
''' target and update directories are built lazily from that bag and cached. FillMe must run first:
''' it stores the form, lists every file whose Verify against the target returns False, and sums
''' their lengths into Bytes. CopyFiles then counts that total down in MoreBytes as each file
''' starts.
''' </summary>
Public Class AutoCopy

  ''' <summary>
  ''' Checked before each source file and before the update sync.
  ''' </summary>
  Public Cancel As Boolean
  ''' <summary>
  ''' Total length of the listed files, summed by FillListViewAdd.
  ''' </summary>
  Public Bytes As Long
  ''' <summary>
  ''' Bytes still to copy: set to Bytes after listing, then reduced by each file's length as that
  ''' file becomes current.
  ''' </summary>
  Public MoreBytes As Long

  Private Form1 As Form1
  ''' <summary>
  ''' Files started so far, shown as Count / rows.
  ''' </summary>
  Private Count As Integer

#Region " IniPars "
  ''' <summary>
  ''' Shows MB above 1024 KB and KB otherwise, with two decimals in the current culture; e.g.
  ''' 3,145,728 bytes gives "3.00 MB", while 512,000 gives "500.00 KB".
  ''' </summary>
  Private Function BytesText(ByVal Bytes As Decimal) As String
    If Bytes / 1024 > 1024 Then
      Return Math.Round((Bytes / 1024) / 1024, 2).ToString("#,0.00") & " MB"
    Else
      Return Math.Round(Bytes / 1024, 2).ToString("#,0.00") & " KB"
    End If
  End Function


#End Region

#Region " Public methods "
  ''' <summary>
  ''' Only on OK are the cached directories repointed and the bag written back to the INI file, with
  ''' Chr(255) turned back into line breaks, the reverse of what IniPars does when reading.
  ''' </summary>
  Public Sub EditSettings()
    Dim SettingsFrm As New SettingsFrm()
    Dim Result As DialogResult = SettingsFrm.Fill(IniPars, Form1)
    If Result = DialogResult.OK Then
      SourceDir.LongName = IniPars.TextValue("SourceDir")
      TargetDir.LongName = IniPars.TextValue("TargetDir")
      UpdateDir.LongName = IniPars.TextValue("UpdateDir")
      Dim Content As String = IniPars.ToString.Replace(Chr(255), vbCrLf)
      IniFile.Content = Content
    End If
  End Sub

  ''' <summary>
  ''' Works only when both source and target exist; the WinCo files are copied before the update
  ''' sync.
  ''' </summary>
  Public Sub CopyFiles()
    If SourceDir.Exists Then
      If TargetDir.Exists Then
        cc.NorlaRix.Application.WaitCursor = True
        CopyWinCoFiles()
        CopyUpdateFiles()
      Else
      End If
    Else
    End If
  End Sub

  ''' <summary>
  ''' Must precede CopyFiles so that Form1 is set; otherwise ActivateOnForm returns Nothing and no
  ''' progress is shown.
  ''' </summary>
  Friend Sub FillMe(ByVal Form1 As Form1)
    Me.Form1 = Form1
    Log("fillMe")
    If SourceDir.Exists Then
      If TargetDir.Exists Then
        Form1.Label4.Text = SourceDir.LongName
        Form1.Label6.Text = TargetDir.LongName
        Log("FillListView")
        FillListView()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Uses the same name filter and Verify check as CopyWinCoFiles, so the rows list the files the
  ''' copy loop will handle. WinCo.Exe is added whenever the update directory exists.
  ''' </summary>
  Private Sub FillListView()
    For Each SourceFile As cc.NorlaRix.Data.File In SourceDir.Files("*.WCo")
      If IsFileToCopy(SourceFile.Name) Then
        Dim TargetFile As cc.NorlaRix.Data.File = TargetDir.File(SourceFile.Name)
        If Not SourceFile.Verify(TargetFile) Then
          FillListViewAdd(SourceFile)

        End If
      End If
    Next
    If UpdateDir.Exists Then
      FillListViewAdd(UpdateDir.File("WinCo.Exe"))
    End If
    Form1.Label7.Text = BytesText(Bytes)
    Form1.Label8.Text = Form1.ListView1.Items.Count
    Form1.bCopy.Enabled = (Form1.ListView1.Items.Count > 0)
    Form1.Refresh()
    MoreBytes = Bytes
    Log("After LW")
  End Sub

  ''' <summary>
  ''' Each row's Text is the file name, which ActivateOnForm later matches to find the row; Bytes
  ''' grows by the exact length.
  ''' </summary>
  Private Sub FillListViewAdd(ByVal File As cc.NorlaRix.Data.File)
    Dim LVI As New ListViewItem(File.Name)
    LVI.SubItems.Add(File.LastTime.ToString)
    LVI.SubItems.Add(File.LengthKB)
    Form1.ListView1.Items.Add(LVI)
    Bytes += File.Length
  End Sub

  ''' <summary>
  ''' Labels show the remaining bytes before this file's length is subtracted; e.g. with 10 MB
  ''' listed and a 4 MB first file, the label reads "10.00 MB / 10.00 MB" and MoreBytes drops to 6
  ''' MB. Returns the first matching row, bolded, or Nothing when there is no form or no match.
  ''' </summary>
  Private Function ActivateOnForm(ByVal File As cc.NorlaRix.Data.File, _
                                  ByVal TargetFile As cc.NorlaRix.Data.File) As ListViewItem
    Dim LVI As ListViewItem = Nothing
    If Form1 IsNot Nothing Then
      Form1.Label4.Text = File.LongName
      Form1.Label6.Text = TargetFile.LongName
      Form1.Label7.Text = BytesText(MoreBytes) & " / " & BytesText(Bytes)
      MoreBytes -= File.Length
      Form1.Label8.Text = Count & " / " & Form1.ListView1.Items.Count
      Form1.Refresh()
      For Each X As ListViewItem In Form1.ListView1.Items
        If X.Text = File.Name Then
          LVI = X
          LVI.Font = New Font(LVI.Font, FontStyle.Bold)

          Exit For
        End If
      Next
    End If
    Return LVI
  End Function

  ''' <summary>
  ''' Walks the source directory again rather than the rows and repeats the pattern and Verify
  ''' checks for each file.
  ''' </summary>
  Private Sub CopyWinCoFiles()
    For Each SourceFile As cc.NorlaRix.Data.File In SourceDir.Files("*.WCo")
      If Cancel Then Exit For
      If IsFileToCopy(SourceFile.Name) Then
        Dim TargetFile As cc.NorlaRix.Data.File = TargetDir.File(SourceFile.Name)
        If Not SourceFile.Verify(TargetFile) Then
          Count += 1
          Dim LVI As ListViewItem = ActivateOnForm(SourceFile, TargetFile)
          ' Lets the form repaint and handle input before the copy call blocks.
          Application.DoEvents()
          Dim Result As cc.NorlaRix.Data.File.Result = SourceFile.Copy(TargetDir)
          ' A failed copy shows a localized message with the file name and last error, then
          ' continues with the next file; the row's image is left unchanged.
          If Not Result.Done Then
            Dim Details As String = SourceFile.Name & vbCrLf & vbCrLf & SourceFile.LastErr
            Message("Die Datei konnte nicht kopiert werden",
            "La copia del file ha dato errore",
            "The copy of the file raises an exception",
            Details, MsgBoxStyle.Exclamation)
          Else
            ' MoreBytes was already reduced by ActivateOnForm, so the label now reflects this file
            ' as done.
            If LVI IsNot Nothing Then
              Form1.Label7.Text = BytesText(MoreBytes) & " / " & BytesText(Bytes)
              LVI.ImageIndex = 0
            End If

          End If
          ' Bold is cleared on both outcomes, so only the current file stands out.
          If LVI IsNot Nothing Then LVI.Font = New Font(LVI.Font, FontStyle.Regular)

        End If
      End If

    Next
  End Sub

  ''' <summary>
  ''' The name is lowered first, so matching ignores case. Each ? in Like matches exactly one
  ''' character, so "WinCo0001.WCo" matches but "WinCo01.wco" does not. Any other name falls through
  ''' the Select and returns the default False.
  ''' </summary>
  Private Function IsFileToCopy(ByVal FileName As String) As Boolean
    FileName = FileName.ToLower
    If FileName Like "winco????.wco" Then
      Return True
    ElseIf FileName Like "events????.wco" Then
      Return True
    ElseIf FileName Like "arch????.wco" Then
      Return True
    ElseIf FileName Like "catalog?.wco" OrElse
           FileName Like "catalog??.wco" Then
      Return True
    Else
      Select Case FileName
        Case "pictures.wco",
             "parameters.wco"
          Return True

      End Select
    End If
  End Function

  ''' <summary>
  ''' The destination is SystemFiles\Update under the target's parent. The whole directory is
  ''' synced, although only WinCo.Exe has a row.
  ''' </summary>
  Private Sub CopyUpdateFiles()
    If UpdateDir.Exists AndAlso Not Cancel Then
      If TargetDir.Exists Then
        Dim UpdateTargetDir As cc.NorlaRix.Data.Dir = TargetDir.Parent.Dir("SystemFiles").Dir("Update")
        ' Updates the labels and returns the row for WinCo.Exe. It also subtracts WinCo.Exe's length,
        ' matching the row FillListView added for it.
        Dim LVI As ListViewItem = ActivateOnForm(UpdateDir.File("WinCo.Exe"), UpdateTargetDir.File("WinCo.Exe"))
        Dim Synced As Boolean = UpdateDir.SyncDir(UpdateTargetDir)
        If LVI IsNot Nothing Then
          ' Only a successful sync refreshes the byte label and marks the row; bold is cleared
          ' either way.
          If Synced Then
            Form1.Label7.Text = BytesText(MoreBytes) & " / " & BytesText(Bytes)
            LVI.ImageIndex = 0
          End If
          LVI.Font = New Font(LVI.Font, FontStyle.Regular)
          Form1.Refresh()
        End If

      Else

      End If
    End If
  End Sub

#End Region

#Region " Private IniPars "
  Private Function Message(ByVal Deu As String,
      ByVal Ita As String,
      ByVal Eng As String) As MsgBoxResult
    Return Message(Deu, Ita, Eng, "", MsgBoxStyle.Information)
  End Function
  ''' <summary>
  ''' German and Italian are chosen explicitly and English for any other language id; a non-empty
  ''' Pars is appended after a blank line.
  ''' </summary>
  Private Function Message(ByVal Deu As String,
      ByVal Ita As String,
      ByVal Eng As String,
      ByVal Pars As String,
      ByVal Style As MsgBoxStyle) As MsgBoxResult
    Dim Mes As String = ""
    Select Case cc.NorlaRix.Application.LanguageId
      Case cc.Country.Language.LanguageIds.German
        Mes = Deu
      Case cc.Country.Language.LanguageIds.Italian
        Mes = Ita
      Case Else
        Mes = Eng
    End Select
    If Pars > "" Then Mes &= vbCrLf & vbCrLf & Pars
    Return MsgBox(Mes, Style)
  End Function

#End Region

#Region " Private Pars "
  Private mPars As cc.NorlaRix.Data.Bag
  ''' <summary>
  ''' Built once and cached in mPars. Line breaks become Chr(255), and one is appended when the text
  ''' lacks a trailing one, so every entry ends with the same separator. Any read or parse error
  ''' yields an empty bag instead of throwing. Because the bag is cached, the hint about missing
  ''' SourceDir or TargetDir appears at most once.
  ''' </summary>
  Private ReadOnly Property IniPars() As cc.NorlaRix.Data.Bag
    Get
      If mPars Is Nothing Then
        Log("GetPars")
        Try
          Dim Text As String = IniFile.Content.Replace(vbCrLf, Chr(255))
          If Text > "" AndAlso Not Text.EndsWith(Chr(255)) Then
            Text &= Chr(255)
          End If
          mPars = New cc.NorlaRix.Data.Bag(Text)
          Log("IniPars ok")
        Catch ex As Exception
          mPars = New cc.NorlaRix.Data.Bag()
          Log("IniPars Ex: " & ex.Message)
        End Try
        If mPars.Value("SourceDir") = "" OrElse
           mPars.Value("TargetDir") = "" Then
          Log("Before IniMes")
          Message("Die Daten-Verzeichnisse müssen unter 'Settings' eingestellt werden",
                  "Dovete configurare le cartelle dei dati in 'settings'",
                  "Do you need to set the data directories in 'settings'")
          Log("After IniMes")
        End If
      End If
      Return mPars
    End Get
  End Property

  ''' <summary>
  ''' Calls Run on the same file that EditSettings writes.
  ''' </summary>
  Public Sub ShowIniFile()
    IniFile.Run()
  End Sub

  Private mIniFile As cc.NorlaRix.Data.File

  ''' <summary>
  ''' The IniFile argument is used only if that file exists. Otherwise AutoCopy.ini in the binary
  ''' directory is used, whether or not it exists.
  ''' </summary>
  Private Function IniFile() As cc.NorlaRix.Data.File
    If mIniFile Is Nothing Then
      If cc.NorlaRix.Application.Args.ContainsKey("IniFile") Then
        mIniFile = New cc.NorlaRix.Data.File(cc.NorlaRix.Application.Args("IniFile").Text)
      End If
      If mIniFile Is Nothing OrElse
         Not mIniFile.Exists Then
        mIniFile = cc.NorlaRix.Application.BinDir.File("AutoCopy.ini")
      End If
    End If
    Return mIniFile
  End Function

  Private mSourceDir As cc.NorlaRix.Data.Dir
  ''' <summary>
  ''' An empty setting falls back to a fixed path. Exists on the resulting directory then decides
  ''' whether FillMe and CopyFiles do any work.
  ''' </summary>
  Private ReadOnly Property SourceDir() As cc.NorlaRix.Data.Dir
    Get
      If mSourceDir Is Nothing Then
        Dim Path As String = IniPars.Value("SourceDir")
        If Path = "" Then
          Path = "H:\missingparameters"
        End If
        Log("mSourceDir")
        mSourceDir = New cc.NorlaRix.Data.Dir(Path)
      End If
      Return mSourceDir
    End Get
  End Property

  Private mTargetDir As cc.NorlaRix.Data.Dir
  ''' <summary>
  ''' Same lazy pattern with the TargetDir setting; its parent also holds the SystemFiles\Update
  ''' folder used by CopyUpdateFiles.
  ''' </summary>
  Private ReadOnly Property TargetDir() As cc.NorlaRix.Data.Dir
    Get
      If mTargetDir Is Nothing Then
        Dim Path As String = IniPars.Value("TargetDir")
        If Path = "" Then
          Path = "H:\missingparameters"
        End If
        Log("mTargetDir")
        mTargetDir = New cc.NorlaRix.Data.Dir(Path)
      End If
      Return mTargetDir
    End Get
  End Property

  Private mUpdateDir As cc.NorlaRix.Data.Dir
  ''' <summary>
  ''' When this directory does not exist, both the WinCo.Exe row and the sync are skipped.
  ''' </summary>
  Private ReadOnly Property UpdateDir() As cc.NorlaRix.Data.Dir
    Get
      If mUpdateDir Is Nothing Then
        Dim Path As String = IniPars.Value("UpdateDir")
        If Path = "" Then
          Path = "H:\missingparameters"
        End If
        mUpdateDir = New cc.NorlaRix.Data.Dir(Path)
      End If
      Return mUpdateDir
    End Get
  End Property

  Private mWinCoDir As cc.NorlaRix.Data.Dir
  Private ReadOnly Property WinCoDir() As cc.NorlaRix.Data.Dir
    Get
      If mWinCoDir Is Nothing Then
        mWinCoDir = TargetDir.Parent
      End If
      Return mWinCoDir
    End Get
  End Property

#End Region


End Class
