''' <summary>
''' A dialog that shows one object in a property grid and tracks whether the user edited it. Callers
''' run Fill before showing the form, which sets the caption, the close button's text and the
''' selected object, and clears the changed flag. Grid edits set that flag and are re-raised as the
''' form's own events, as are selection changes. The button always closes with DialogResult.Cancel,
''' whether or not anything was edited, so callers read Changed instead.
''' </summary>
Public Class PropertyGridForm
    Private mChanged As Boolean
    ''' <summary>
    ''' The layout store of the form; the application's one unless set before Fill.
    ''' </summary>
    Private LayoutMaster As ILayoutMaster

    Public Sub Fill(ByVal SelectedObject As Object)
        ' Uses the grid's localized default caption as the window title.
        Fill(PropertyGrid1.DefaultText, SelectedObject)
    End Sub

    Public Sub Fill(ByVal Text As String, ByVal SelectedObject As Object)
        If LayoutMaster Is Nothing Then LayoutMaster = CType(cc.My.LayoutMaster, ILayoutMaster)

        MyBase.Text = Text

        Me.Cancel_Button.Text = [To].Language("Schließen", "Chiudi", "Close")

        PropertyGrid1.SelectedObject = SelectedObject
        ' Cleared last, after the new object is assigned, so each Fill on a reused form starts out
        ' unchanged.
        mChanged = False
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub PropertyGridForm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Leaves a fixed 30-pixel strip under the grid; for example, a client height of 400 gives
        ' a grid 370 high.
        PropertyGrid1.Height = MyBase.ClientSize.Height - 30
    End Sub

    Public ReadOnly Property Changed() As Boolean
        Get
            Return mChanged
        End Get
    End Property

    Public ReadOnly Property PropertyGrid() As Control.PropertyGrid
        Get
            Return PropertyGrid1
        End Get
    End Property

    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        ' Set before raising, so handlers already see Changed as True.
        mChanged = True
        RaiseEvent PropertyGridPropertyValueChanged(Me, e)
    End Sub
    Private Sub PropertyGrid1_SelectedGridItemChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles PropertyGrid1.SelectedGridItemChanged
        RaiseEvent PropertyGridSelectedGridItemChanged(Me, e)
    End Sub
    Public Event PropertyGridPropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)
    Public Event PropertyGridSelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs)
End Class
