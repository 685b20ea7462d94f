' A user control that shows one AI template set through an inner element editor and keeps it
' current. Fill must come first to attach the shared context, whose edit events reload the data
' when the edited profile or template set is the one shown. SetData clears before loading, and
' element selections from the editor are re-raised with this control as sender.
Imports cc.NorlaRix
Imports cc.NorlaRix.AI

Namespace Control
Public Class AITemplatesControl
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub Fill(ByVal Context As AITextControlContext)
        Me.Context = Context
        AiTemplateElementsEditor.Fill(Context)
    End Sub

    Private WithEvents Context As AITextControlContext
    Private AITemplates As AITemplates

    Public Sub Clear()
        AITemplates = Nothing
        AiTemplateElementsEditor.Clear()
    End Sub

    Public Sub SetData(ByVal AITemplates As AITemplates)
        Clear()
        Me.AITemplates = AITemplates
        AiTemplateElementsEditor.SetData(AITemplates)
    End Sub

    Public Sub Quit()
        AiTemplateElementsEditor.Quit()
        ' Setting the WithEvents field to Nothing unhooks both context handlers, so later edits no
        ' longer reach this disposed control.
        Context = Nothing
        MyBase.Dispose()
    End Sub

    Private Sub Context_AfterEditAIProfile(sender As Object, e As AIProfileEventArgs) Handles Context.AfterEditAIProfile
        ' Reference comparison: a reload happens only when the edited profile owns the shown set,
        ' and never while no set is loaded.
        If AITemplates IsNot Nothing AndAlso e.AIProfile Is AITemplates.ParentAIProfile Then
            SetData(e.AIProfile.ComposeTemplates)
            Me.Refresh()
        End If
    End Sub

    Private Sub AiTemplateElementsEditor_AfterTemplateElementSelect(sender As Object, e As AITemplateElementEventArgs) Handles AiTemplateElementsEditor.AfterTemplateElementSelect
        RaiseEvent AfterTemplateElementSelect(Me, e)
    End Sub

    Public Event AfterTemplateElementSelect(sender As Object, e As AITemplateElementEventArgs)

    Private Sub Context_AfterEditAITemplates(sender As Object, e As AITemplatesEventArgs) Handles Context.AfterEditAITemplates
        ' Also a reference match, so edits to other template sets are ignored.
        If e.AITemplates Is AITemplates Then
            SetData(e.AITemplates)
            Me.Refresh()
        End If
    End Sub
End Class
End Namespace
