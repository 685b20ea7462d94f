Namespace My
    ''' <summary>
    ''' The AI Master's own services: its folders, new ids and licence codes, the user name in file
    ''' names, the web client of the licence server, the file filters of profiles and chat templates
    ''' and the program update.
    ''' </summary>
    Public Module AIMaster

        Public ReadOnly Dirs As New AIMasterDirs

        Public Function GetNewId() As String
            Return [Get].NewId()
        End Function

        ''' <summary>
        ''' The code that names this installation to the licence server (not a key: the server
        ''' decides whether it is enabled).
        ''' </summary>
        Public Function GetNewLicenseCode() As String
            Return [Get].NewId(10, True)
        End Function

        Public Function CleanUserName() As String
            Return [Get].CleanFileName(cc.NorlaRix.Application.UserName())
        End Function

        ''' <summary>
        ''' The licence server's client (AI/SendBox.Web.vb), made on first use; its address is the
        ''' setting NorlaRix_AI_Exchanger.
        ''' </summary>
        Public ReadOnly Property AIWebClient As AI.AIWebClient
            Get
                If mAIWebClient Is Nothing Then mAIWebClient = New AI.AIWebClient
                Return mAIWebClient
            End Get
        End Property
        Private mAIWebClient As AI.AIWebClient

        ''' <summary>
        ''' Profiles (*.aipt) or chat templates (*.aict).
        ''' </summary>
        Public Function GetFileFilter(IsProfile As Boolean) As Data.FileFilter
            Dim Filter As New Data.FileFilter
            If IsProfile Then
                Filter.Add([To].Language("AI Master Profil", "Profilo AI Master", "AI Master profile"), "aipt")
            Else
                Filter.Add([To].Language("AI Master Chat Vorlage", "Modello Chat AI Master", "AI Master chat template"), "aict")
            End If
            Return Filter
        End Function

        ''' <summary>
        ''' Installs the update that lies in the program's Update folder: the installer waits for
        ''' the program to end, so it ends here.
        ''' </summary>
        Public Sub MakeUpdate()
            If NorlaRix.Update.Installer.CheckForUpdate(NorlaRix.Update.InstallMode.PrivateUpdateDir, Nothing, cc.NorlaRix.Application.ExeShortName, "", cc.NorlaRix.Application.BinDir.LongName) Then
                System.Windows.Forms.Application.Exit()
            Else
                [Do].Msg([To].Language("Es ist kein Programm-Update vorhanden", "Non c'è nessun aggiornamento del programma", "There is no program update"))
            End If
        End Sub

    End Module

    ''' <summary>
    ''' The folders of the AI Master: settings (profiles, chat templates) and histories, under
    ''' BaseDir (AIMaster in the local application data unless set).
    ''' </summary>
    Public Class AIMasterDirs
        Private mBaseDir As Data.Dir

        Public Property BaseDir As Data.Dir
            Get
                If mBaseDir Is Nothing Then mBaseDir = cc.NorlaRix.Application.Directories.LocalApplicationData("NorlaRix")("AIMaster")
                Return mBaseDir
            End Get
            Set(value As Data.Dir)
                mBaseDir = value
            End Set
        End Property

        Public ReadOnly Property SettingsDir As Data.Dir
            Get
                Return SubDir("Settings")
            End Get
        End Property

        Public ReadOnly Property HistoryDir As Data.Dir
            Get
                Return SubDir("History")
            End Get
        End Property

        Public ReadOnly Property ChatProfilesFile As Data.File
            Get
                Return SettingsDir.File("ChatProfiles.Xml")
            End Get
        End Property

        ''' <summary>
        ''' The "AISettings" file of the profiles (AITextProject).
        ''' </summary>
        Public ReadOnly Property ProfilesFile As Data.File
            Get
                Return SettingsDir.File("AISettings.Xml")
            End Get
        End Property

        Private Function SubDir(Name As String) As Data.Dir
            Dim D As Data.Dir = BaseDir(Name)
            D.Create()
            Return D
        End Function
    End Class
End Namespace
