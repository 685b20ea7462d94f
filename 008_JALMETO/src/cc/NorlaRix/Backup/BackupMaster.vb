' BackupMaster runs backup jobs described by data boxes. For each entry under "BackupDirs" it
' reads settings into its fields and the Filter structure. It then either builds a zip archive in
' a temp folder from the source tree, which FillCopy later uploads to a web service and/or moves
' to the destination, or it copies files straight to the destination. Every directory and file
' raises a Processing event whose args can cancel that item or set the shared Break flag, and all
' recursive loops check that flag. The ZipFile setter opens the archive for update, so Close must
' run before the archive is sent or moved.
#Region "imports"
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Security
Imports cc.NorlaRix.Remoting.Web
Imports System.IO

#End Region 'imports

Namespace cc.NorlaRix.Backup
Public Class BackupMaster

#Region "Backup Routinen"

#Region "Backup Type File or Value"

#Region "Dir"

	''' <summary>
	''' Set Files in the Dir to the Backupfile. Files excluded from Filter (Filepattern,timeInterval)
	''' would not be set
	''' </summary>
	''' <param name="Dir"></param>
	''' <returns></returns>
	''' <remarks>
	''' Use Filter to determine which files will be added and which not
	''' All files added will be included TargetFilePath and excluded SourceFilePath
	'''</remarks>
	Public Function Add(ByVal Dir As Dir) As AddResults
		' A DirProcessing handler may set Break to stop the whole walk, which returns Nothing, the
		' enum's zero value Excluded. It may instead set Cancel to skip this directory, in which
		' case DirProcessed is not raised either.
		DirArgs = New BackupDirBeforeEventArgs(Dir)
		RaiseEvent DirProcessing(Me, DirArgs)
		Break = DirArgs.Break
		If Break Then Return Nothing
		' The result becomes that of the last file handled, so a directory whose last file was
		' added reports Added even if an earlier file failed. A directory with no matching files,
		' or one rejected by the filter, reports Excluded.
		Dim Result As AddResults = AddResults.Excluded
		If Not DirArgs.Cancel Then
			' Me.Filter(Dir) calls the default IsIncluded property of the Filters structure.
			If Me.Filter(Dir) Then
				Log("Adding files from directory matching to pattern", Dir.LongName & "\" & Filter.FilePattern)
				' Only files of this directory matching FilePattern are taken here. Each one
				' passes through Add(File), which applies the file filter and raises the file
				' events.
				Dim Files As Data.Files = Dir.Files(Filter.FilePattern)
				If Files.Count = 0 Then Log("There are no files in the directory matching the filepattern", Filter.FilePattern)
				For Each File As Data.File In Files
					Result = Me.Add(File)
					If Result = AddResults.Added Then
						Log("Adding File " & File.LongName, "Done")
					ElseIf Result = AddResults.HasError Then
						Log("Adding File " & File.LongName, "Failed")
					End If
				Next
			End If
			' DirProcessed is raised even when the filter rejected the directory, and then carries
			' Excluded.
			Dim AfterEvent As New BackupDirAfterEventArgs(Dir)
			AfterEvent.mResult = Result
			RaiseEvent DirProcessed(Me, AfterEvent)
		End If
		Return Result
	End Function

	''' <summary>
	''' Add Files to Backup decided by Filter.IncexcludeDir()
	''' </summary>
	''' <param name="Dir"></param>
	''' <param name="IncludeSubDirs"></param>
	''' <returns></returns>
	''' <remarks>Filter is used for recursive performance</remarks>
	''' <example>Master1.Filter.IncludeDir
	'''		Master1.Add("c:\backup", true)
	'''</example>
	Public Function Add(ByVal Dir As Dir, ByVal IncludeSubDirs As Boolean) As AddResults
		' The walk is depth-first: this directory first, then each subdirectory recursively. The
		' returned value is that of the last directory visited. A directory rejected by the filter
		' only loses its own files; its subdirectories are still visited and filtered on their
		' own.
		Dim Result As AddResults = Me.Add(Dir)
		If IncludeSubDirs AndAlso Not Break Then
			For Each SubDir As Dir In Dir.Dirs
				Result = Me.Add(SubDir, True)
				If Break Then Exit For
			Next
		End If
		Return Result
	End Function

#End Region 'Dir

#Region "Files"
	''' <summary>
	''' Set Files to the Backupfile
	''' </summary>
	''' <param name="Files"></param>
	Public Function Add(ByVal Files As Data.Files) As AddResults
		' Break is checked after each file, so a handler that sets Break stops the loop before the
		' next file.
		Dim Result As AddResults = AddResults.Excluded
		For Each File As Data.File In Files
			Result = Me.Add(File)
			If Break Then Exit For
		Next
		Return Result
	End Function

#End Region 'Files

#Region "File"
	''' <summary>
	''' Sets File to the Backupfile
	''' </summary>
	''' <param name="File"></param>
	Public Function Add(ByVal File As Data.File) As AddResults
		' Result stays at its default Excluded when Break is set in FileAdding or when a
		' FileAdding handler cancels the file.
		Dim Result As AddResults
		' Lets event handlers and the UI run between files, so handlers may run while the backup
		' is still in progress; a program without user interface (a service) has none.
		If Not cc.Do.ExcludeMessages Then System.Windows.Forms.Application.DoEvents()
		' The same args object is kept in FileArgs and passed again to FileAdding, so handlers of
		' both events see one instance.
		FileArgs = New BackupFileBeforeEventArgs(File)
		RaiseEvent FileProcessing(Me, FileArgs)
		Break = FileArgs.Break
		If Break Then Exit Function
		If Not FileArgs.Cancel Then
			Dim AfterEvent As New BackupFileAfterEventArgs(File)
			If Me.Filter(File) Then
				' FileAdding is raised only for files that passed the filter, giving handlers a
				' second chance to cancel or stop.
				RaiseEvent FileAdding(Me, FileArgs)
				Break = FileArgs.Break
				If Break Then GoTo Work
				If Not FileArgs.Cancel Then
					' The master's setting is pushed to the archive before each add, so the
					' archive encrypts entries one by one when EncryptContent is on.
					ZipFile.EncryptContent = EncryptContent
					Dim Ok As Boolean = ZipFile.Add(File)
					' When the add fails and the archive does not store paths, a file from another
					' folder is first copied next to the archive, added from there, and the copy
					' is deleted. The copy is deleted whether or not the second add succeeds.
					If Not Ok AndAlso Not ZipFile.IncludePath Then 'IncludePath do it already
						If File.Dir.LongName <> ZipFile.Dir.LongName Then
							Dim LastResult As Data.File.Result = File.Copy(ZipFile.Dir)
							If LastResult.Done Then
								' File now refers to the copy, so the failure log below shows the
								' copy's path.
								File = ZipFile.Dir.File(File.Name)
								Ok = ZipFile.Add(File)
								File.Delete()
							End If
						End If
					End If
					If Ok Then
						Log("Number of Files in Backup File", ZipFile.Count)
						Result = AddResults.Added
						AfterEvent.mResult = Result
						RaiseEvent FileAdded(Me, AfterEvent)
					Else
						Log("Adding File Failure", File.LongName)
						Result = AddResults.HasError
						AfterEvent.mResult = Result
						RaiseEvent FileAddFailed(Me, AfterEvent)
					End If
				End If
			Else
				Log("File Excluded from Filter: " & File.Name)
				Result = AddResults.Excluded
			End If
			' FileProcessed is raised for added, failed and filtered files alike, with the
			' matching result.
			AfterEvent.mResult = Result
			RaiseEvent FileProcessed(Me, AfterEvent)
		End If
' A Break set by a FileAdding handler jumps here, which skips FileProcessed and returns Excluded.
Work:
		Return Result
	End Function
#End Region 'File

#End Region 'Backup Type File or Value

#Region "Open Close BackupFile"

	Public Sub Close()
		' These two log lines run on every call. The closing work below runs only once thanks to
		' mIsClosed, so a second Close only logs "File was closed".
		Log("Closing Backup File", ZipFile.LongName)
		Log("Number of Files in Backup File", ZipFile.Count)
		If Not mIsClosed Then
			' EndUpdate ends the update begun by the ZipFile setter.
			ZipFile.EndUpdate()
			If IsCrypted AndAlso Not EncryptContent Then
				Log("Encrypt Entire File")
				' When a crypt key is set but entries were not encrypted one by one, the finished
				' archive is replaced by its encrypted form. The field is assigned directly
				' because the property setter would delete the file and begin a new update.
				mZipFile = ZipFile.Encrypt
			End If
			Log("The Backup File is closed. Length", ZipFile.LengthKB)
			mIsClosed = True
		Else
			Log("File was closed")
		End If
	End Sub

#End Region 'Open Close BackupFile

#Region "Backup to Web"

	''' <summary>
	''' These connection values are stored by OpenWeb. WebClient() reads Url, AppId and UserId only
	''' when it first creates the client, while FirmId is read on every call.
	''' </summary>
	Dim Url As String

	Dim AppId As String
	Dim FirmId As String
	Dim UserId As String


	''' <summary>
	''' OpenWeb must run before SendToWeb, GetWebListing or GetWebFile. It authenticates against the
	''' service object built for the given Url.
	''' </summary>
	Public Function OpenWeb(ByVal AppId As String, ByVal Url As String, ByVal FirmId As String, ByVal UserId As String) As Boolean
		Me.Url = Url
		Me.AppId = AppId
		Me.FirmId = FirmId
		Me.UserId = UserId
		Return WebClient.Authenticate(New JALMETO.Backup.NorlaRixJALMETOBackup With {.Url = Url})
	End Function

	Public Function SendToWeb() As Boolean
		' Closing first ensures the uploaded file has ended its update and, if required, been
		' encrypted as a whole. FirmId names the folder on the server.
		Close()
		Return WebClient.SendFile(FirmId, ZipFile)
	End Function

	Public Sub CloseWeb()
		WebClient.LogOff()
	End Sub

#End Region 'Backup to Web

#Region "Backup Name"

	''' <summary>
	''' Builds the period label for file names from the current time. time, date and year return
	''' early, without translation or year suffix. The other parts are translated for German and
	''' Italian and get "_" plus the year when Rotate is False. For example, on day 15 of a month,
	''' week gives (15 - 1) \ 7 + 1 = 3, so "Week3", in German "Woche3", and "Woche3_" followed by
	''' the year when not rotating.
	''' </summary>
	Private Function DatePartOfFile(ByVal DatePart As DateParts, ByVal Rotate As Boolean) As String
		Dim MyDay As New Time.Day(Now)
		Dim Result As String
		Select Case DatePart
			Case DateParts.time
				' The "hh" format is the 12-hour clock without an AM/PM marker.
				Return Now.ToString("yyyy.MM.dd_hh.mm.ss")
			Case DateParts.date
				Return Now.ToString("yyyy.MM.dd")
			Case DateParts.day
				' Weekday and month names come from the current culture. The replacements below
				' only touch the English prefixes.
				Result = Format(Now, "dddd")
			Case DateParts.monthWeek
				Result = "Week" & MyDay.Week.Value.ToString("00")
			Case DateParts.week
				Result = "Week" & ((Now.Day - 1) \ 7 + 1).ToString
			Case DateParts.month
				Result = MyDay.Value.ToString("MMMM")
			Case DateParts.bimester
				Result = "Bimester" & MyDay.Bimester.Value.ToString()
			Case DateParts.quarter
				Result = "Quarter" & MyDay.Quarter.Value.ToString()
			Case DateParts.semester
				Result = "Semester" & MyDay.Semester.Value.ToString()
			Case DateParts.year
				Return MyDay.Year.Value.ToString()
			Case Else
				Return String.Empty
		End Select
		' Only the fixed English words added above are replaced, for example "Quarter" becomes
		' "Quartal" in German and "Trimestre" in Italian.
		Select Case Application.LanguageId
			Case cc.Country.Language.LanguageIds.German
				Result = Result.Replace("Week", "Woche")
				Result = Result.Replace("Quarter", "Quartal")
			Case cc.Country.Language.LanguageIds.Italian
				Result = Result.Replace("Week", "Settimana")
				Result = Result.Replace("Bimester", "Bimestre")
				Result = Result.Replace("Quarter", "Trimestre")
				Result = Result.Replace("Semester", "Semestre")
		End Select
		' Rotating names repeat every year, so a later run reuses the same name. Non-rotating
		' names carry the year, so files from different years stay apart.
		If Not Rotate Then Result &= "_" & MyDay.Year.Value.ToString
		Return Result
	End Function


#Region "BackupFile"

	Private WithEvents mZipFile As ZipFile
	''' <summary>
	''' Setting a non-null archive deletes any existing file at its path, applies the master's
	''' password and crypt key, forces IncludePath on, begins an update and marks the archive open.
	''' FillZip overrides IncludePath right after setting it. Setting Nothing only clears the field.
	''' </summary>
	Public Property ZipFile() As ZipFile
		Get
			Return mZipFile
		End Get
		Set(ByVal value As ZipFile)
			mZipFile = value
			If Not IsNothing(value) Then
				mZipFile.Delete()
				mZipFile.Password = Password
				mZipFile.CryptKey = CryptKey
				mZipFile.IncludePath = True
				mZipFile.BeginUpdate()
				mIsClosed = False
			End If
		End Set
	End Property

#End Region 'BackupFile

#Region "Crypt"

	Dim mCrypter As Crypt
	''' <summary>
	''' The Crypt object is created on first use from the CryptKey current at that moment; later key
	''' changes do not reach it.
	''' </summary>
	Private Function Crypter() As Crypt
		If mCrypter Is Nothing Then
			mCrypter = New Crypt(CryptKey)
		End If
		Return mCrypter
	End Function

#End Region 'Crypt

#Region "Web"

	Private WithEvents mWebService As WebClient(Of Remoting.JALMETO.Update.WebFileId, Remoting.JALMETO.Update.WebFile)
	''' <summary>
	''' The client is created once, lazily. The WithEvents field lets the handlers at the end of the
	''' class forward its events.
	''' </summary>
	Private Function WebClient() As WebClient(Of Remoting.JALMETO.Update.WebFileId, Remoting.JALMETO.Update.WebFile)
		If mWebService Is Nothing Then
			mWebService = New WebClient(Of Remoting.JALMETO.Update.WebFileId, Remoting.JALMETO.Update.WebFile)(Url, AppId, UserId)
		End If
		Return mWebService
	End Function

	''' <summary>
	''' Converts the service's ids into Remoting.Web.WebFileId, keeping Id, Length and Time. Returns
	''' Nothing when the service returns Nothing.
	''' </summary>
	Public Function GetWebListing() As Remoting.Web.WebFileId()
		' The backup files of the firm's folder on the server.
		Dim Ids As Remoting.JALMETO.Update.WebFileId() = WebClient.GetContent(FirmId, "*.*")
		If Ids Is Nothing Then Return Nothing
		Return Array.ConvertAll(Ids, Function(Id) New Remoting.Web.WebFileId(Id.Id, Id.Length, Id.Time))
	End Function

	''' <summary>
	''' Fill zipFile
	''' </summary>
	''' <param name="WebFileId"></param>
	''' <param name="TargetDir"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetWebFile(ByVal WebFileId As Remoting.Web.WebFileId, ByVal TargetDir As Dir) As ZipFile
		' Downloads the file into TargetDir, wraps it in a ZipFile with the master's password and
		' key, and returns the result of Decrypt. Returns Nothing when nothing was downloaded. The
		' ZipFile property is not used, so no delete or update is started.
		Dim AnonymousFile As Data.File = WebClient.GetFile(FirmId, WebClient.WebFileIdOf(WebFileId.Id, WebFileId.Time, WebFileId.Length), TargetDir)
		Dim BackupFile As ZipFile
		If Not AnonymousFile Is Nothing Then
			BackupFile = New ZipFile(AnonymousFile)
			BackupFile.Password = Password
			BackupFile.CryptKey = CryptKey
			BackupFile = BackupFile.Decrypt
		Else
			BackupFile = Nothing
		End If
		Return BackupFile
	End Function


#End Region 'Web

#End Region 'Backup Name

	Private Sub Log()
		Log(String.Empty, String.Empty)
	End Sub

	Private Sub Log(ByVal Text As String)
		Log(Text, String.Empty)
	End Sub

	''' <summary>
	''' Writes only when LogBackup is on and a log file exists, which is only after Fill with a
	''' JobId. Each line is prefixed with the current time and JobId. The value goes as a separate
	''' argument only when it is not empty.
	''' </summary>
	Private Sub Log(ByVal Text As String, ByVal value As String)
		If LogBackup AndAlso Not LogFile Is Nothing Then
			If value = "" Then
				LogFile.Log(Now.ToString & " " & JobId & "  " & Text)
			Else
				LogFile.Log(Now.ToString & " " & JobId & "  " & Text, value)
			End If
		End If
	End Sub

#End Region 'Backup Routinen

#Region "Constructors"
	Public Sub New()
		' After a failed license check the constructors return early, leaving password, key and
		' archive unset.
		If Not Global.cc.NorlaRix.Backup.Licenser.Validate() Then Exit Sub

	End Sub

	Public Sub New(ByVal Password As String)
		Me.New(Password, String.Empty, False)
	End Sub

	Public Sub New(ByVal Password As String, ByVal CryptKey As String, ByVal EncryptContent As Boolean)
		Me.New(Nothing, Password, CryptKey, EncryptContent)
	End Sub

	Public Sub New(ByVal ZipFile As ZipFile)
		Me.New(ZipFile, String.Empty, String.Empty, False)
	End Sub

	Public Sub New(ByVal ZipFile As ZipFile, ByVal Password As String, ByVal CryptKey As String, ByVal EncryptContent As Boolean)
		If Not Global.cc.NorlaRix.Backup.Licenser.Validate() Then Exit Sub
		Me.Password = Password
		Me.CryptKey = CryptKey
		' Any non-empty key counts as encrypted, since "> """ is a string comparison.
		Me.IsCrypted = CryptKey > "" 'From Tabfile
		Me.EncryptContent = EncryptContent
		' Goes through the property setter, so a passed archive is deleted and opened for update
		' at once. With Nothing, FillZip provides the archive later.
		Me.ZipFile = ZipFile
	End Sub

#End Region 'Constructors

#Region "Fill"

	''' <summary>
	''' These fields are set per directory entry by Fill() and read by FillZip, DoDirectBackup,
	''' FillCopy and the copy routines.
	''' </summary>
	Private Box As DataBox
	Private Password As String
	Private CryptKey As String
	Private IsCrypted As Boolean
	Private EncryptContent As Boolean
	Private IsZipFiles As Boolean
	Private IsUSB As Boolean
	Private LogFile As LogFile

	''' <summary>
	''' Processes every box under "BackupDirs", even after one has failed; one failure makes the
	''' overall result False. Without an active "Backup" license the function returns False.
	''' </summary>
	Public Function Fill(ByVal Licenser As License.Design.Licenser, ByVal TaskBox As Data.DataBox) As Boolean
		Me.Licenser = Licenser
		If Me.Licenser.IsActive("Backup") Then
			Dim Result As Boolean = True
			For Each Box As DataBox In TaskBox.Box("BackupDirs").Boxes
				Me.Box = Box
				If Not Fill() Then Result = False
			Next
			Return Result
		Else
			Log("MISSING LICENSE for ", Licenser.Application.Name)
		End If
	End Function

	Private JobId As String
	Public Function Fill(ByVal Licenser As License.Design.Licenser, ByVal TaskBox As Data.DataBox, ByVal JobId As String) As Boolean
		Me.JobId = JobId
		' The log file lives in the executable's directory. When it exceeds 5 * 1024 * 1024 =
		' 5,242,880 bytes it is deleted before the run. It must exist before the inner Fill so
		' that its messages are written.
		Me.LogFile = New LogFile(Application.Directories.ExecutingDirectory.FileDir & "NorlaRix.Backup.Log", LogFile.LogFileTypes.LogText)
		If Me.LogFile.Length > 5 * 1024 * 1024 Then Me.LogFile.Delete() '5MB
		Dim Description As String = TaskBox.Value("Description")
		Log("Start Backup", Description)
		Dim Result As Boolean = Fill(Licenser, TaskBox)
		Log("End Backup", Description)
		Return Result
	End Function

	''' <summary>
	''' Stage counts how far reading the settings got and is logged on an exception. For example, a
	''' failure while reading EncryptFiles logs "Error on Fill 3". Fields read before the failure
	''' keep their new values; the rest keep the previous box's values.
	''' </summary>
	Private Function Fill() As Boolean
		Dim Result As Boolean
		Log("Initializing Parameters")
		Dim Stage As Int16 = 0
		Try
			' This local key only decrypts the stored values below. The field Me.CryptKey is the
			' archive's key.
			Dim CryptKey As String = "CONFIG_CRYPT_KEY"
			Log(Box.Path)
			IsZipFiles = Box.BooleanValue("ZipFiles")
			IsUSB = Box.BooleanValue("IsUSB")
			Stage += 1
			Password = Box.CryptedValue("ZipPW", CryptKey)
			Stage += 1
			' Backup must be set before FromBox, because FromBox writes LogBackup through it.
			' Filter is a structure held in a field, so these calls change the stored copy.
			Filter.Backup = Me
			Filter.FromBox(Box)
			Stage += 1
			Dim EncryptFiles As Boolean = Box.BooleanValue("EncryptFiles")
			Stage += 1
			' When EncryptFiles is off, EncryptContent, CryptKey and IsCrypted keep whatever
			' values they had before.
			If EncryptFiles Then
				EncryptContent = Box.BooleanValue("EncryptContent")
				Me.CryptKey = Box.CryptedValue("CryptKey", CryptKey)
				IsCrypted = (Me.CryptKey > "") 'From Tabfile
			End If
		Catch ex As Exception
			Log("Error on Fill " & Stage, ex.Message)
		End Try
		' Resetting Break keeps a stop raised during an earlier box from skipping this one.
		Break = False
		If IsZipFiles Then 'Zip or not Zip
			Dim ZipResult As AddResults = FillZip()
			Select Case ZipResult
				' FillZip returns Unchanged when the target cannot be created or fails before this
				' box's archive is made, so nothing is copied; once the archive is made, an exception
				' gives Excluded and FillCopy still runs; HasError copies as well but reports False.
				Case AddResults.Added, AddResults.Excluded, AddResults.HasError
					FillCopy()
					If ZipResult = AddResults.HasError Then
						Log("Adding Source Directory", "Failed")
					Else
						' Only Added and Excluded yield True; Unchanged and HasError leave Result
						' False.
						Result = True
					End If
			End Select
		Else
			Result = DoDirectBackup()
		End If
		Return Result
	End Function

#End Region 'Fill

#Region "Dir"

	''' <summary>
	''' Set Basename of the BackupFile. 
	''' </summary>
	''' <param name="FileId">A distinguished character like SW</param>
	''' <param name="DatePart">DateParts like year,month etc</param>
	''' <param name="Rotate">If not rotate, year will be added to file for an exact comparison</param>
	''' <returns></returns>
	''' <remarks>
	''' Basename is "Backup.(FileId.)DatePart.Zip" and can be used to compare files for a given period
	'''</remarks>
	Public Function BackupFileName(ByVal FileId As String, ByVal DatePart As DateParts, ByVal Rotate As Boolean) As String
		' For example, FileId "SW" with DateParts.week and Rotate True on day 15 gives
		' "Backup.SW.Week3.Zip". An empty period label drops its dot, giving "Backup.SW.Zip".
		Dim Result As String = "Backup"
		If FileId <> "" Then Result &= "." & FileId
		Dim Suffix As String = DatePartOfFile(DatePart, Rotate)
		If Suffix > "" Then Result &= "." & Suffix
		Result &= ".Zip"
		Return Result
	End Function

	'Replace [...] with Date
	Private Function DirFromBox(ByVal LongName As String) As Data.Dir
		' Placeholders are replaced only when both brackets are present. [year] yields just the
		' year. The others are built with Rotate True, so no year is appended; a path like
		' "[year]\[month]" still separates years by folder.
		If LongName.Contains("[") AndAlso LongName.Contains("]") Then
			LongName = Text.[Do].Replace(LongName, "[year]", DatePartOfFile(DateParts.year, False))
			LongName = Text.[Do].Replace(LongName, "[bimester]", DatePartOfFile(DateParts.bimester, True))
			LongName = Text.[Do].Replace(LongName, "[quarter]", DatePartOfFile(DateParts.quarter, True))
			LongName = Text.[Do].Replace(LongName, "[month]", DatePartOfFile(DateParts.month, True))
			LongName = Text.[Do].Replace(LongName, "[week]", DatePartOfFile(DateParts.week, True))
			LongName = Text.[Do].Replace(LongName, "[monthweek]", DatePartOfFile(DateParts.monthWeek, True))
			LongName = Text.[Do].Replace(LongName, "[day]", DatePartOfFile(DateParts.day, True))
			LongName = Text.[Do].Replace(LongName, "[date]", DatePartOfFile(DateParts.date, True))
		End If
		Return New Data.Dir(LongName)
	End Function

#End Region 'Dir

	Private Function FillZip() As AddResults
		' Unchanged is returned when the target folder cannot be created or an exception occurs
		' before the archive exists. Once the archive exists the result is at least Excluded.
		Dim Result As AddResults = AddResults.Unchanged
		Dim NoSourceDir As Boolean
		Dim Stage As Int16
		Try
			Dim SourceDir As New Dir(Box.Value("SourceDir"))
			Dim TargetDir As Dir = DirFromBox(Box.TextValue("DestinationDir"))
			If TargetDir.Create Then
				Dim IncludeSubDirs As Boolean = Box.BooleanValue("IncludeSubDirs")
				LogDirs(SourceDir, TargetDir)
				Dim FileDatePart As DateParts
				' A named DatePartOfFile value takes precedence; otherwise the integer
				' FileDatePart setting is cast to DateParts.
				If Box.Value("DatePartOfFile") = "" Then
					FileDatePart = Box.IntegerValue("FileDatePart")
				Else
					FileDatePart = Box.EnumFromValue(Of DateParts)("DatePartOfFile")
				End If
				Dim FileName As String = BackupFileName(Box.Value("FileId"), FileDatePart, Box.BooleanValue("RotateNames"))

				Dim Temp As Dir = Application.Directories.TempDir.Dir("NorlaRix.Backup")
				' Stages 67, 68 and 69 identify the failing step in the "Error on Fill Zip" log
				' line.
				Stage = 67
				Temp.Create()
				' Leftover files in the temp folder whose last write is more than one day old are
				' deleted first.
				For Each File As Data.File In Temp.Files
					If File.LastTime.AddDays(1) < Now Then File.Delete()
				Next
				' The archive is built in the temp folder under the period name. Setting the
				' property deletes an older temp file of the same name and begins the update.
				ZipFile = New ZipFile(Temp.FileDir & FileName)
				Result = AddResults.Excluded
				ZipFile.IncludePath = Box.BooleanValue("IncludeZipDirs")

				Stage = 68
				' These checks only add log entries about the drive and access to the source. The
				' backup runs afterwards in any case, and the current directory is restored.
				If Not SourceDir.Exists OrElse SourceDir.IsEmpty Then
					If SourceDir.LongName.IndexOf(":") > 0 Then
						Try
							Dim Drive As New DriveInfo(SourceDir.LongName())
							Log("Source Drive free space", Drive.AvailableFreeSpace)
						Catch ex As Exception
							Log("Source Drive error", ex.Message)
							NoSourceDir = True
						End Try
					End If
					If Not NoSourceDir Then
						Dim Dir As String = Environment.CurrentDirectory
						Try
							Environment.CurrentDirectory = SourceDir.LongName
						Catch ex As Exception
							Log("Source Directory access error", ex.Message)
						End Try
						Environment.CurrentDirectory = Dir
					End If
				End If

				Stage = 69
				' Break is cleared so that only handlers during this walk can stop it.
				Break = False
				Result = Me.Add(SourceDir, IncludeSubDirs)
			Else
				Log("FillZip: Target dir not creatable", TargetDir.LongName)
			End If
		Catch ex As Exception
			Log("Error on Fill Zip " & Stage, ex.Message)
		End Try
		Return Result
	End Function

	''' <summary>
	''' Returns True unless the last copy result is TargetAccessErr. An exception logs and returns
	''' False.
	''' </summary>
	Private Function DoDirectBackup() As Boolean
		Try
			Dim SourceDir As New Dir(Box.Value("SourceDir"))
			Dim TargetDir As Dir = DirFromBox(Box.TextValue("DestinationDir"))
			Dim IncludeSubDirs As Boolean = Box.BooleanValue("IncludeSubDirs")
			LogDirs(SourceDir, TargetDir)
			Break = False
			Return (Copy(SourceDir, TargetDir, IncludeSubDirs) <> CopyResult.TargetAccessErr)
		Catch ex As Exception
			Log("Error on copy ", ex.Message)
		End Try
	End Function

	''' <summary>
	''' For a missing or empty folder with a drive letter (":" after the first character, so UNC and
	''' relative paths are skipped), logs the drive's free space. Access is probed by switching the
	''' current directory and restoring it afterwards.
	''' </summary>
	Private Sub LogDirs(ByVal SourceDir As Dir, ByVal TargetDir As Dir)
		Log("")
		Log("Source Directory", SourceDir.LongName)
		Dim NoSourceDir As Boolean
		Dim NoTargetDir As Boolean
		If Not SourceDir.Exists OrElse SourceDir.IsEmpty Then
			If SourceDir.LongName.IndexOf(":") > 0 Then
				Try
					Dim Drive As New DriveInfo(SourceDir.LongName)
					Log("Source Drive free space", Drive.AvailableFreeSpace)
				Catch ex As Exception
					Log("Source Drive error", ex.Message)
					NoSourceDir = True
				End Try
			End If
			If Not NoSourceDir Then
				Dim Dir As String = Environment.CurrentDirectory
				Try
					Environment.CurrentDirectory = SourceDir.LongName
				Catch ex As Exception
					Log("Source Directory access error", ex.Message)
				End Try
				Environment.CurrentDirectory = Dir
			End If
		End If

		Log("Target Directory", TargetDir.LongName)
		If Not TargetDir.Exists OrElse TargetDir.IsEmpty Then
			If TargetDir.LongName.IndexOf(":") > 0 Then
				Try
					Dim Drive As New DriveInfo(TargetDir.LongName)
					Log("Target Drive free space", Drive.AvailableFreeSpace)
				Catch ex As Exception
					Log("Target Drive error", ex.Message)
					NoTargetDir = True
				End Try
			End If
			If Not NoTargetDir Then
				Dim Dir As String = Environment.CurrentDirectory
				Try
					Environment.CurrentDirectory = TargetDir.LongName
				Catch ex As Exception
					Log("Target Directory access error", ex.Message)
				End Try
				Environment.CurrentDirectory = Dir
			End If
		End If
		Log("")
	End Sub

#Region "Backup first via local File to Target"


#Region "Backup to Dir or Exe"

	Private Sub FillCopy()
		' Close ends the update and applies whole-file encryption before the archive is sent or
		' moved. SendToWeb calls Close again, which then only logs.
		Me.Close()
		Log("Enter File Copy", ZipFile.LongName & "  " & ZipFile.LengthKB)
		' An archive with no entries is neither uploaded nor moved.
		If ZipFile.Count = 0 Then
			Log("The Backup File is empty and will be deleted", "Done")
			Exit Sub
		End If

		Dim CopyToWeb As Boolean = Box.BooleanValue("CopyToWeb")
		If CopyToWeb Then
			' Either web license allows an upload. For a URL containing the text checked below,
			' only "Backup.Web" counts.
			If Licenser.IsActive("Backup.Web") OrElse Licenser.IsActive("Backup.OwnWeb") Then
				Log("Copy to Web", ZipFile.LongName & "  " & ZipFile.LengthKB)
				Dim Url As String = Box.Value("WebService")
				If Not Licenser.IsActive("Backup.Web") And Url.IndexOf("jalmeto", StringComparison.Ordinal) >= 0 Then
					Log("MISSING License for copy to hosted web")
				Else
					Dim Kunde As String = "TestKunde"
					If OpenWeb("BackupFiles", Url, Kunde, "USER_ID") Then
						If SendToWeb() Then
							Log("Copy to Web", "Done")
						Else
							Log("Copy to Web", "Failed")
						End If
						CloseWeb()
					End If
				End If
			Else
				Log("MISSING License for copy to web")
			End If
		Else
			Log("Copy to Web", "Disabled")
		End If

		' The move runs after the upload, so both targets receive the same closed archive, and the
		' temp folder does not keep it.
		Dim CopyToDir As Boolean = Box.BooleanValue("CopyToDir")
		If CopyToDir Then
			Dim TargetDir As Dir = DirFromBox(Box.TextValue("DestinationDir"))
			Log("Copy to TargedDir", TargetDir.LongName)
			Dim LastResult As Data.File.Result = mZipFile.Move(TargetDir)
			If LastResult.Done Then
				Log("Copy to TargedDir", "Done")
			Else
				Log("Copy to TargedDir", "Failed: " & mZipFile.LastErr)
			End If
		Else
			Log("Copy to TargedDir", "Disabled")
		End If
		Log("File Copy", "Done")
	End Sub
#End Region 'Backup to Dir or Exe

	''' <summary>
	''' Copies this directory, then its subdirectories into same-named target subfolders. Unlike
	''' Add, a directory the filter rejects (Excluded) has its whole subtree skipped. A root
	''' TargetAccessErr returns at once. Exceptions are ignored, and the result is that of the last
	''' subdirectory handled.
	''' </summary>
	Private Function Copy(ByVal SourceDir As Dir, ByVal TargetDir As Dir, ByVal IncludeSubDirs As Boolean) As CopyResult
		Dim Result As CopyResult
		Try
			Result = Copy(SourceDir, TargetDir)
			If Result = CopyResult.TargetAccessErr Then Return Result
		Catch ex As Exception
		End Try
		If Result <> CopyResult.Excluded AndAlso IncludeSubDirs AndAlso Not Break Then
			For Each SourceSubDir As Dir In SourceDir.Dirs
				Dim TargetSubDir As Dir = TargetDir.Dir(SourceSubDir.Name)
				Try
					Result = Copy(SourceSubDir, TargetSubDir, True)
				Catch ex As Exception
				End Try
				If Break Then Exit For
			Next
		End If
		Return Result
	End Function

	'Create TargetDir and Copy Files from Filter
	Public Enum CopyResult
		''' <summary>
		''' Empty is the default: returned when no file was newly copied, or when the directory was
		''' cancelled or stopped. Done means at least one file was copied.
		''' </summary>
		Empty
		Done
		Excluded
		TargetAccessErr
	End Enum

	''' <summary>
	''' Unlike Add(Dir), a rejected directory returns Excluded without raising DirProcessed, and a
	''' target that cannot be created returns TargetAccessErr.
	''' </summary>
	Private Function Copy(ByVal SourceDir As Dir, ByVal TargetDir As Dir) As CopyResult
		Dim Result As CopyResult
		DirArgs = New BackupDirBeforeEventArgs(SourceDir)
		RaiseEvent DirProcessing(Me, DirArgs)
		Break = DirArgs.Break
		If Break Then Exit Function
		Dim FileResult As AddResults = AddResults.Excluded
		If Not DirArgs.Cancel Then
			If Me.Filter(SourceDir) Then
				If TargetDir.Create() Then
					If IsUSB Then
						' Assigning the WithEvents field hooks DirWatcher_DirectoryChanged.
						' LastWachedName is reset so that a name from an earlier directory cannot
						' end a wait.
						DirWatcher = TargetDir
						DirWatcher.WatcherEnabled = True
						LastWachedName = 0
					End If
					Log(SourceDir.LongName & "\" & Filter.FilePattern, "Copy files from directory matching to pattern")
					Try
						Dim Files As Data.Files = SourceDir.Files(Filter.FilePattern)
						If Files.Count = 0 Then Log(Filter.FilePattern, "There are no files in the directory matching the filepattern")
						For Each File As Data.File In Files
							Try
								FileResult = Copy(File, TargetDir)
							Catch ex As Exception
							End Try
							Select Case FileResult
								Case AddResults.Excluded
									Log(File.LongName, "Excluded File")
								Case AddResults.Added
									Log(File.LongName, "Copy of file done")
									If IsUSB Then
										' Waits at most 20 seconds, polling every 100 ms, until
										' the watcher reports a change to a file of the same name.
										' Events are pumped so that the watcher handler can run.
										Dim Timout As Date = Now.AddSeconds(20)
										'Wait max 20 sec for written file
										While LastWachedName <> File.Name AndAlso Now <= Timout
											System.Threading.Thread.Sleep(100)
											cc.[Do].Events()
										End While
									End If
									Result = CopyResult.Done
								Case AddResults.HasError
									Log(File.LongName, "Copy of file failed: " & File.LastErr)
							End Select
						Next
					Catch ex As Exception
					End Try
					If IsUSB Then
						DirWatcher.WatcherEnabled = False
						DirWatcher = Nothing
						LastWachedName = Nothing
					End If
				Else
					Log(TargetDir.Name, "Target directory not creatable: " & TargetDir.LastErr)
					Return CopyResult.TargetAccessErr
				End If
			Else
				Return CopyResult.Excluded
			End If
			Dim AfterEvent As New BackupDirAfterEventArgs(SourceDir)
			RaiseEvent DirProcessed(Me, AfterEvent)

		End If
		Return Result
	End Function

	''' <summary>
	''' DirWatcher is watched only during USB copies. The handler writes LastWachedName, and the
	''' wait loop in Copy reads it.
	''' </summary>
	Private WithEvents DirWatcher As Dir
	Dim LastWachedName As String

	''' <summary>
	''' e.Name is the name relative to the watched folder, which is compared with the file name.
	''' </summary>
	Private Sub DirWatcher_DirectoryChanged(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles DirWatcher.DirectoryChanged
		Select Case e.ChangeType
			Case WatcherChangeTypes.Created, WatcherChangeTypes.Changed, WatcherChangeTypes.All
				LastWachedName = e.Name
		End Select
	End Sub

	''' <summary>
	''' Returns True unless the last file handled ended with HasError. An empty array gives Excluded
	''' and therefore True.
	''' </summary>
	Public Function Copy(ByVal Files() As Data.File, ByVal TargetDir As Dir) As Boolean
		Dim Result As AddResults = AddResults.Excluded
		For Each File As Data.File In Files
			Try
				Result = Copy(File, TargetDir)
			Catch ex As Exception
			End Try
			If Break Then Exit For
		Next
		Return Result <> AddResults.HasError
	End Function

	''' <summary>
	''' Mirrors Add(File) but copies into TargetDir. A file that Verify finds equal to its target
	''' gives Unchanged, without copying or raising FileAdded. Exceptions in the copy are ignored,
	''' leaving the result at Excluded unless set before the failure.
	''' </summary>
	Public Function Copy(ByVal File As Data.File, ByVal TargetDir As Dir) As AddResults
		Dim Result As AddResults
		If Not cc.Do.ExcludeMessages Then System.Windows.Forms.Application.DoEvents()
		FileArgs = New BackupFileBeforeEventArgs(File)
		RaiseEvent FileProcessing(Me, FileArgs)
		Break = FileArgs.Break
		If Break Then Exit Function
		If Not FileArgs.Cancel Then
			Dim AfterEvent As New BackupFileAfterEventArgs(File)
			If Me.Filter(File) Then
				RaiseEvent FileAdding(Me, FileArgs)
				Break = FileArgs.Break
				If Break Then GoTo Work
				If Not FileArgs.Cancel Then
					Dim PauseUntil As Date 'Memory Leak in USB Streaming
					Dim PauseSeconds As Double
					If IsUSB Then
						' On USB targets the pause grows with size: a 3,000,000-byte file gives
						' 3,000,000 / 300,000 = 10 seconds.
						PauseSeconds = File.Length / 300000
						PauseUntil = Now.AddSeconds(PauseSeconds)
					End If
					Dim TargetFile As Data.File = TargetDir.File(File.Name)
					Try
						If File.Verify(TargetFile) Then
							Result = AddResults.Unchanged
						Else
							Dim Text As String
							If LogBackup Then
								Text = "Source " & File.Length.ToString("#,#") & " - " & File.LastTime.ToString
								If TargetDir.Exists Then
									Text &= ", Target " & TargetFile.Length.ToString("#,#") & " - " & TargetFile.LastTime.ToString
								End If
								Log(Text)
							End If
							Dim LastResult As Data.File.Result = File.Copy(TargetDir)
							If LastResult.Done Then
								If IsUSB Then 'Memory Leak in USB Streaming
									' If copying took longer than the pause, memory is collected
									' and a fresh full pause follows; otherwise only the rest of
									' the pause is waited.
									If Now > PauseUntil Then
										GC.Collect() 'Dispose file or something consomnes a lot of memory
										GC.WaitForPendingFinalizers()
										PauseUntil = Now.AddSeconds(PauseSeconds)
										While Now <= PauseUntil
											System.Threading.Thread.Sleep(100)
											cc.[Do].Events()
										End While
									Else
										'Wait until data are written
										While Now <= PauseUntil
											System.Threading.Thread.Sleep(100)
											cc.[Do].Events()
										End While
									End If
								End If
								Result = AddResults.Added
								Log(File.LongName, "Copy of file successful")
								RaiseEvent FileAdded(Me, AfterEvent)
							Else
								Log(File.LongName & " - Error: ", File.LastErr)
								Result = AddResults.HasError
								RaiseEvent FileAddFailed(Me, AfterEvent)
							End If
						End If
					Catch ex As Exception
					End Try
				End If
			Else
				Log(File.Name, "File excluded from filter")
				Result = AddResults.Excluded
			End If
			AfterEvent.mResult = Result
			RaiseEvent FileProcessed(Me, AfterEvent)
		End If
Work:
		Return Result
	End Function

#End Region 'Backup first via local File to Target

#Region "Filter"

	''' <summary>
	''' Me.Filter(Dir) and Me.Filter(File) call the structure's default properties.
	''' </summary>
	Public Filter As Filters
	Public Structure Filters
		Public FilePattern As String
		Public MaxFileSizeKB As Integer
		Public FromDays As Integer
		Public IncludeExts As String
		Public ExcludeExts As String
		Public ExcludeDirs() As String
		Public ExcludeDirNames As String
		Public IncludeZipDirs As Boolean
		Public LogBackup As Boolean
		Friend Backup As BackupMaster

		''' <summary>
		''' Only "[Year]" in FilePattern is replaced, by the current year. ExcludeDirs holds one
		''' entry per line: line feeds are removed, the text is split at carriage returns, and one
		''' trailing backslash is trimmed. For example, "C:\Data\Temp\" CR LF "cache" gives
		''' "C:\Data\Temp" and "cache".
		''' </summary>
		Public Sub FromBox(ByVal Box As Data.DataBox)
			FilePattern = Box.Value("FilePattern")
			If FilePattern.IndexOf("[") >= 0 Then
				FilePattern = Text.[Do].Replace(FilePattern, "[Year]", Now.Year.ToString)
			End If
			MaxFileSizeKB = Box.IntegerValue("MaxFileSizeKB")
			FromDays = Box.IntegerValue("FromDays")
			IncludeExts = Box.Value("IncludeExts")
			ExcludeExts = Box.Value("ExcludeExts")
			ExcludeDirNames = Box.Value("ExcludeDirNames")
			IncludeZipDirs = Box.BooleanValue("IncludeZipDirs")
			LogBackup = Box.BooleanValue("LogBackup")
			Me.Backup.LogBackup = LogBackup

			Dim TopDir As New Dir(Box.Value("SourceDir"))
			Dim TopName As String = TopDir.LongName
			Dim ExcludeDirs As String = Box.Value("ExcludeDirs").Replace(vbLf, "")
			If ExcludeDirs > "" Then
				Me.ExcludeDirs = ExcludeDirs.Split(vbCr)
				Dim I As Integer = 0
				For Each Name As String In Me.ExcludeDirs
					Me.ExcludeDirs(I) = Name
					If Me.ExcludeDirs(I).EndsWith("\") Then
						Me.ExcludeDirs(I) = Me.ExcludeDirs(I).Substring(0, Me.ExcludeDirs(I).Length - 1)
					End If
					I += 1
				Next
			Else
				Me.ExcludeDirs = New String() {}
			End If
		End Sub

		''' <summary>
		''' ExcludeDirNames is a comma list of whole folder names, compared case-insensitively after
		''' trimming. The result is a boxed Boolean.
		''' </summary>
		Default Public ReadOnly Property IsIncluded(ByVal Dir As Data.Dir) As Object
			Get
				If ExcludeDirNames > "" Then
					Dim Names() As String = ExcludeDirNames.Split(",")
					For Each Name As String In Names
						If Dir.Name.Equals(Name.Trim, StringComparison.InvariantCultureIgnoreCase) Then
							Backup.Log("Excluded Directory Name", Name)
							Return False
						End If
					Next
				End If
				For Each ExcludeDir As String In ExcludeDirs
					Dim Name1 As String
					Dim Name2 As String
					' Entries containing a backslash are prefixes of the full path; others are
					' prefixes of the folder name, so "tmp" also excludes "tmpfiles". An empty entry
					' excludes nothing.
					If ExcludeDir > "" AndAlso ExcludeDir.IndexOf("\") >= 0 Then
						Name1 = Dir.LongName
						Name2 = ExcludeDir
					Else
						Name1 = Dir.Name
						Name2 = ExcludeDir
					End If
					If Name2 > "" AndAlso Name1.StartsWith(Name2, StringComparison.OrdinalIgnoreCase) Then
						Return False
					End If
				Next

				Return True
			End Get
		End Property

		''' <summary>
		''' Checks run in this order: excluded extension, size, age, included extension. With
		''' MaxFileSizeKB 100, files over 102,400 bytes are excluded. With FromDays 7, files last
		''' written more than seven days before now are excluded.
		''' </summary>
		Default Public ReadOnly Property IsIncluded(ByVal File As Data.File) As Object
			Get
				If ExcludeExts > "" Then
					Dim ExcludeExtList() As String = ExcludeExts.Split(",")
					For Each ExcludeExt As String In ExcludeExtList
						If File.IsExt(ExcludeExt.Trim) Then
							Backup.Log("Excluded FileExt", ExcludeExt)
							Return False
						End If
					Next
				End If

				If MaxFileSizeKB > 0 AndAlso File.Length > MaxFileSizeKB * 1024 Then
					Backup.Log("Excluded FileSize", File.LongName & ">" & (MaxFileSizeKB * 1024))
					Return False
				End If

				If FromDays > 0 Then
					Dim LastTime As Date = Now.AddDays(0 - FromDays)
					If File.LastTime < LastTime Then
						Backup.Log("Excluded modify from days", File.LastTime.ToShortDateString & "< last " & FromDays & " days")
						Return False
					End If
				End If

				' With a non-empty include list, only files matching one entry pass, and each
				' entry that does not match is logged. An empty list passes every file that
				' survived the earlier checks.
				If IncludeExts > "" Then
					Dim IncludeExtList() As String = IncludeExts.Split(",")
					Dim FileExt As String = File.Ext
					For Each IncludeExt As String In IncludeExtList
						If File.IsExt(IncludeExt.Trim) Then
							Backup.Log("Include FileExt", IncludeExt)
							Return True
						Else
							Backup.Log("FileExt is not included", FileExt & "<>" & IncludeExt)
						End If
					Next
				Else
					Return True
				End If
				Return False
			End Get
		End Property
	End Structure

	''' <summary>
	''' Added, Excluded, HasError, Unchanged
	''' </summary>
	''' <remarks></remarks>
	Public Enum AddResults
		''' <summary>
		''' Added is -1, so Excluded is 0, the value of an unassigned result and of Return Nothing.
		''' HasError is 1 and Unchanged is 2.
		''' </summary>
		Added = -1
		Excluded
		HasError
		Unchanged
	End Enum

	''' <summary>
	''' Set False by the ZipFile setter and True by Close.
	''' </summary>
	Private mIsClosed As Boolean

#End Region 'Filter

	''' <summary>
	''' Shared stop flag, copied from the args of every Processing and Adding event. It is cleared
	''' by Fill(), FillZip and DoDirectBackup, and every recursive loop checks it.
	''' </summary>
	Private Break As Boolean

#Region "BackupDirEvent"
	Private DirArgs As BackupDirBeforeEventArgs

	Public Event DirProcessing(ByVal sender As Object, ByVal e As BackupDirBeforeEventArgs)
	Public Event DirProcessed(ByVal sender As Object, ByVal e As BackupDirAfterEventArgs)

#End Region 'BackupDirEvent

#Region "BackupFileEvent"
	Private FileArgs As BackupFileBeforeEventArgs
	Public Event FileProcessing(ByVal sender As Object, ByVal e As BackupFileBeforeEventArgs)
	Public Event FileProcessed(ByVal sender As Object, ByVal e As BackupFileAfterEventArgs)
	Public Event FileAdding(ByVal sender As Object, ByVal e As BackupFileBeforeEventArgs)
	Public Event FileAdded(ByVal sender As Object, ByVal e As BackupFileAfterEventArgs)
	Public Event FileAddFailed(ByVal sender As Object, ByVal e As BackupFileAfterEventArgs)
#End Region 'BackupFileEvent

#Region "WebClientEvent"
	'Authentication from Webclient
	Public Event Authentication(ByVal sender As Object, ByVal e As AuthenticationEventArgs)
	'Filetransfer from Webclient
	Public Event FileTransfer(ByVal sender As Object, ByVal e As FileTransferEventArgs)
	'Dirtransfer from Webclient
	Public Event DirTransfer(ByVal sender As Object, ByVal e As DirTransferEventArgs)

	''' <summary>
	''' Web client events are raised again with the master as sender. Both file transfer events map
	''' to FileTransfer.
	''' </summary>
	Private Sub mWebService_Authentication(ByVal sender As Object, ByVal e As AuthenticationEventArgs) Handles mWebService.Authentication
		RaiseEvent Authentication(Me, e)
	End Sub

	Private Sub mWebService_DirTransfer(ByVal sender As Object, ByVal e As DirTransferEventArgs) Handles mWebService.DirTransfer
		RaiseEvent DirTransfer(Me, e)
	End Sub

	Private Sub mWebService_FileTransfer(ByVal sender As Object, ByVal e As FileTransferEventArgs) Handles mWebService.BeforeFileTransfer, mWebService.AfterFileTransfer
		RaiseEvent FileTransfer(Me, e)
	End Sub
#End Region 'WebClientEvents

#Region "ZipFileEvents"
	Public Event ZipFileError(ByVal sender As Object, ByVal e As Data.ZipFile.ZipFileEventArgs)
	''' <summary>
	''' Unlike the web events, zip events keep the archive as sender.
	''' </summary>
	Private Sub ZipFile_ZipFileError(ByVal sender As Object, ByVal e As Data.ZipFile.ZipFileEventArgs) Handles mZipFile.ItemError
		RaiseEvent ZipFileError(sender, e)
		Log("Zip Error " & e.FileName, e.Exeption.Message)
	End Sub

	Public Event ZipFileProgression(ByVal sender As Object, ByVal e As Data.ZipFile.ZipFileEventArgs)
	Private Sub ZipFile_ZipFileProgression(ByVal sender As Object, ByVal e As Data.ZipFile.ZipFileEventArgs) Handles mZipFile.Progression
		RaiseEvent ZipFileProgression(sender, e)
		' A zero byte count logs the start of an operation, and 100 percent logs the total size.
		' Otherwise progress is logged, for example 512 KB from 2,048 KB at 25.00 %.
		If e.BytesProcessed = 0 Then
			Log("Zipfile " & e.Operation & "...")
		ElseIf e.PercentProcessed = 100 Then
			Log("Zipfile Compressed: Total size " & (e.BytesTotal / 1024).ToString("#,# KB") & " File: " & e.FileName)
		Else
			Log("Zipfile " & e.Operation & ": Size " & (e.BytesProcessed / 1024).ToString("#,# KB") & " from " & (e.BytesTotal / 1024).ToString("#,# KB") & " like " & e.PercentProcessed.ToString("0.00") & " %", e.FileName)
		End If
	End Sub

#End Region 'ZipFileEvents

#Region "Private"

	''' <summary>
	''' Set by Fill and read by FillCopy, so FillCopy relies on Fill having run.
	''' </summary>
	Private Licenser As License.Design.Licenser
	''' <summary>
	''' Also set from the box by Filter.FromBox, and read by Log and the copy routines.
	''' </summary>
	Public LogBackup As Boolean

#End Region 'Private
End Class 'Class BackupMaster
End Namespace 'cc.NorlaRix.Backup
