' Tree editor for a collection of mail default texts, built on a base tree-items editor whose
' Fill, SetData, Add, Update and Remove it uses. User commands never change the tree directly: the
' before-new, before-edit and before-delete handlers cancel the base action and route it to the
' collection's Edit object. The tree changes only when the collection's events report an add, edit
' or remove. SetData must therefore run before any command, since it stores the collection and
' subscribes to its events; Mode is passed on every add and edit.
Imports cc.NorlaRix.Net

Namespace Control.Net
Public Class MailDefaultTextsEditor

    ''' <summary>
    ''' The collection whose Edit object performs every change; Nothing until SetData.
    ''' </summary>
    Private MailDefaultTexts As cc.NorlaRix.Net.MailDefaultTexts
    Public Mode As WordMailEditorModes

    Public Sub New()
        Mode = WordMailEditorModes.MailDefaultText
        InitializeComponent()
    End Sub

    Public Sub Fill()
        BaseType = GetType(cc.NorlaRix.Net.MailDefaultText)
        IsEditable = True
        ButtonImageStyle = ButtonImageStyles.ForwardBackApplication
        ToolBar.BackColor = Color.LightSteelBlue
        MyBase.Fill()
    End Sub

    Public Overloads Sub Clear()
        MyBase.Clear()
    End Sub

    ''' <summary>
    ''' Declared WithEvents, so assigning it in SetData hooks the after-add, after-edit and
    ''' after-remove handlers below, and a later SetData moves that subscription to the new
    ''' collection.
    ''' </summary>
    Private WithEvents MailDefaultTextEvents As cc.NorlaRix.Net.MailDefaultTextEvents

    Public Overloads Sub SetData(Value As cc.NorlaRix.Net.MailDefaultTexts)
        MailDefaultTexts = Value
        MailDefaultTextEvents = Value.Events
        RootImage = New cc.NorlaRix.Build.ImageItem("MailDefaultText", Global.cc.NorlaRix.My.Resources.document24_Mail)
        MyBase.SetData(Value.TreeItem)
    End Sub

    Private Sub MailDefaultTextsEditor_BeforeNewTreeItem(sender As Object, e As TreeItemsEditorEditBeforeEventArgs) Handles Me.BeforeNewTreeItem
        ' The base editor must not insert the item itself; the collection's add event puts it into
        ' the tree.
        e.Cancel = True
        ' Picks the owner form for the new-item dialog: the direct parent if it is a form, else
        ' the grandparent if that is a form, else no owner.
        If TypeOf Parent Is System.Windows.Forms.Form Then
            MailDefaultTexts.Edit.AddNew(CType(Parent, System.Windows.Forms.Form), Mode)
        ElseIf Parent.Parent IsNot Nothing AndAlso TypeOf Parent.Parent Is System.Windows.Forms.Form Then
            MailDefaultTexts.Edit.AddNew(CType(Parent.Parent, System.Windows.Forms.Form), Mode)
        Else
            MailDefaultTexts.Edit.AddNew(Nothing, Mode)
        End If
    End Sub

    Private Sub MailDefaultTextsEditor_BeforeEditTreeItem(sender As Object, e As TreeItemsEditorEditBeforeEventArgs) Handles Me.BeforeEditTreeItem
        e.Cancel = True
        MailDefaultTexts.Edit.Edit(CType(e.TreeItem.Item, cc.NorlaRix.Net.MailDefaultText), Mode)
    End Sub

    Private Sub MailDefaultTextsEditor_BeforeDeleteTreeItem(sender As Object, e As TreeItemsEditorBeforeEventArgs) Handles Me.BeforeDeleteTreeItem
        e.Cancel = True
        Dim msg As String = [To].Language("Den Email Standard Text endgültig löschen", "Cancellare il Testo Standard Email definitivamente", "Do you want to remove the Email Default Text permanentely")
        ' Removal happens only on Yes; the tree entry disappears later through the after-remove
        ' event.
        If [Do].Msg(msg, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            MailDefaultTexts.Edit.Remove(CType(e.TreeItem.Item, cc.NorlaRix.Net.MailDefaultText))
        End If
    End Sub

    Private Sub MailDefaultTextsEditor_AfterDeleteTreeItem(sender As Object, e As cc.NorlaRix.Build.TreeItemEventArgs) Handles Me.AfterDeleteTreeItem

    End Sub

    ''' <summary>
    ''' These three handlers keep the tree in step with the collection, whichever code changed it.
    ''' </summary>
    Private Sub MailDefaultTextEvents_AfterAddMailDefaultText(ByVal sender As Object, ByVal e As cc.NorlaRix.Net.MailDefaultTextEventArgs) Handles MailDefaultTextEvents.AfterAddMailDefaultText
        Add(e.MailDefaultText.TreeItem)
    End Sub

    Private Sub MailDefaultTextEvents_AfterEditMailDefaultText(ByVal sender As Object, ByVal e As cc.NorlaRix.Net.MailDefaultTextEventArgs) Handles MailDefaultTextEvents.AfterEditMailDefaultText
        Update(e.MailDefaultText.TreeItem)
    End Sub

    Private Sub MailDefaultTextEvents_AfterRemoveMailDefaultText(ByVal sender As Object, ByVal e As cc.NorlaRix.Net.MailDefaultTextEventArgs) Handles MailDefaultTextEvents.AfterRemoveMailDefaultText
        Remove(e.MailDefaultText.TreeItem)
    End Sub

End Class
End Namespace
