' A user control that lists the child boxes of a directory DataBox by their "SourceDir" value and
' lets the user add, edit or delete them through an AddFolder dialog. Fill has to run first: it
' stores the SchedulingMaster and the box, sets the captions, builds the list and sizes it. Each
' add, edit or delete that goes through rebuilds the list from the box and raises Changed for the
' host. Each list item carries its child box's name, so the item can be traced back to its box.
Imports cc.NorlaRix
Imports cc.NorlaRix.Data
Imports cc.NorlaRix.Text.Texts

Namespace cc.NorlaRix.Scheduler
Friend Class DirEditor
    Dim Master As SchedulingMaster
    Dim Box As DataBox


    ''' <summary>
    ''' Keeps both references for the click handlers and list rebuilds, so this must be called
    ''' before any button or list event can work.
    ''' </summary>
    Public Function Fill(ByVal Master As SchedulingMaster, ByVal DirBox As DataBox) As System.Windows.Forms.DialogResult
        Me.Master = Master
        Me.Box = DirBox
        FillTexts()
        Fill()
    End Function


    Dim mTexts As Languages
    Private Function Texts() As Languages
        ' The "Task" language section is looked up once and cached for later calls.
        If mTexts Is Nothing Then mTexts = SchedulingMaster.Texts.Language("Task")
        Return mTexts
    End Function

    Private Sub FillTexts()
        With Texts()
            Label14.Text = .Get("Dirs")
            Button3.Text = .Get("Add")
            Button4.Text = .Get("Edit")
            Button5.Text = .Get("Delete")
        End With
    End Sub

    Private Sub Fill()
        FillDirs()
        doAnchor()
    End Sub

    Friend Sub Save()

    End Sub

    Private Sub FillDirs()
        ' The selection is remembered before the list is cleared so it survives the rebuild. If
        ' the old index is now past the end, the last item is selected; for example, index 3 after
        ' a delete that leaves three items selects index 2. With no prior selection the first item
        ' is selected.
        Dim sourcedirIndex As Integer = -1
        If ListView1.SelectedIndices.Count Then
            sourcedirIndex = ListView1.SelectedIndices(0)
        End If
        ListView1.Items.Clear()
        For Each Dir As DataBox In Box.Boxes
            Dim lvi As ListViewItem
            lvi = New ListViewItem(Dir.Value("SourceDir"))
            lvi.ToolTipText = lvi.Text
            ' ActiveBox finds the box again by this name.
            lvi.Tag = Dir.Name
            ListView1.Items.Add(lvi)
        Next
        If ListView1.Items.Count Then
            If sourcedirIndex >= 0 Then
                If sourcedirIndex < ListView1.Items.Count Then
                    ListView1.Items(sourcedirIndex).Selected = True
                Else
                    ListView1.Items(ListView1.Items.Count - 1).Selected = True
                End If
            Else
                ListView1.Items(0).Selected = True
            End If
        End If

        EnableButtons()
    End Sub

    Dim mLocked As Boolean
    Friend Property Locked() As Boolean
        Get
            Return mLocked
        End Get
        Set(ByVal value As Boolean)
            mLocked = value
            EnableButtons()
        End Set
    End Property

    Private Sub EnableButtons()
        ' Only Add depends on Locked. Edit and Delete follow the selection alone.
        Button3.Enabled = Not Locked
        Button4.Enabled = ListView1.SelectedIndices.Count > 0
        Button5.Enabled = ListView1.SelectedIndices.Count > 0
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim DirForm As New AddFolder
        DirForm.StartPosition = FormStartPosition.Manual
        DirForm.Top = ParentForm.Top + 16
        DirForm.Left = ParentForm.Left + 16
        ' The child box is created with a new id before the dialog opens. If the dialog does not
        ' return OK, the box is removed so a cancelled add leaves nothing behind.
        Dim Dir As DataBox = Box.Box([Get].NewId)
        If DirForm.Fill(Master, Dir) = Windows.Forms.DialogResult.OK Then
            FillDirs()
            ' After the rebuild, the last list item is selected.
            ListView1.Items(ListView1.Items.Count - 1).Selected = True
            RaiseEvent Changed(Me, New System.EventArgs)
        Else
            Box.Boxes.Remove(Dir)
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Dir As DataBox = ActiveBox()
        If Not Dir Is Nothing Then
            Dim oForm As New AddFolder
            oForm.StartPosition = FormStartPosition.Manual
            oForm.Top = ParentForm.Top + 16
            oForm.Left = ParentForm.Left + 16
            If oForm.Fill(Master, Dir) = Windows.Forms.DialogResult.OK Then
                FillDirs()
                RaiseEvent Changed(Me, New System.EventArgs)
            End If
        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Dir As DataBox = ActiveBox()
        If Not Dir Is Nothing Then
            Box.Boxes.Remove(Dir)
            FillDirs()
            RaiseEvent Changed(Me, New System.EventArgs)
        End If
    End Sub
    Private Function ActiveBox() As DataBox
        If ListView1.SelectedIndices.Count Then
            ' Uses the name stored in the Tag of the first selected item to fetch the child box.
            Return Box.Box(ListView1.SelectedItems(0).Tag)
        Else
            Return Nothing
        End If
    End Function
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Button4_Click(Me, e)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' The count is converted to Boolean, so zero disables and any other value enables. Locked
        ' is not checked here.
        Button4.Enabled = ListView1.SelectedIndices.Count
        Button5.Enabled = ListView1.SelectedIndices.Count
    End Sub

    Friend ReadOnly Property IsFilled() As Boolean
        Get
            Return ListView1.Items.Count > 0
        End Get
    End Property

    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub DirEditor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        doAnchor()
    End Sub
    Friend Sub doAnchor()
        ' Stretches the list so its right edge meets Panel1's left edge. It runs on every resize
        ' and after each Fill.
        ListView1.Width = Panel1.Left - ListView1.Left
    End Sub
End Class
End Namespace
