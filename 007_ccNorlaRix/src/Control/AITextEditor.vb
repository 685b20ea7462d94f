Imports cc.NorlaRix.AI

Namespace Control
''' <summary>
''' The text that the assistant works on, with the versions of the profile's history beside it: a
''' click on a version shows its text again, its icon deletes it; Save version keeps the text as
''' a version.
''' </summary>
Public Class AITextEditor
    Inherits UserControl

    Private WithEvents Context As AITextControlContext
    Friend ReadOnly txText As New MultiLineControl With {.Dock = DockStyle.Fill, .LabelWidth = 0, .Scrollbars = ScrollBars.Both}
    Friend WithEvents HistoryEditor As New AIHistoryEntrysEditor With {.Dock = DockStyle.Fill}
    Friend WithEvents bSaveVersion As New DCButtonX With {.Dock = DockStyle.Top, .Height = 30}
    Private ReadOnly pHistory As New Panel With {.Dock = DockStyle.Right, .Width = 240}

    Public Sub New()
        pHistory.Controls.Add(HistoryEditor)
        pHistory.Controls.Add(bSaveVersion)
        Controls.Add(txText)
        Controls.Add(pHistory)
    End Sub

    Public Sub Fill(Context As AITextControlContext)
        Me.Context = Context
        bSaveVersion.Text = AITextControlContext.Texts.SaveVersion
        bSaveVersion.Image = Global.cc.NorlaRix.My.Resources.SaveVersion24is
        HistoryEditor.Fill(Context)
        ShowHistory()
    End Sub

    Public Property Value As String
        Get
            Return txText.Value
        End Get
        Set(value As String)
            txText.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Lists the history of the selected profile, the active version selected.
    ''' </summary>
    Public Sub ShowHistory()
        HistoryEditor.SetData(Context.HistoryEntrys)
        Dim Active As AIHistoryEntry = Context.ActiveHistoryEntry
        For Each N As TreeItemsEditor.Node In HistoryEditor.RootNode.Nodes
            If N.TreeItem Is Active Then HistoryEditor.SelectedNode = N
        Next
    End Sub

    Public Sub Quit()
        HistoryEditor.Quit()
        Context = Nothing
        Dispose()
    End Sub

    Private Sub bSaveVersion_Click(sender As Object, e As EventArgs) Handles bSaveVersion.Click
        Context.GetNewHistoryEntry(AITextControlContext.Texts.SaveVersion, String.Empty, Me)
        Context.SaveHistory()
        ShowHistory()
    End Sub

    Private Sub HistoryEditor_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles HistoryEditor.AfterSelect
        Dim N As TreeItemsEditor.Node = TryCast(e.Node, TreeItemsEditor.Node)
        Dim Entry As AIHistoryEntry = If(N Is Nothing, Nothing, TryCast(N.TreeItem.Item, AIHistoryEntry))
        If Entry IsNot Nothing AndAlso Entry IsNot Context.ActiveHistoryEntry Then
            Context.ActiveHistoryEntry = Entry
            Value = Entry.Text
        End If
    End Sub

    Private Sub Context_AfterChangeAIProfile(sender As Object, e As AIProfileEventArgs) Handles Context.AfterChangeAIProfile
        ShowHistory()
    End Sub
End Class
End Namespace
