' A WinForms tool strip offering New, Edit, Delete, Copy and Paste buttons, with captions
' localized by language and icons picked from three sizes. The host pushes an ItemsEditorStates
' object through DoStates, which enables the buttons. The same states gate DoEditAction. Clicks
' are mapped to an EditItemsActions value and re-checked against those states before
' ItemsBarEditAction is raised, so listeners only see permitted actions.
Imports cc.World

Namespace Bars
Public Class ItemsBar
    Inherits System.Windows.Forms.ToolStrip

    Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent so the buttons exist before the property setters touch
        ' them.
        Initialize()
    End Sub

    Private Initialized As Boolean
    Private Sub Initialize()
        ' Setting ImageSize sets Initialized, so if ImageSize was already assigned during
        ' InitializeComponent these defaults are skipped.
        If Not Initialized Then
            ImageSize = Bars.BarImageSizes.i24
            ShowText = True
        End If
    End Sub

    Private mLanguage As LanguageIds
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Category("Advanced")> _
    Public Property Language As LanguageIds
        Get
            ' Zero means no language was chosen, so the getter falls back to
            ' Application.LanguageId and keeps it. Only the setter changes button captions.
            If mLanguage = 0 Then
                mLanguage = Application.LanguageId
            End If
            Return mLanguage
        End Get
        Set(value As LanguageIds)
            mLanguage = value
            Select Case value
                Case LanguageIds.German
                    bNew.Text = "Neu"
                    bEdit.Text = "Bearbeiten"
                    bDel.Text = "Löschen"
                    bCopy.Text = "Kopieren"
                    bPaste.Text = "Einfügen"
                Case LanguageIds.Italian
                    bNew.Text = "Nuovo"
                    bEdit.Text = "Elabora"
                    bDel.Text = "Rimuovi"
                    bCopy.Text = "Copia"
                    bPaste.Text = "Incolla"
                ' Any language other than German or Italian gets English captions.
                Case Else
                    bNew.Text = "New"
                    bEdit.Text = "Edit"
                    bDel.Text = "Delete"
                    bCopy.Text = "Copy"
                    bPaste.Text = "Paste"
            End Select
        End Set
    End Property

    Private mStates As ItemsEditorStates
    Public Sub DoStates(States As ItemsEditorStates)
        mStates = States
        bNew.Enabled = States.CanAdd
        bEdit.Enabled = States.CanEdit
        bDel.Enabled = States.CanDelete
        bCopy.Enabled = States.CanCopy
        ' Paste follows CanAdd, not CanCopy, because pasting creates a new item.
        bPaste.Enabled = States.CanAdd
    End Sub

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    <ComponentModel.Browsable(False)>
    Public ReadOnly Property States As ItemsEditorStates
        Get
            Return mStates
        End Get
    End Property

    Private mShowText As Boolean = True
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Category("Advanced")> _
    Public Property ShowText As Boolean
        Get
            Return mShowText
        End Get
        Set(value As Boolean)
            mShowText = value
            ' Only ToolStripButton items change display style. Separators and other items are
            ' skipped, and only items present at the time of the call are affected.
            For Each X As ToolStripItem In Me.Items
                If TypeOf X Is System.Windows.Forms.ToolStripButton Then
                    If value Then
                        X.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    Else
                        X.DisplayStyle = ToolStripItemDisplayStyle.Image
                    End If
                End If
            Next
        End Set
    End Property

    Private mImageSize As BarImageSizes = BarImageSizes.i24
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Category("Advanced")> _
    Public Shadows Property ImageSize As BarImageSizes
        Get
            Return mImageSize
        End Get
        Set(value As BarImageSizes)
            mImageSize = value
            Select Case value
                Case Bars.BarImageSizes.i16
                    ImageScalingSize = New System.Drawing.Size(16, 16)
                    bNew.Image = My.Resources.add16
                    bEdit.Image = My.Resources.Edit16
                    bDel.Image = My.Resources.delete16
                    bCopy.Image = My.Resources.copy16
                    bPaste.Image = My.Resources.paste16
                Case Bars.BarImageSizes.i32
                    ImageScalingSize = New System.Drawing.Size(32, 32)
                    bNew.Image = My.Resources.add32
                    bEdit.Image = My.Resources.edit32
                    bDel.Image = My.Resources.delete32
                    bCopy.Image = My.Resources.copy32
                    bPaste.Image = My.Resources.paste32
                ' Covers i24 and any unlisted value, giving 24×24 icons.
                Case Else
                    ImageScalingSize = New System.Drawing.Size(24, 24)
                    bNew.Image = My.Resources.Add24
                    bEdit.Image = My.Resources.Edit24
                    bDel.Image = My.Resources.Delete24
                    bCopy.Image = My.Resources.copy24
                    bPaste.Image = My.Resources.paste24
            End Select
            ' Marks the bar as configured so Initialize will not override this size.
            Initialized = True
        End Set
    End Property

    Private mAllowCopy As Boolean
    <ComponentModel.Browsable(True)> _
    <ComponentModel.Category("Advanced")> _
    Public Property AllowCopy As Boolean
        Get
            Return mAllowCopy
        End Get
        Set(value As Boolean)
            mAllowCopy = value
            ' The separator is hidden together with Copy and Paste, so no stray divider is left.
            ToolStripSeparator1.Visible = value
            bCopy.Visible = value
            bPaste.Visible = value
        End Set
    End Property

    Protected Overrides Sub OnItemClicked(e As ToolStripItemClickedEventArgs)
        ' The base call comes first, so ItemClicked handlers run before the edit action is
        ' dispatched.
        MyBase.OnItemClicked(e)
        ' Dispatch uses the item's Name, so renaming a button stops its action without any error.
        Select Case e.ClickedItem.Name
            Case "bNew"
                DoEditAction(EditItemsActions.Add)
            Case "bEdit"
                DoEditAction(EditItemsActions.Edit)
            Case "bDel"
                DoEditAction(EditItemsActions.Delete)
            Case "bCopy"
                DoEditAction(EditItemsActions.Copy)
            Case "bPaste"
                DoEditAction(EditItemsActions.Paste)
        End Select
    End Sub

    ''' <summary>
    ''' Public so callers other than the buttons, such as keyboard handlers, go through the same
    ''' state checks. For example, with CanDelete False a Delete request returns without raising the
    ''' event.
    ''' </summary>
    Public Sub DoEditAction(Action As EditItemsActions)
        Select Case Action
            Case EditItemsActions.Add
                If Not States.CanAdd Then Exit Sub
            Case EditItemsActions.Edit
                If States.CanEdit = False Then Exit Sub
            Case EditItemsActions.Delete
                If States.CanDelete = False Then Exit Sub
            Case EditItemsActions.Copy
                If States.CanCopy = False Then Exit Sub
            Case EditItemsActions.Paste
                If States.CanAdd = False Then Exit Sub
        End Select
        RaiseEvent ItemsBarEditAction(Me, New ItemsEditorActionEventArgs(Action))
    End Sub

    Public Event ItemsBarEditAction(sender As Object, e As ItemsEditorActionEventArgs)

End Class
End Namespace
