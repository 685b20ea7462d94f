Imports cc.NorlaRix.Data

Namespace AI
    ''' <summary>
    ''' A prompt template: its Text ("Label > Prompt", like an element's) and its elements, which
    ''' are picked to build a prompt line "Prompt element, element".
    ''' </summary>
    Public Class AITemplate
        Public Shared DefaultText As String = [To].Language("Vorlage", "Modello", "Template")

        Public ReadOnly Parent As AITemplates
        Private mName As String
        Public Text As String = String.Empty
        Public ReadOnly Elements As AITemplateElements

        Public Sub New(Parent As AITemplates)
            Me.Parent = Parent
            Elements = New AITemplateElements(Me)
        End Sub

        Public ReadOnly Property Name As String
            Get
                If mName = String.Empty Then mName = My.AIMaster.GetNewId()
                Return mName
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Text = String.Empty AndAlso Elements.Count = 0
            End Get
        End Property

        ''' <summary>
        ''' The caption, the label part of Text.
        ''' </summary>
        Public ReadOnly Property LabelText As String
            Get
                Return New AITemplateElement(Elements, Name, Text).LabelText
            End Get
        End Property

        ''' <summary>
        ''' The prompt part of Text, which starts the prompt line of the picked elements.
        ''' </summary>
        Public Function GetPromptText() As String
            Return New AITemplateElement(Elements, Name, Text).PromptText
        End Function

        ''' <summary>
        ''' Opens the template dialog; on OK the template takes its values, is saved with its
        ''' profile (or with the chat templates) and its set is shown again.
        ''' </summary>
        Public Function Edit() As Boolean
            Dim Context As Control.AITextControlContext = Parent.Context
            Dim Form As New Control.AITemplateForm
            Form.Fill(Context)
            Form.SetData(Me)
            If Form.ShowDialog() = DialogResult.OK Then
                Form.GetData(Me)
                Parent.Save()
                Context.DoAfterEditAITemplates(New AITemplatesEventArgs(Parent))
                Edit = True
            End If
            Form.Quit()
        End Function

        Public Sub FromBox(Box As DataBox)
            mName = Box.TextValue("Name")
            Text = Box.TextValue("Text")
            Elements.FromBox(Box)
        End Sub

        Public Sub ToBox(Box As DataBox)
            Box.TextValue("Name") = Name
            Box.TextValue("Text") = Text
            Elements.ToBox(Box)
        End Sub
    End Class

    ''' <summary>
    ''' The templates of one kind (compose, improve, translate, chat) of a profile, with the prompt
    ''' text that starts their prompt.
    ''' </summary>
    Public Class AITemplates
        Inherits List(Of AITemplate)

        Public ReadOnly Context As Control.AITextControlContext
        Public ReadOnly ParentAIProfile As AIProfile
        Public PromptText As String = String.Empty

        Public Sub New(Context As Control.AITextControlContext, ParentAIProfile As AIProfile)
            Me.Context = Context
            Me.ParentAIProfile = ParentAIProfile
        End Sub

        Public Sub FromBox(Box As DataBox)
            Clear()
            PromptText = Box.TextValue("PromptText")
            For Each B As DataBox In Box.Boxes
                Dim T As New AITemplate(Me)
                T.FromBox(B)
                Add(T)
            Next
        End Sub

        Public Sub ToBox(Box As DataBox)
            Box.Boxes.Clear()
            Box.TextValue("PromptText") = PromptText
            For Each T As AITemplate In Me
                If Not T.IsEmpty Then T.ToBox(Box.NewBox("AITemplate"))
            Next
        End Sub

        ''' <summary>
        ''' The chat templates are kept in their own file, the others with the profiles.
        ''' </summary>
        Friend Function Save() As Boolean
            If Me Is Context.ChatTemplates Then Return Context.SaveChatTemplates()
            Return Context.AITextProject.Save()
        End Function

        ''' <summary>
        ''' Adds the templates of a *.aict file to these and saves them.
        ''' </summary>
        Public Function AddTemplatesFrom(File As Data.File) As Boolean
            Dim Templates As New AITemplates(Context, ParentAIProfile)
            Dim Box As DataBox = File.NewBox("AITemplates")
            Templates.FromBox(Box)
            Box.Dispose()
            RemoveAll(Function(T) T.IsEmpty)
            For Each T As AITemplate In Templates
                Dim N As New AITemplate(Me)
                N.Text = T.Text
                N.Elements.AddRange(T.Elements.Select(Function(E) New AITemplateElement(N.Elements, Nothing, E.Text)))
                Add(N)
            Next
            If PromptText = String.Empty Then PromptText = Templates.PromptText
            Save()
            Context.DoAfterEditAITemplates(New AITemplatesEventArgs(Me))
            Return Templates.Count > 0
        End Function

        ''' <summary>
        ''' Saves these templates as a *.aict file.
        ''' </summary>
        Public Function SaveTemplatesAs(File As Data.File) As Boolean
            Dim Box As New DataBox("AITemplates")
            ToBox(Box)
            SaveTemplatesAs = Box.SaveToFile(File.LongName)
            Box.Dispose()
        End Function
    End Class

    ''' <summary>
    ''' The elements of a template.
    ''' </summary>
    Public Class AITemplateElements
        Inherits List(Of AITemplateElement)

        Public ReadOnly ParentAITemplate As AITemplate

        Public Sub New(ParentAITemplate As AITemplate)
            Me.ParentAITemplate = ParentAITemplate
        End Sub

        Public Sub FromBox(Box As DataBox)
            Clear()
            For Each B As DataBox In Box.Boxes
                Dim E As New AITemplateElement(Me)
                E.FromBox(B)
                Add(E)
            Next
        End Sub

        Public Sub ToBox(Box As DataBox)
            Box.Boxes.Clear()
            For Each E As AITemplateElement In Me
                E.ToBox(Box.NewBox("AITemplateElement"))
            Next
        End Sub
    End Class
End Namespace
