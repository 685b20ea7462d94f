Imports cc.NorlaRix.Data

Namespace AI
    ''' <summary>
    ''' A profile of the assistant: its name (Text), the prompt put before its requests, its compose,
    ''' improve and translate templates and its history of text versions per document.
    ''' </summary>
    Public Class AIProfile
        Public Shared DefaultText As String = [To].Language("Profil", "Profilo", "Profile")

        Public ReadOnly Parent As AIProfiles
        Private mName As String
        Public Text As String = String.Empty
        Public Prompt As String = String.Empty
        Public ActiveHistoryEntryName As String

        Public Sub New(Parent As AIProfiles)
            Me.Parent = Parent
        End Sub

        Public ReadOnly Property Name As String
            Get
                If mName = String.Empty Then mName = My.AIMaster.GetNewId()
                Return mName
            End Get
        End Property

        ''' <summary>
        ''' The entry that offers a new profile: no name and no prompt yet.
        ''' </summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Text = String.Empty AndAlso Prompt = String.Empty
            End Get
        End Property

        Public Function GetPrompt() As String
            Return Prompt.Trim
        End Function

        Private mComposeTemplates As AITemplates
        Public ReadOnly Property ComposeTemplates As AITemplates
            Get
                If mComposeTemplates Is Nothing Then mComposeTemplates = New AITemplates(Parent.Context, Me)
                Return mComposeTemplates
            End Get
        End Property

        Private mProposeTemplates As AITemplates
        Public ReadOnly Property ProposeTemplates As AITemplates
            Get
                If mProposeTemplates Is Nothing Then mProposeTemplates = New AITemplates(Parent.Context, Me)
                Return mProposeTemplates
            End Get
        End Property

        Private mTranslateTemplates As AITemplates
        Public ReadOnly Property TranslateTemplates As AITemplates
            Get
                If mTranslateTemplates Is Nothing Then mTranslateTemplates = New AITemplates(Parent.Context, Me)
                Return mTranslateTemplates
            End Get
        End Property

#Region "History"
        Private mHistoryEntrys As AIHistoryEntrys
        Public ReadOnly Property HistoryEntrys As AIHistoryEntrys
            Get
                If mHistoryEntrys Is Nothing Then mHistoryEntrys = New AIHistoryEntrys(Me)
                Return mHistoryEntrys
            End Get
        End Property

        Public Property ActiveHistoryEntry As AIHistoryEntry
            Get
                Return HistoryEntrys.Item(ActiveHistoryEntryName)
            End Get
            Set(value As AIHistoryEntry)
                ActiveHistoryEntryName = If(value Is Nothing, Nothing, value.Name)
            End Set
        End Property

        ''' <summary>
        ''' Keeps the editor's text as a new version, made by Creation (compose, improve, translate,
        ''' save version) from CreationText (the prompt), and makes it the active one.
        ''' </summary>
        Public Function GetNewHistoryEntry(Creation As String, CreationText As String, AITextEditor As Control.AITextEditor) As AIHistoryEntry
            Dim Entry As New AIHistoryEntry(HistoryEntrys)
            Entry.Creation = Creation
            Entry.CreationText = CreationText
            Entry.Text = AITextEditor.Value
            Entry.Time = Now
            HistoryEntrys.Add(Entry)
            HistoryEntrys.IsChanged = True
            ActiveHistoryEntry = Entry
            Return Entry
        End Function

        ''' <summary>
        ''' The history file of this profile and of the context's document.
        ''' </summary>
        Friend Function GetHistoryFile() As Data.File
            Return My.AIMaster.Dirs.HistoryDir.File([Get].CleanFileName("AIHistory." & Name & "." & Parent.Context.DocumentId & ".Xml"))
        End Function

        Public Function SaveHistory() As Boolean
            Return HistoryEntrys.Save()
        End Function

        Public Sub LoadHistory()
            HistoryEntrys.Load()
        End Sub
#End Region

        ''' <summary>
        ''' Opens the profile dialog; on OK the profile takes its values and the profiles are saved.
        ''' </summary>
        Public Function Edit() As Boolean
            Dim Form As New Control.AIProfileForm
            Form.Fill(Parent.Context)
            Form.SetData(Me)
            If Form.ShowDialog() = DialogResult.OK Then
                Form.GetData(Me)
                Parent.Context.AITextProject.Save()
                Edit = True
            End If
            Form.Quit()
        End Function

        Public Sub FromBox(Box As DataBox)
            mName = Box.TextValue("Name")
            Text = Box.TextValue("Text")
            Prompt = Box.TextValue("Prompt")
            ActiveHistoryEntryName = Box.TextValue("ActiveHistoryEntry")
            ComposeTemplates.FromBox(Box.Box("Compose"))
            ProposeTemplates.FromBox(Box.Box("Propose"))
            TranslateTemplates.FromBox(Box.Box("Translate"))
        End Sub

        Public Sub ToBox(Box As DataBox)
            Box.TextValue("Name") = Name
            Box.TextValue("Text") = Text
            Box.TextValue("Prompt") = Prompt
            Box.TextValue("ActiveHistoryEntry") = ActiveHistoryEntryName
            ComposeTemplates.ToBox(Box.Box("Compose"))
            ProposeTemplates.ToBox(Box.Box("Propose"))
            TranslateTemplates.ToBox(Box.Box("Translate"))
        End Sub

        ''' <summary>
        ''' A profile read from a file gets a name of its own.
        ''' </summary>
        Friend Sub NewName()
            mName = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' The profiles; the last one is the empty entry that offers a new profile.
    ''' </summary>
    Public Class AIProfiles
        Inherits List(Of AIProfile)

        Public ReadOnly Context As Control.AITextControlContext

        Public Sub New(Context As Control.AITextControlContext)
            Me.Context = Context
        End Sub

        Default Public Overloads ReadOnly Property Item(Name As String) As AIProfile
            Get
                Return Find(Function(P) P.Name = Name)
            End Get
        End Property

        Public Sub AddEmptyItem()
            Add(New AIProfile(Me))
        End Sub

        ''' <summary>
        ''' Adds the entry for a new profile unless the last one is still empty.
        ''' </summary>
        Public Sub AddNextNewItem()
            If Count = 0 OrElse Not Me(Count - 1).IsEmpty Then AddEmptyItem()
        End Sub

        Public Sub FromBox(Box As DataBox)
            Clear()
            For Each B As DataBox In Box.Boxes
                Dim P As New AIProfile(Me)
                P.FromBox(B)
                Add(P)
            Next
        End Sub

        Public Sub ToBox(Box As DataBox)
            Box.Boxes.Clear()
            For Each P As AIProfile In Me
                P.ToBox(Box.NewBox("AIProfile"))
            Next
        End Sub

        ''' <summary>
        ''' Adds the profile of a *.aipt file before the new-profile entry and saves the profiles.
        ''' </summary>
        Public Function AddProfileFrom(File As Data.File) As Boolean
            Dim Box As DataBox = File.NewBox("AIProfile")
            Dim P As New AIProfile(Me)
            P.FromBox(Box)
            Box.Dispose()
            P.NewName()
            If Count > 0 AndAlso Me(Count - 1).IsEmpty Then Insert(Count - 1, P) Else Add(P)
            Context.AITextProject.Save()
            Context.DoAfterEditAIProfile(New AIProfileEventArgs(P))
            Return True
        End Function

        ''' <summary>
        ''' Saves the selected profile as a *.aipt file.
        ''' </summary>
        Public Function SaveProfileAs(File As Data.File) As Boolean
            Dim Box As New DataBox("AIProfile")
            Context.SelectedAIProfile.ToBox(Box)
            SaveProfileAs = Box.SaveToFile(File.LongName)
            Box.Dispose()
        End Function
    End Class
End Namespace
