Imports cc.NorlaRix.AI
Imports DevComponents.DotNetBar

Namespace Control
''' <summary>
''' The templates of a set as a column of buttons: each template's caption (a click edits the
''' template; an empty set offers one to fill) and below it its elements (a click picks one).
''' </summary>
Public Class AITemplateElementsEditor
    Inherits ItemPanel

    Private WithEvents Context As AITextControlContext
    Private AITemplates As AITemplates

    Public Event AfterTemplateElementSelect(sender As Object, e As AITemplateElementEventArgs)

    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context
    End Sub

    Public Sub Clear()
        AITemplates = Nothing
        Items.Clear()
    End Sub

    Public Sub SetData(AITemplates As AITemplates)
        Clear()
        Me.AITemplates = AITemplates
        If AITemplates.Count = 0 Then AITemplates.Add(New AITemplate(AITemplates))
        Dim Colors = AITextControlContext.Colors
        BackColor = Colors.TemplateContainerBC
        BeginInit()
        For Each T As AITemplate In AITemplates
            Dim Caption As New ButtonItem(T.Name, If(T.IsEmpty, "+ " & AITemplate.DefaultText, T.LabelText)) With {
                .Tag = T, .FontBold = True, .ForeColor = Colors.TemplateElementLabelFC, .Tooltip = cc.My.Texts.Edit}
            AddHandler Caption.Click, AddressOf Template_Click
            Items.Add(Caption)
            For Each E As AITemplateElement In T.Elements
                Dim Element As New ButtonItem(E.Name, E.LabelText) With {.Tag = E, .ForeColor = Colors.TemplateElementLabelFC, .Tooltip = E.PromptText}
                AddHandler Element.Click, AddressOf Element_Click
                Items.Add(Element)
            Next
        Next
        EndInit()
    End Sub

    Public Sub Quit()
        Clear()
        Context = Nothing
    End Sub

    Private Sub Template_Click(sender As Object, e As EventArgs)
        DirectCast(DirectCast(sender, ButtonItem).Tag, AITemplate).Edit()
    End Sub

    Private Sub Element_Click(sender As Object, e As EventArgs)
        RaiseEvent AfterTemplateElementSelect(Me, New AITemplateElementEventArgs(DirectCast(DirectCast(sender, ButtonItem).Tag, AITemplateElement)))
    End Sub

    Private Sub Context_AfterEditAITemplates(sender As Object, e As AITemplatesEventArgs) Handles Context.AfterEditAITemplates
        If e.AITemplates Is AITemplates Then SetData(AITemplates)
    End Sub
End Class
End Namespace
