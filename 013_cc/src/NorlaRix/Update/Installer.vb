' Decides whether a finished download in an update folder should be installed, and if so starts a
' separate installer executable with quoted arguments. The shared CheckForUpdate first compares
' the timestamp of the update info file with the installed one (or the registry value LastUpdate),
' then requires DownloadState "Complete", then checks update files against their installed copies
' until one differs. The instance path is shorter: HasUpdate sorts the update folder into an
' UpdateStates value, and DoUpdate runs the installer only for NewFilesArePresent. In Install
' mode, files that match their installed copies are deleted from the update folder as they are
' checked.
Option Compare Text

Namespace NorlaRix.Update
  ''' <summary>
  ''' Hands the Installer instance to event handlers; it is set once in the constructor and
  ''' read-only afterwards.
  ''' </summary>
  Public Class UpdateLoadedEventArgs : Inherits EventArgs
    Public ReadOnly Property Installer() As Installer
      Get
        Return mInstaller
      End Get
    End Property
    Private mInstaller As Installer
    Public Sub New(Installer As Installer)
      mInstaller = Installer
    End Sub
  End Class
  Public Class UpdateLoadingEventArgs : Inherits UpdateLoadedEventArgs
    Public Cancel As Boolean
    ''' <summary>
    ''' Each read calls Installer.HasUpdate again, which scans the update folder and, in Install
    ''' mode, deletes matching files; CBool turns any nonzero UpdateStates value into True.
    ''' </summary>
    Public ReadOnly Property HasUpdate() As Boolean
      Get
        Return CBool(Installer.HasUpdate)
      End Get
    End Property
    Public Sub New(Installer As Installer)
      MyBase.New(Installer)
    End Sub
  End Class
	Public Class Installer
#Region "Public"
#Region "Shared Properties"
    ''' <summary>
    ''' Falls back to Application.BinDir on first read; assigning Nothing makes the next read fall
    ''' back again.
    ''' </summary>
    Public Shared Property BinDir() As Data.Dir
      Get
        If mBinDir Is Nothing Then mBinDir = Application.BinDir
        Return mBinDir
      End Get
      Set(value As Data.Dir)
        mBinDir = value
      End Set
    End Property
		Private Shared mBinDir As Data.Dir
    ''' <summary>
    ''' When set, turns on the start log even without the LogUpdateStart argument.
    ''' </summary>
    Public Shared IsLogging As Boolean
#End Region
#Region "Shared Methods"
    ''' <summary>
    ''' Passes an empty bag, so the CompanyDir and DesignsDir installer arguments come from empty
    ''' entries.
    ''' </summary>
    Public Shared Function CheckForUpdate(Mode As Update.InstallMode, UpdDir As Data.Dir, ExeName As String, ServiceName As String, BaseDirName As String) As Boolean
    Return CheckForUpdate(Mode, UpdDir, ExeName, ServiceName, BaseDirName, New Data.Bag)
  End Function
    ''' <summary>
    ''' Returns True only when the installer was launched; every failed condition along the way
    ''' leaves the result False.
    ''' </summary>
    Public Shared Function CheckForUpdate(Mode As Update.InstallMode, UpdDir As Data.Dir, ExeName As String, ServiceName As String, BaseDirName As String, Pars As Data.Bag) As Boolean
    Dim RetVal As Boolean
    ' Count <= 1 allows the current process itself but stops when a second instance of ExeName is
    ' running; the NoUpdate or debug arguments skip the check entirely.
    If Not Application.Args.IsNoUpdate AndAlso Not Application.Args.IsDebugMode AndAlso New Execution.Processes(ExeName).Count <= 1 Then
      With BinDir
        If Pars Is Nothing Then Pars = New Data.Bag

        Dim log = New Data.LogFile(.FileDir + "NorlaRix.Installer.Start.Log", Data.LogFile.LogFileTypes.LogText) With {.Enabled = Application.Args.ContainsKey("LogUpdateStart") OrElse IsLogging}
        log.CreateLogFile()
        ' Without an explicit folder, the "Update" subfolder of BinDir is used.
        If UpdDir Is Nothing Then UpdDir = .[Dir]("Update")

        If UpdDir.Exists Then
          log.Log("UpdateDir exists")
          ' The file count converts implicitly to Boolean, so any nonzero count passes.
          If UpdDir.Files.Count Then
            UpdDir("temp").Delete()
            log.Log("UpdateDir has files")
            Dim InstallerExeName = "NorlaRix.Installer.exe"
            ' Looks for the installer in the update folder first, then in the bin folder.
            Dim InstallerExe As Data.File = UpdDir.File(InstallerExeName)
            If Not InstallerExe.Exists Then InstallerExe = .File(InstallerExeName)
            If Not InstallerExe.Exists Then
              InstallerExeName = "NorlaRix.Installer.exe"
              InstallerExe = New Data.File(UpdDir.FileDir + InstallerExeName)
            End If
            log.Log("Installer is", InstallerExe.Name)
            Dim UpdInfo As Data.File = UpdDir.File("Update Info.Xml")
            ' Timestamps are compared as OLE Automation date strings; equal strings mean this
            ' update was already handled, unless the ForseUpdate argument is given.
            Dim ClickOnceTimeString = UpdInfo.LastTime.ToOADate.ToString
            Dim InstalledInfo As Data.File = .File("Update Info.Xml")
            Dim InstalledTimeString As String
            If InstalledInfo.Exists Then
              InstalledTimeString = InstalledInfo.LastTime.ToOADate.ToString
            Else
              InstalledTimeString = My.LayoutMaster.RegistrySetting("LastUpdate")
            End If
            If ClickOnceTimeString <> InstalledTimeString OrElse Application.Args.IsForseUpdate Then
              Dim UpdInfoDataBox = New Data.DataBox("Update", UpdInfo.LongName)
              Dim DownloadState = UpdInfoDataBox.Value("DownloadState")
              ' Option Compare Text makes this comparison case-insensitive, so "complete" also
              ' matches.
              If DownloadState = "Complete" Then

                Dim BaseDir = New Data.Dir(BaseDirName)
                log.Log("DownloadState is", "Complete")
                Dim IsNewer = False
                For Each File As Data.File In UpdDir.Files
                  ' The installer itself and any xml file are never treated as payload.
                  If Not File.Name.Equals(InstallerExeName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not File.Ext.ToLower.Equals("xml") Then
                    ' InstallerExeName is only ever assigned this one name, so in Install mode the
                    ' first payload file counts as newer without being verified.
                    If Mode = Update.InstallMode.Install AndAlso InstallerExeName = "NorlaRix.Installer.exe" Then
                      IsNewer = True
                      Exit For
                    Else
                      Dim CurrentFile As Data.File
                      Dim SubPos = File.Name.IndexOf("@")
                      If SubPos < 0 Then
                        CurrentFile = .File(File.Name)
                      Else
                        Dim WorkDir As Data.Dir = BaseDir(File.Name.Substring(0, SubPos))
                        CurrentFile = WorkDir.File(File.Name.Substring(SubPos + 1))
                      End If
                      If Not File.Verify(CurrentFile) Then
                        log.Log("Other version file", File.Name)
                        IsNewer = True
                        Dim InstallerLog As New Data.LogFile(.FileDir + "NorlaRix.Installer.Log", Data.LogFile.LogFileTypes.LogText)
                        If InstallerLog.Exists Then
                          ' If the installer log was written less than three seconds ago, the
                          ' update is abandoned, so a start-install-restart cycle cannot repeat
                          ' immediately.
                          If InstallerLog.LastTime.AddSeconds(3) > Now Then
                            log.Log("Break Update because of infinitiv loop", "LogFileTime is " + InstallerLog.LastTime.ToString + " - NowTime is " + Now.ToString)
                            IsNewer = False
                            Exit For
                          End If
                        End If
                        log.Log(File.Name, "Logged")
                        ' Writing these entries also refreshes the log's last time, which arms the
                        ' three-second check for the next start.
                        InstallerLog.Log("")
                        InstallerLog.Log("Program starts at ", Now.ToString)
                        InstallerLog.Log("Found new version of", File.Name)
                        InstallerLog.Log("New file date", File.LastTime.ToString)
                        InstallerLog.Log("Old file date", CurrentFile.LastTime.ToString)
                        InstallerLog.Log("New file Length", File.Length.ToString)
                        InstallerLog.Log("Old file Length", CurrentFile.Length.ToString)
                        ' Only the first differing file is examined and logged.
                        Exit For
                      Else
                        If Mode = Update.InstallMode.Install Then
                          log.Log("Same version file will be deleted", File.Name)
                          ' In Install mode, a file identical to its installed copy is removed
                          ' from the update folder.
                          File.Delete()
                        Else
                          log.Log("Same file version", File.Name)
                        End If
                      End If

                    End If
                  End If
                Next
                If InstallerExe.Exists Then
                  If Not IsNewer Then
                    ' When no main file differs, files in DynamicComponents are compared with the
                    ' folder of the same name under the bin folder, and the first mismatch
                    ' triggers the update.
                    Dim DynamicDir As Data.Dir = UpdDir("DynamicComponents")
                    If DynamicDir.Exists AndAlso DynamicDir.Files.Count Then
                      For Each UpdFile As Data.File In DynamicDir.Files
                        Dim CurrentFile As Data.File = .[Dir](DynamicDir.Name).File(UpdFile.Name)
                        If Not UpdFile.Verify(CurrentFile) Then
                          log.Log("At least one Dynamic Component File is to update", UpdFile.Name)
                          IsNewer = True
                          Exit For
                        Else
                          log.Log("Same file version", UpdFile.Name)
                        End If
                      Next
                    End If
                  End If
                  If IsNewer Then
                    log.Log("Before starting Installer")
                    ' The installer is run from the bin folder when the copy succeeds; if the copy
                    ' fails, it runs from where it was found.
                    If InstallerExe.Dir <> BinDir Then
                      If InstallerExe.Copy(BinDir).Done Then
                        log.Log("Copy Installer to BIN-Dir", "Done")
                        InstallerExe = BinDir.File(InstallerExe.Name)
                      Else
                        log.Log("Copy Installer to BIN-Dir", "Failed")
                      End If
                    End If
                    ' Argument order is mode, bin path, update path, exe name, service name, base
                    ' dir name, CompanyDir, DesignsDir; quoting keeps a path like C:\My App as one
                    ' argument.
                    Dim InstallerCommands = {Mode.ToString, .LongName, UpdDir.LongName, ExeName, ServiceName, BaseDirName, Pars.TextValue("CompanyDir"), Pars.TextValue("DesignsDir")}

                    For i As Short = 0 To InstallerCommands.Length - 1
                      InstallerCommands(i) = """" + InstallerCommands(i) + """"
                    Next
                    ' Stores the current command line in the VB application settings under ExeName
                    ' + ".Args" before launching.
                    SaveSetting("NorlaRix", "Installer", ExeName + ".Args", Application.Args.GetCommandsLine)

                    Dim result = InstallerExe.Run(InstallerCommands)
                    log.Log("Installer started. Result is", CType(result IsNot Nothing, String))
                    ' True is returned once Run has been called, whatever it returned; the result
                    ' is only logged.
                    RetVal = True
                    Return RetVal
                  Else
                    ' Recording the update's timestamp as LastUpdate makes the comparison above
                    ' skip this update on later starts when no installed info file exists.
                    If Mode = Update.InstallMode.Install AndAlso InstallerExe.Dir <> BinDir Then InstallerExe.Delete()
                    My.LayoutMaster.RegistrySetting("LastUpdate") = ClickOnceTimeString
                  End If
                End If
                log.Log("Installer does not exist", InstallerExe.LongName)
                log.CloseLogFile()
              End If
            End If
          End If
        End If
			End With
		End If
		Return RetVal
	End Function
#End Region
		Public Sub New()
    End Sub
#End Region
#Region "Public"
    ''' <summary>
    ''' Controls whether HasUpdate deletes matching files and whether DoUpdate deletes the installer
    ''' when nothing is new.
    ''' </summary>
    Public InstallMode As Update.InstallMode
#Region "Properties"
    Public Property BinaryDir() As Data.Dir
      Get
        If mBinaryDir Is Nothing Then mBinaryDir = Application.BinDir
        Return mBinaryDir
      End Get
      Set(value As Data.Dir)
        mBinaryDir = value
      End Set
    End Property
		Private mBinaryDir As Data.Dir
    ''' <summary>
    ''' Defaults lazily to the "Update" subfolder of Application.BinDir.
    ''' </summary>
    Public Property UpdateDir() As Data.Dir
      Get
        If mUpdateDir Is Nothing Then
          mUpdateDir = Application.BinDir("Update")
        End If
        Return mUpdateDir
      End Get
      Set(value As Data.Dir)
        mUpdateDir = value
      End Set
    End Property
    Private mUpdateDir As Data.Dir
    ''' <summary>
    ''' On first read, looks in UpdateDir and then in Application.BinDir, not BinaryDir, and caches
    ''' the result.
    ''' </summary>
    Public Property InstallerExe() As Data.File
      Get
        If mInstallerExe Is Nothing Then
          Dim InstallerExeName = "NorlaRix.Installer.exe"
          mInstallerExe = UpdateDir.File(InstallerExeName)
          If Not mInstallerExe.Exists Then mInstallerExe = Application.BinDir.File(InstallerExeName)
        End If
        Return mInstallerExe
      End Get
      Set(value As Data.File)
        mInstallerExe = value
      End Set
    End Property
    Dim mInstallerExe As Data.File
#End Region
#Region "Fields"
    Public ExeName As String
    Public ServiceName As String
    Public BaseDir As Data.Dir
#End Region
#Region "Methods"
    ''' <summary>
    ''' Returns the first state that applies: missing folder, empty folder, incomplete download,
    ''' missing installer, then file comparison. Unlike CheckForUpdate, it does no timestamp check,
    ''' no "@" mapping and no DynamicComponents scan.
    ''' </summary>
    Public Function HasUpdate() As UpdateStates
    Dim RetVal As UpdateStates
    With UpdateDir
      If Not .Exists Then
        RetVal = UpdateStates.DirNotExists
      Else
        If .Files.Count = 0 Then
          RetVal = UpdateStates.NoNewFilesPresent
        Else
          Dim UpdInfoDataBox = New Data.DataBox("Update", .FileDir + "Update Info.Xml")
          Dim DownloadState = UpdInfoDataBox.Value("DownloadState")
          If DownloadState <> "Complete" Then
            RetVal = UpdateStates.DownLoadNotComplete
          Else
            If Not InstallerExe.Exists Then
              RetVal = UpdateStates.MissingInstallerExe
            Else
              Dim InstallerExeName = InstallerExe.Name
              For Each File As Data.File In .Files
                If Not File.Name.Equals(InstallerExeName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not File.Ext.ToLower.Equals("xml") Then
                  ' Every payload file is compared with the same name in BinaryDir; the first
                  ' mismatch returns at once.
                  Dim InstalledFile = BinaryDir.File(File.Name)
                  If Not File.Verify(InstalledFile) Then
                    RetVal = UpdateStates.NewFilesArePresent
                    Return RetVal
                  Else
                    If InstallMode = Update.InstallMode.Install Then
                      File.Delete()
                    End If
                  End If
                End If
              Next
              RetVal = UpdateStates.NoNewFilesPresent
            End If
          End If
        End If
      End If
    End With
    Return RetVal
  End Function
    Public Function DoUpdate() As Boolean
		Dim RetVal As Boolean
		If HasUpdate = UpdateStates.NewFilesArePresent Then
      ' Paths are compared case-insensitively; a failed copy is tolerated only if BinaryDir
      ' already holds a file with that name, and in that case the original location is still used.
      If InstallerExe.Dir.LongName.Equals(BinaryDir.LongName, StringComparison.CurrentCultureIgnoreCase) = False Then
        If InstallerExe.Copy(BinaryDir).Done Then
          InstallerExe = BinaryDir.File(InstallerExe.Name)
        Else
          If BinaryDir.File(InstallerExe.Name).Exists = False Then Return False
        End If
      End If
      ' Six arguments, without CompanyDir or DesignsDir; BaseDir must be set beforehand because
      ' its LongName is read here.
      Dim InstallerCommands = {InstallMode.ToString, BinaryDir.LongName, UpdateDir.LongName, ExeName, ServiceName, BaseDir.LongName}

      For i As Short = 0 To InstallerCommands.Length - 1
        InstallerCommands(i) = """" + InstallerCommands(i) + """"
      Next
      ' Success means Run returned an object; Nothing leaves the result False.
      If InstallerExe.Run(InstallerCommands) IsNot Nothing Then RetVal = True
    Else
      ' In Install mode, the installer is deleted when HasUpdate reports anything other than new
      ' files.
      If InstallMode = Update.InstallMode.Install AndAlso InstallerExe.Dir IsNot BinaryDir Then
        InstallerExe.Delete()
      End If
    End If
    Return RetVal
  End Function
#End Region
#End Region
	End Class
End Namespace
