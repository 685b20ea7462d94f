' Holds the per-editor state of an AI text control: lazily created settings, license, project and
' chat collections, with the selected profile as the hub through which templates and history are
' reached. Switching profile or document runs a fixed sequence: save the current history and chat,
' swap, then reload and raise events, so listeners and the stored files stay in step. Texts and
' colors are shared by every instance, and the colors are derived from the dark-mode setting
' whenever a context first loads its settings. The public Do methods let other classes raise this
' class's events, which Visual Basic only allows from inside the declaring class.
Imports cc.NorlaRix.AI

Namespace Control
Public Class AITextControlContext
    Public ReadOnly Editor As AITextControl
    Public ApiId As String = "AIK"
    Public ProfilesId As String
    Private mDocumentId As String
    ''' <summary>
    ''' Switching from one non-empty id to a different non-empty id first saves the selected
    ''' profile's history, then stores the id and loads history for it. A Nothing string compares
    ''' equal to String.Empty in Visual Basic, so &gt; String.Empty means non-empty. Setting "A"
    ''' while the old id is unset loads without saving, and setting Nothing neither saves nor loads.
    ''' Both steps also need an existing project with a selected profile; the backing field is read
    ''' directly so the project is not created here.
    ''' </summary>
    Public Property DocumentId As String
        Get
            Return mDocumentId
        End Get
        Set(value As String)
            If mDocumentId > String.Empty AndAlso value > String.Empty AndAlso mDocumentId <> value AndAlso mAITextProject IsNot Nothing AndAlso mAITextProject.HasSelectedAIProfile Then
                SelectedAIProfile.SaveHistory()
            End If
            mDocumentId = value
            If mDocumentId > String.Empty AndAlso mAITextProject IsNot Nothing AndAlso mAITextProject.HasSelectedAIProfile Then
                SelectedAIProfile.LoadHistory()
            End If
        End Set
    End Property
    Public Sub New(ByVal Editor As AITextControl)
        Me.Editor = Editor
    End Sub
#Region "Texts"
    ''' <summary>
    ''' Shared by every context and created on first access; [To].Language runs in the field
    ''' initializers, so each text is fixed at that moment.
    ''' </summary>
    Private Shared mTexts As AITextControlTexts
    Public Shared ReadOnly Property Texts As AITextControlTexts
        Get
            If mTexts Is Nothing Then
                mTexts = New AITextControlTexts
            End If
            Return mTexts
        End Get
    End Property
    ''' <summary>
    ''' Shared by every context; its derived fields stay empty colors until SetViewMode runs, which
    ''' the AISettings getter does when settings are first loaded.
    ''' </summary>
    Private Shared mColors As AITextControlColors
    Public Shared ReadOnly Property Colors As AITextControlColors
        Get
            If mColors Is Nothing Then
                mColors = New AITextControlColors
            End If
            Return mColors
        End Get
    End Property
    Public Class AITextControlTexts
        Public Profile As String = [To].Language("Profil", "Profilo", "Profile")
        Public Compose As String = [To].Language("Verfassen", "Comporre", "Compose")
        Public Correct As String = [To].Language("Korrigieren", "Correggere", "Correcting")
        Public Propose As String = [To].Language("Verbessern", "Migliorare", "Improve")
        Public Translate As String = [To].Language("Übersetzen", "Tradurre", "Translate")
        Public SaveVersion As String = [To].Language("Version sichern", "Salvare la versione", "Save version")
        Public Question As String = [To].Language("Chat", "Chat", "Chat")
        Private DE As String = "Wähle links die Parameter aus und vervollständige sie im Textfeld, um der KI möglichst präzise Informationen zu übermitteln."
        Private IT As String = "Seleziona i parametri sulla sinistra e completali nel campo di testo per fornire all'AI le informazioni più accurate possibile."
        Private EN As String = "Select parameters on the left and complete them in the text field to provide the AI with the most accurate information."
        ''' <summary>
        ''' Field initializers run in declaration order, so DE, IT and EN are already set when this
        ''' line passes them to [To].Language.
        ''' </summary>
        Public PromptParametersInfo As String = [To].Language(DE, IT, EN)
    End Class
    Public Class AITextControlColors
        Public IsDarkMode As Boolean
        Public ChatRequest As Color = Color.White
        Public ChatResponse As Color = Color.FromArgb(247, 247, 248)
        Public ChatRequestForeColor As Color = Color.FromArgb(209, 213, 219)
        Public ChatIcon As Color = Color.FromArgb(27, 187, 156)
        ''' <summary>
        ''' Color is a structure, so this takes a copy of ChatIcon's initial value; later changes to
        ''' ChatIcon do not reach Green.
        ''' </summary>
        Public Green As Color = ChatIcon
        Public ChatRequestDark As Color = Color.FromArgb(52, 53, 65)
        Public ChatResponseDark As Color = Color.FromArgb(68, 70, 84)
        Public ChatRequestForeColorDark As Color = Color.FromArgb(236, 236, 241)
        ''' <summary>
        ''' Fills the ten template and profile fields below from IsDarkMode, so IsDarkMode must be
        ''' set first and this must run again after it changes. Only the label, container, element
        ''' background and border shades differ between modes; the profile element background is
        ''' ChatIcon in both.
        ''' </summary>
        Public Sub SetViewMode()

            If IsDarkMode Then
                TemplateElementLabelBC = ChatRequestDark
                TemplateElementLabelFC = Color.White
                TemplateContainerBC = ChatRequestDark
                TemplateElementBC = ChatResponseDark
                TemplateElementBorder = Color.FromArgb(148, 148, 158)

                ProfileElementLabelBC = ChatRequestDark
                ProfileElementLabelFC = Color.White
                ProfileContainerBC = ChatRequestDark
                ProfileElementBC = ChatIcon
                ProfileElementBorder = Color.FromArgb(148, 148, 158)
            Else
                TemplateElementLabelBC = ChatRequest
                TemplateElementLabelFC = SystemColors.ControlText
                TemplateContainerBC = ChatRequest
                TemplateElementBC = ChatResponse
                TemplateElementBorder = Color.FromArgb(188, 188, 198)

                ProfileElementLabelBC = ChatRequest
                ProfileElementLabelFC = SystemColors.ControlText
                ProfileContainerBC = ChatRequest
                ProfileElementBC = ChatIcon
                ProfileElementBorder = Color.FromArgb(188, 188, 198)
            End If
        End Sub
        Public TemplateElementLabelBC As Color
        Public TemplateElementLabelFC As Color
        Public TemplateContainerBC As Color
        Public TemplateElementBC As Color
        Public TemplateElementBorder As Color
        Public ProfileElementLabelBC As Color
        Public ProfileElementLabelFC As Color
        Public ProfileContainerBC As Color
        Public ProfileElementBC As Color
        Public ProfileElementBorder As Color

    End Class
    Public ReadOnly Property IsDarkMode As Decimal
        Get
            Return AISettings.IsDarkMode
        End Get
    End Property
#End Region
    Friend IsTestMode As Boolean
    Public IsMultiProfiles As Boolean
    Public IsWinCoBound As Boolean
    Private mLayoutId As String
    Public Property LayoutId() As String
        Get
            ' A Nothing field also equals String.Empty here, so an unset layout id falls back to
            ' the default key used for the settings bag.
            If mLayoutId = String.Empty Then
                Return "NorlaRixAI"
            End If
            Return mLayoutId
        End Get
        Set(ByVal Value As String)
            mLayoutId = Value
        End Set
    End Property
    Private mAITextProject As AITextProject
    Public ReadOnly Property AITextProject As AITextProject
        Get
            If mAITextProject Is Nothing Then
                mAITextProject = New AITextProject(Me)
            End If
            Return mAITextProject
        End Get
    End Property
    Private mAISettings As AISettings
    Public ReadOnly Property AISettings As AISettings
        Get
            ' Created once per context: settings are read from the layout bag keyed by LayoutId,
            ' so LayoutId must be set before the first access. The shared colors are then switched
            ' to this context's dark-mode flag, so whichever context loads its settings last
            ' decides them for all.
            If mAISettings Is Nothing Then
                mAISettings = New AISettings(Me)
                mAISettings.FromBag(cc.My.LayoutMaster.BagValue(LayoutId))
                Colors.IsDarkMode = CBool(mAISettings.IsDarkMode)
                Colors.SetViewMode()
            End If
            Return mAISettings
        End Get
    End Property
    Private mAILicense As AILicense
    Public ReadOnly Property AILicense() As AILicense
        Get
            If mAILicense Is Nothing Then
                mAILicense = New AILicense(Me)
            End If
            Return mAILicense
        End Get
    End Property
    Public ReadOnly Property HasAIProfile As Boolean
        Get
            ' Reading this creates the project if it does not exist yet.
            Return SelectedAIProfile IsNot Nothing
        End Get
    End Property
    ''' <summary>
    ''' Gets or sets selected/active profile
    ''' </summary>
    Public Property SelectedAIProfileName As String
        Get
            Return AITextProject.SelectedAIProfile.Name
        End Get
        Set(ByVal value As String)
            ' A non-empty name found among the profiles switches to that profile. An empty or
            ' unknown name re-runs ChangeProfile on the current profile, which saves and reloads
            ' its history and chat and raises the change events again.
            If value > String.Empty Then
                Dim NewProfile As AIProfile = AITextProject.AIProfiles.Item(value)
                If NewProfile IsNot Nothing Then
                    ChangeProfile(NewProfile)
                Else
                    ChangeProfile(Me.SelectedAIProfile)
                End If
            Else
                ChangeProfile(Me.SelectedAIProfile)
            End If
        End Set
    End Property
    Public Property SelectedAIProfile As AIProfile
        Get
            Return AITextProject.SelectedAIProfile
        End Get
        Set(ByVal Value As AIProfile)
            AITextProject.SelectedAIProfile = Value
        End Set
    End Property
    Public ReadOnly Property AIProfiles As AIProfiles
        Get
            Return AITextProject.AIProfiles
        End Get
    End Property
    ''' <summary>
    ''' Listeners of BeforeChangeAIProfile can cancel the switch. Otherwise history is saved while
    ''' the old profile is still selected, so it goes to the old profile, then the new profile is
    ''' selected and its history loaded. Chat entries come from one file for all profiles, so they
    ''' are written out and read back rather than swapped.
    ''' </summary>
    Public Sub ChangeProfile(ByVal AIProfile As AIProfile)
        Dim BeforeEventArgs As New AIProfileBeforeEventArgs(AIProfile)
        RaiseEvent BeforeChangeAIProfile(Me, BeforeEventArgs)
        If Not BeforeEventArgs.Cancel Then
            SaveHistory()
            SaveChatEntrys()
            Me.AITextProject.SelectedAIProfile = AIProfile
            AIProfile.LoadHistory()
            LoadChatEntrys()
            DoAfterChangeAIProfile(New AIProfileEventArgs(AIProfile))
        End If
    End Sub
    ''' <summary>
    ''' This and the template and history members below all forward to whichever profile is
    ''' currently selected.
    ''' </summary>
    Public ReadOnly Property ComposeTemplates As AITemplates
        Get
            Return SelectedAIProfile.ComposeTemplates
        End Get
    End Property
    Public ReadOnly Property ProposeTemplates As AITemplates
        Get
            Return SelectedAIProfile.ProposeTemplates
        End Get
    End Property
    Public ReadOnly Property TranslateTemplates As AITemplates
        Get
            Return SelectedAIProfile.TranslateTemplates
        End Get
    End Property
    ''' <summary>
    ''' The cleared collection is flagged as changed before Save, so the empty state is saved as a
    ''' change.
    ''' </summary>
    Public Sub ClearHistoryEntrys()
        HistoryEntrys.Clear()
        HistoryEntrys.IsChanged = True
        HistoryEntrys.Save()
    End Sub
    Public ReadOnly Property HistoryEntrys As AIHistoryEntrys
        Get
            Return SelectedAIProfile.HistoryEntrys
        End Get
    End Property
    Public ReadOnly Property ActiveHistoryEntryName As String
        Get
            Return SelectedAIProfile.ActiveHistoryEntryName
        End Get
    End Property
    Public Function GetNewHistoryEntry(ByVal Creation As String, ByVal CreationText As String, ByVal AITextEditor As AITextEditor) As AIHistoryEntry
        Return SelectedAIProfile.GetNewHistoryEntry(Creation, CreationText, AITextEditor)
    End Function
    Public Property ActiveHistoryEntry As AIHistoryEntry
        Get
            Return SelectedAIProfile.ActiveHistoryEntry
        End Get
        Set(ByVal Value As AIHistoryEntry)
            SelectedAIProfile.ActiveHistoryEntry = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the selected profile's save result; ChangeProfile and Quit call it before switching
    ''' profile or clearing entries.
    ''' </summary>
    Public Function SaveHistory() As Boolean
        Return SelectedAIProfile.SaveHistory
    End Function
    Public Event AfterHistorySave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Sub DoAfterHistorySave(ByVal e As System.EventArgs)
        RaiseEvent AfterHistorySave(Me, e)
    End Sub
    Private mChatTemplates As AITemplates
    Public ReadOnly Property ChatTemplates As AITemplates
        Get
            ' The field is assigned before LoadChatTemplates runs; that method reads ChatTemplates
            ' again, so assigning afterwards would recurse into this getter. The templates are
            ' bound to the profile selected at first access and are not rebuilt after a profile
            ' change.
            If mChatTemplates Is Nothing Then
                mChatTemplates = New AITemplates(Me, SelectedAIProfile)
                LoadChatTemplates()
            End If
            Return mChatTemplates
        End Get
    End Property
    Public Sub LoadChatTemplates()
        ' Reads from the ChatProfiles box of the shared chat profiles file and disposes the box
        ' once the templates are filled.
        Dim Box As Data.DataBox = Global.cc.NorlaRix.My.AIMaster.Dirs.ChatProfilesFile.NewBox("ChatProfiles")
        ChatTemplates.FromBox(Box)
        Box.Dispose()
    End Sub
    Public Function SaveChatTemplates() As Boolean
        Dim Box As Data.DataBox = Global.cc.NorlaRix.My.AIMaster.Dirs.ChatProfilesFile.NewBox("ChatProfiles")
        ChatTemplates.ToBox(Box)
        ' Writes the same ChatProfiles box and returns whatever SaveToFile reports.
        SaveChatTemplates = Box.SaveToFile
        Box.Dispose()
    End Function
    Public Function DeleteChatEntrys() As Boolean
        ' With the collection empty and flagged as changed, SaveChatEntrys takes its delete
        ' branch, removing the chat file and returning True.
        ChatEntrys.Clear()
        ChatEntrys.IsChanged = True
        Return SaveChatEntrys()
    End Function
    Private mChatEntrys As AIChatEntrys
    Public ReadOnly Property ChatEntrys As AIChatEntrys
        Get
            If mChatEntrys Is Nothing Then
                mChatEntrys = New AIChatEntrys(Me)
            End If
            Return mChatEntrys
        End Get
    End Property
    Private Function GetChatFile() As Data.File
        Dim FileName As String = "AIChat.Xml"
        ' Every profile uses this one file in the history directory; the name is passed through
        ' [Get].CleanFileName before use.
        Return Global.cc.NorlaRix.My.AIMaster.Dirs.HistoryDir.File([Get].CleanFileName(FileName))
    End Function
    Public Sub LoadChatEntrys()
        ' Clearing first means a missing file leaves the collection empty instead of keeping the
        ' entries that were in memory.
        ChatEntrys.Clear()
        Dim File As Data.File = GetChatFile()
        If File.Exists Then
            Dim Box As Data.DataBox = File.NewBox("AIChat")
            ChatEntrys.FromBox(Box)
            Box.Dispose()
            File.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Writes only when ChatEntrys.IsChanged is set; otherwise it returns False, the default of the
    ''' function value. A non-empty collection is written with a Time stamp to the AIChat box, while
    ''' an empty one deletes the file and counts as success. IsChanged is cleared only after
    ''' success, so after an exception the next call tries again.
    ''' </summary>
    Public Function SaveChatEntrys() As Boolean
        ' Records how far the save got for the error message; a failure while creating the box or
        ' writing the time is reported as Profile.SaveChat.Step3.
        Dim Step_ As Integer
        Try
            Step_ = 1
            If ChatEntrys.IsChanged Then
                [Do].CursorWait()
                Step_ = 2
                Dim File As Data.File = GetChatFile()
                If ChatEntrys.Count > 0 Then
                    Step_ = 3
                    Dim Box As Data.DataBox = File.NewBox("AIChat")
                    Box.DateValue("Time") = Now
                    Step_ = 4
                    ChatEntrys.ToBox(Box)
                    SaveChatEntrys = Box.SaveToFile
                    Box.Dispose()
                    File.Dispose()
                Else
                    File.Delete()
                    SaveChatEntrys = True
                End If
                Step_ = 5
                [Do].CursorReset()
                ChatEntrys.IsChanged = False
                Return SaveChatEntrys
            End If
        Catch ex As Exception
            ' The wait cursor set before writing is reset on failure too, so an exception does not
            ' leave it showing.
            [Do].CursorReset()
            [Do].Msg("Profile.SaveChat.Step" & Step_, ex)
        End Try
    End Function
    Public Event AfterEditAIProfile(ByVal sender As Object, ByVal e As AIProfileEventArgs)
    Public Sub DoAfterEditAIProfile(ByVal e As AIProfileEventArgs)
        RaiseEvent AfterEditAIProfile(Me, e)
    End Sub
    Public Event AfterEditAITemplate(ByVal sender As Object, ByVal e As AITemplateEventArgs)
    Public Sub DoAfterEditAITemplate(ByVal e As AITemplateEventArgs)
        RaiseEvent AfterEditAITemplate(Me, e)
    End Sub
    Public Event AfterEditAITemplates(ByVal sender As Object, ByVal e As AITemplatesEventArgs)
    Public Sub DoAfterEditAITemplates(ByVal e As AITemplatesEventArgs)
        RaiseEvent AfterEditAITemplates(Me, e)
    End Sub
    Public Event BeforeChangeAIProfile(ByVal sender As Object, ByVal e As AIProfileBeforeEventArgs)
    Public Event AfterChangeAIProfile(ByVal sender As Object, ByVal e As AIProfileEventArgs)
    Public Sub DoBeforeChangeAIProfile(ByVal e As AIProfileBeforeEventArgs)
        RaiseEvent BeforeChangeAIProfile(Me, e)
    End Sub
    Public Sub DoAfterChangeAIProfile(ByVal e As AIProfileEventArgs)
        RaiseEvent AfterChangeAIProfile(Me, e)
    End Sub
    Public Event AfterDarkmodeChange(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Sub DoAfterDarkmodeChange(ByVal e As System.EventArgs)
        RaiseEvent AfterDarkmodeChange(Me, e)
    End Sub
    Public Event AfterFormShown(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Sub DoAfterFormShown(ByVal e As System.EventArgs)
        RaiseEvent AfterFormShown(Me, e)
    End Sub
    Private mBaseCode As String
    ''' <summary>
    ''' Raises AfterBaseCodeChange only when the code differs. An unset field equals an empty string
    ''' in Visual Basic, so a first call with String.Empty raises nothing, while a first call with
    ''' any other text raises the event once.
    ''' </summary>
    Friend Sub hBaseCode(ByVal BaseCode As String)
        If mBaseCode <> BaseCode Then
            mBaseCode = BaseCode
            RaiseEvent AfterBaseCodeChange(Me, New EventArgs)
        End If
    End Sub
    Public Event AfterBaseCodeChange(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Sub DoAfterBaseCodeChange(ByVal e As System.EventArgs)
        RaiseEvent AfterBaseCodeChange(Me, e)
    End Sub
    Public Event AfterBaseCheck(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Sub DoAfterBaseCheck(ByVal e As System.EventArgs)
        RaiseEvent AfterBaseCheck(Me, e)
    End Sub
    Private mAIModelName As String
    ''' <summary>
    ''' The getter returns the model name held by OpenAi, not the backing field. The setter compares
    ''' against the last value set through it and raises AfterAIModelChange only when that value
    ''' differs.
    ''' </summary>
    Public Property AIModelName As String
        Get
            Return cc.NorlaRix.AI.OpenAi.AIModelName
        End Get
        Set(ByVal value As String)
            If mAIModelName <> value Then
                mAIModelName = value
                RaiseEvent AfterAIModelChange(Me, New EventArgs)
            End If
        End Set
    End Property
    Public Event AfterAIModelChange(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Sub DoAfterAIModelChange(ByVal e As System.EventArgs)
        RaiseEvent AfterAIModelChange(Me, e)
    End Sub
    ''' <summary>
    ''' Stores the settings back into the layout bag under LayoutId, then saves history before
    ''' clearing the in-memory entries, so nothing is cleared before it is written. Chat entries are
    ''' not saved here.
    ''' </summary>
    Public Sub Quit()
        cc.My.LayoutMaster.BagValue(LayoutId) = AISettings.ToBag()
        SaveHistory()
        HistoryEntrys.Clear()
    End Sub
End Class
End Namespace
