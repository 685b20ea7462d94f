Imports cc.NorlaRix.Remoting.Web

Namespace cc.NorlaRix.Remoting.Update

    ''' <summary>
    ''' Looks for an application update on the update web service (URL in My.Settings) and loads it
    ''' into UpdateDir, where the core's Update.Installer takes it over at the next start.
    ''' The service knows the application by AppId and lets in the user Key without a password.
    ''' </summary>
    Public Class UpdateMaster

        Public ReadOnly AppId As String
        Public ReadOnly Key As String
        Public DownloadImage As Image
        Public EnableBackgroundUpdate As Boolean
        Public IsAskBeforeDownload As Boolean = True
        Public RestartApplication As Boolean

        Public Sub New(ByVal AppId As String, ByVal Key As String)
            Me.AppId = AppId
            Me.Key = Key
            Web = New WebUpdate(Me)
        End Sub

        Public ReadOnly Web As WebUpdate
        Public ReadOnly Events As New UpdateEvents

        Private mUpdateDir As Data.Dir
        Public Property UpdateDir() As Data.Dir
            Get
                If mUpdateDir Is Nothing Then mUpdateDir = NorlaRix.Application.BinDir.Dir("Update")
                Return mUpdateDir
            End Get
            Set(ByVal Value As Data.Dir)
                mUpdateDir = Value
            End Set
        End Property

        Public ReadOnly Property ProxySettings() As Proxy.ProxySettings
            Get
                Return Web.WebService.ProxySettings
            End Get
        End Property

        ''' <summary>
        ''' Ends the application and starts it again, so that the installer puts the update in place.
        ''' </summary>
        Public Sub RestartApp()
            System.Windows.Forms.Application.Restart()
        End Sub

        ''' <summary>
        ''' The library that a design archive "Design.[Library]@[Name].Zip" belongs to, e.g.
        ''' "Design.cc.Chart@Blue.Zip" gives "cc.Chart.dll"; empty for another name.
        ''' </summary>
        Public Shared Function GetDCDllFileName(ByVal DesignFileName As String) As String
            Dim At As Integer = DesignFileName.IndexOf("@")
            If DesignFileName.StartsWith("Design.", StringComparison.CurrentCultureIgnoreCase) AndAlso At > 7 Then
                Return DesignFileName.Substring(7, At - 7) & ".dll"
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' The web side: the service's "BinService" folder against UpdateDir and the binary folder.
        ''' </summary>
        Public Class WebUpdate

            Private Master As UpdateMaster
            Private WS As JALMETO.Update.NorlaRixJALMETOUpdate
            Public ReadOnly WebService As WebClient(Of JALMETO.Update.WebFileId, JALMETO.Update.WebFile)
            Public WasConnected As Boolean

            Friend Sub New(ByVal Master As UpdateMaster)
                Me.Master = Master
                WS = New JALMETO.Update.NorlaRixJALMETOUpdate
                WebService = New WebClient(Of JALMETO.Update.WebFileId, JALMETO.Update.WebFile)(WS.Url, Master.AppId, Master.Key)
            End Sub

            Private mAutomaticUpdate As Boolean
            ''' <summary>
            ''' Switched on, an update is looked for and loaded in the background at once.
            ''' </summary>
            Public Property AutomaticUpdate() As Boolean
                Get
                    Return mAutomaticUpdate
                End Get
                Set(ByVal Value As Boolean)
                    mAutomaticUpdate = Value
                    If Value Then DoBackGroundUpdate(False)
                End Set
            End Property

            Public Function HasUpdate() As Boolean
                WasConnected = WebService.Authenticate(WS)
                If WasConnected Then
                    Return WebService.HasBinUpdate("BinService", NorlaRix.Application.BinDir, Master.UpdateDir)
                End If
                Return False
            End Function

            ''' <summary>
            ''' Loads the files that differ; once nothing is left to load, the update folder's info
            ''' file says "Complete".
            ''' </summary>
            Public Function DownloadUpdate() As Boolean
                If Not WebService.State.IsAuthenticated Then WasConnected = WebService.Authenticate(WS)
                DownloadUpdate = WebService.GetBinUpdate(Master.UpdateDir)
                If WasConnected AndAlso Not HasUpdate() Then
                    Dim Info As New Data.DataBox("Update", Master.UpdateDir.FileDir & "Update Info.Xml")
                    Info.Value("DownloadState") = "Complete"
                    Info.SaveToFile()
                End If
            End Function

            ''' <summary>
            ''' Looks for an update, unless IsUpdateKnown, and loads it on a background thread.
            ''' </summary>
            Public Sub DoBackGroundUpdate(ByVal IsUpdateKnown As Boolean)
                Dim Worker As New System.Threading.Thread(
                    Sub()
                        If IsUpdateKnown OrElse HasUpdate() Then DownloadUpdate()
                    End Sub)
                Worker.IsBackground = True
                Worker.Start()
            End Sub

        End Class

        Public Class UpdateEvents
            Public Event BeforeLookForUpdate(ByVal sender As Object, ByVal e As UpdateBeforeEventArgs)
            Public Event AfterLookForUpdate(ByVal sender As Object, ByVal e As LookForUpdateAfterEventArgs)

            Public Sub DoBeforeLookForUpdate(ByVal e As UpdateBeforeEventArgs)
                RaiseEvent BeforeLookForUpdate(Me, e)
            End Sub
            Public Sub DoAfterLookForUpdate(ByVal e As LookForUpdateAfterEventArgs)
                RaiseEvent AfterLookForUpdate(Me, e)
            End Sub
        End Class

    End Class

    ''' <summary>
    ''' A handler sets Cancel to skip the look for an update.
    ''' </summary>
    Public Class UpdateBeforeEventArgs : Inherits Execution.BeforeEventArgs
    End Class

    Public Class LookForUpdateAfterEventArgs : Inherits EventArgs
        Public ReadOnly HasUpdate As Boolean
        Public Sub New(ByVal HasUpdate As Boolean)
            Me.HasUpdate = HasUpdate
        End Sub
    End Class

End Namespace
