' Wraps a MetroGrid in a user control with a toolbar of Enter, New, Edit, Delete and Close
' buttons, and lets it serve as a selector or on-screen keyboard through IMetroSelectorControl.
' Fill(Args) first runs the plain Fill, which localizes tooltips and loads the grid, then takes
' its settings from the MetroKeyboardArgs and registers itself as the args' keyboard. Grid events
' are raised again with this control as sender, and each row selection sets Edit and Delete
' enabled only while a row is selected. New, Edit and Delete each raise a cancellable Before event
' and, unless it is cancelled, an After event, while IsDoNotHide keeps the control visible for the
' whole operation.
Imports System.ComponentModel
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar

Namespace cc.NorlaRix.Control.Metro
Public Class MetroGridEditor
    Inherits System.Windows.Forms.UserControl
    Implements IMetroSelectorControl
    ''' <summary>
    ''' Set only by Fill(Args); while it is Nothing, Close just hides the control without moving
    ''' focus.
    ''' </summary>
    Protected KeyboardArgs As MetroKeyboardArgs
    ''' <summary>
    ''' Holds the table last passed to SetData; Clear resets it to Nothing.
    ''' </summary>
    Private DataTable As DataTable
    Private mIsEditable As Boolean
    Private mIsEnterKey As Boolean
    Private mBackgroundColor As Color
    Private mAlternatingRowColor As Color
    ''' <summary>
    ''' Starts True without running the setter, so Bar1 keeps its designer visibility until
    ''' IsShowToolbar is assigned, as Fill(Args) does.
    ''' </summary>
    Private mIsShowToolbar As Boolean = True
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Desginer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    Public Sub Fill()
        bUp.Visible = False
        ' [To].Language gets the German, Italian and English texts in that order; bNew gets the
        ' same text as both its caption and its tooltip.
        bBegin.Tooltip = [To].Language("zum Anfang", "all'inizio", "to the top")
        bLeft.Tooltip = [To].Language("nach links", "a sinistra", "to the left")
        bRight.Tooltip = [To].Language("nach rechts", "a destra", "to the right")
        bEnd.Tooltip = [To].Language("zum Ende", "alla fine", "to the end")
        bEnter.Tooltip = [To].Language("Eingabe", "Invio", "Enter")
        bNew.Tooltip = [To].Language("Neuer Eintrag", "Nuova voce", "New entry")
        bNew.Text = [To].Language("Neuer Eintrag", "Nuova voce", "New entry")
        bEdit.Tooltip = [To].Language("Ausgewählten Eintrag bearbeiten", "Elabora elemento selezionato", "Edit the selected Entry")
        bDelete.Tooltip = [To].Language("Ausgewählten Eintrag löschen", "Cancella elemento selezionato", "Delete the selected Entry")
        bClose.Tooltip = [To].Language("Seite schließen", "Chiudi la pagina", "Close the panel")

        ' All navigation buttons stay hidden after Fill, whatever the designer set.
        bUp.Visible = False
        bBegin.Visible = False
        bLeft.Visible = False
        bRight.Visible = False
        bEnd.Visible = False
        ' Uses IsEnterKey as it stands now; Fill(Args) calls this before copying Args.IsEnterKey,
        ' and the IsEnterKey setter then updates bEnter again.
        bEnter.Visible = Me.IsEnterKey
        MetroGrid1.Fill()
        ' Edit and Delete are enabled from the selection as it is now; AfterSelectRow follows each later choice.
        EnableButtons()
    End Sub

    Public Sub Fill(ByVal Args As MetroKeyboardArgs) Implements IMetroSelectorControl.Fill
        Fill()
        Me.KeyboardArgs = Args
        ' Registers this control as the keyboard of the args, so the caller can reach it through
        ' them.
        Args.Keyboard = Me
        ' Starts hidden unless the args ask to keep it shown; IsDoNotHide is False outside DoNew,
        ' DoEdit and DoDelete, so the VisibleChanged handler does not undo this.
        If Not Args.IsDoNotHideKeyboard Then Me.Visible = False
        Me.IsShowToolbar = Args.IsToolbarVisible
        ' ToolbarContainer is always hidden in this mode, whatever IsShowToolbar says, because
        ' that property only governs Bar1.
        Me.ToolbarContainer.Visible = False
        bEnter.ItemAlignment = eItemAlignment.Center

        ' An editable grid needs New, Edit and Delete to be reachable, so when the args ask for no
        ' toolbar the bar is still shown, but without navigation and Close. Example: IsEditable
        ' True with IsToolbarVisible False ends with IsShowToolbar True and only the edit buttons,
        ' plus Enter if enabled, visible.
        If Me.IsEditable AndAlso Not Me.IsShowToolbar Then
            bUp.Visible = False
            bBegin.Visible = False
            bLeft.Visible = False
            bRight.Visible = False
            bEnd.Visible = False
            bClose.Visible = False
            Me.IsShowToolbar = True
        End If
        Me.IsEnterKey = Args.IsEnterKey
        Me.TextBox = Args.TextBox
    End Sub

    Private WithEvents TextBox As TextBox

    Public Sub Clear()
        Me.DataTable = Nothing
        MetroGrid1.Clear()
    End Sub

    Public Sub SetData(ByVal DataTable As DataTable)
        Me.DataTable = DataTable
        MetroGrid1.SetData(DataTable)
    End Sub

    Public Sub Quit()
        MetroGrid1.Quit()
        ' Disposes the whole control after the grid has quit, so the instance must not be used
        ' afterwards.
        MyBase.Dispose()
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property SelectedValue() As Object Implements IMetroSelectorControl.SelectedValue
        Get
            ' Reads back the row name whatever type was used to set the selection.
            Return Me.MetroGrid.SelectedRowName
        End Get
        Set(ByVal value As Object)
            ' Picks the grid selector by runtime type: a String selects by name, a DataRow by row,
            ' an Integer by index. Any other value, including Nothing or a Long, is ignored and
            ' leaves the selection as it was.
            If TypeOf value Is String Then
                Me.MetroGrid.SelectedRowName = value.ToString
            ElseIf TypeOf value Is DataRow Then
                Me.MetroGrid.SelectedDataRow = CType(value, DataRow)
            ElseIf TypeOf value Is Integer Then
                Me.MetroGrid.SelectedRowIndex = CInt(value)
            End If
        End Set
    End Property

    Public ReadOnly Property HasSelectedRow() As Boolean
        Get
            Return MetroGrid1.HasSelectedRow
        End Get
    End Property

    Public Property SelectedRowIndex() As Integer
        Get
            Return MetroGrid1.SelectedRowIndex
        End Get
        Set(ByVal value As Integer)
            MetroGrid1.SelectedRowIndex = value
        End Set
    End Property

    Public Property SelectedRowName() As String
        Get
            Return MetroGrid1.SelectedRowName
        End Get
        Set(ByVal value As String)
            MetroGrid1.SelectedRowName = value
        End Set
    End Property

    Public Property SelectedDataRow() As DataRow
        Get
            Return MetroGrid1.SelectedDataRow
        End Get
        Set(ByVal value As DataRow)
            MetroGrid1.SelectedDataRow = value
        End Set
    End Property

    Public ReadOnly Property MetroGrid() As MetroGrid
        Get
            Return MetroGrid1
        End Get
    End Property

    <Category("Advanced"), _
     Browsable(True)> _
    Public Property IsEditable() As Boolean
        Get
            Return mIsEditable
        End Get
        Set(ByVal value As Boolean)
            ' Only toggles the visibility of the edit buttons; their Enabled state is left to
            ' EnableButtons, which runs on Fill, on each selection change and after a delete.
            mIsEditable = value
            bNew.Visible = value
            bEdit.Visible = value
            bDelete.Visible = value
        End Set
    End Property

    <Category("Advanced"), _
     Browsable(True)> _
    Public Property IsEnterKey() As Boolean
        Get
            Return mIsEnterKey
        End Get
        Set(ByVal value As Boolean)
            mIsEnterKey = value
            bEnter.Visible = value
        End Set
    End Property

    <Category("Advanced"), _
     Browsable(True)> _
    Public Property BackgroundColor() As Color
        Get
            Return mBackgroundColor
        End Get
        Set(ByVal value As Color)
            mBackgroundColor = value
            ' Color.Empty is stored and returned by the getter but not passed to the grid, so the
            ' grid keeps its previous background.
            If Not value.Equals(Color.Empty) Then
                MetroGrid1.BackgroundColor = value
            End If
        End Set
    End Property

    <Category("Advanced"), _
     Browsable(True)> _
    Public Property AlternatingRowColor() As Color
        Get
            Return mAlternatingRowColor
        End Get
        Set(ByVal value As Color)
            mAlternatingRowColor = value
            ' Unlike BackgroundColor, every value, Color.Empty included, is passed straight to the
            ' grid.
            MetroGrid1.AlternatingRowColor = value
        End Set
    End Property

    <Category("Advanced"), _
     Browsable(True)> _
    Public Property IsShowToolbar() As Boolean
        Get
            Return mIsShowToolbar
        End Get
        Set(ByVal value As Boolean)
            mIsShowToolbar = value
            Bar1.Visible = value
        End Set
    End Property

    Public ReadOnly Property Toobar() As DevComponents.DotNetBar.Bar
        Get
            Return Bar1
        End Get
    End Property
    Private Sub MetroGrid1_AfterDoubleClick(ByVal sender As Object, ByVal e As MetroGridRowEventArgs) Handles MetroGrid1.AfterDoubleClick
        ' A double-click edits only when editing is on and bEdit is enabled, which EnableButtons
        ' ties to having a selected row.
        If Me.IsEditable AndAlso bEdit.Enabled Then DoEdit()
    End Sub

    Private Sub MetroGrid1_BeforeAddRow(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Metro.MetroGridRowBeforeEventArgs) Handles MetroGrid1.BeforeAddRow
        ' The forwarding handlers raise the grid's events again with this control as sender and
        ' pass the grid's args on unchanged.
        RaiseEvent BeforeAddRow(Me, e)
    End Sub

    Private Sub MetroGrid1_AfterAddRow(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Metro.MetroGridRowEventArgs) Handles MetroGrid1.AfterAddRow
        RaiseEvent AfterAddRow(Me, e)
    End Sub

    Private Sub MetroGrid1_BeforeSelectRow(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Metro.MetroGridRowBeforeEventArgs) Handles MetroGrid1.BeforeSelectRow
        RaiseEvent BeforeSelectRow(Me, e)
    End Sub

    Private Sub MetroGrid1_AfterSelectRow(ByVal sender As Object, ByVal e As cc.NorlaRix.Control.Metro.MetroGridRowEventArgs) Handles MetroGrid1.AfterSelectRow
        ' Buttons are updated before the event is raised, so host handlers already see Edit and
        ' Delete matching the new selection.
        EnableButtons()
        RaiseEvent AfterSelectRow(Me, e)
    End Sub

    Public Event BeforeAddRow(ByVal sender As Object, ByVal e As MetroGridRowBeforeEventArgs)
    Public Event AfterAddRow(ByVal sender As Object, ByVal e As MetroGridRowEventArgs)
    Public Event BeforeSelectRow(ByVal sender As Object, ByVal e As MetroGridRowBeforeEventArgs)
    Public Event AfterSelectRow(ByVal sender As Object, ByVal e As MetroGridRowEventArgs)
    ''' <summary>
    ''' True only while DoNew, DoEdit or DoDelete run; the VisibleChanged handler uses it to undo
    ''' any hiding during that time.
    ''' </summary>
    Friend IsDoNotHide As Boolean

    Private Sub EnableButtons()
        ' When not editable the buttons are hidden, and their Enabled state is left as it was.
        If Me.IsEditable Then
            bEdit.Enabled = MetroGrid1.HasSelectedRow
            bDelete.Enabled = MetroGrid1.HasSelectedRow
        End If
    End Sub

    Private Sub bUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bUp.Click

    End Sub

    Private Sub bBegin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bBegin.Click

    End Sub

    Private Sub bLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bLeft.Click

    End Sub

    Private Sub bRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bRight.Click

    End Sub

    Private Sub bEnd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bEnd.Click

    End Sub

    Private Sub bEnter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bEnter.Click
        ' The Enter button does nothing itself beyond raising AfterEnterClick with its click args.
        RaiseEvent AfterEnterClick(Me, e)
    End Sub

    Public ReadOnly Property EnterButton() As ButtonItem
        Get
            Return Me.bEnter
        End Get
    End Property
    Private Sub bNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bNew.Click
        DoNew()
    End Sub

    Private Sub bEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bEdit.Click
        DoEdit()
    End Sub

    Private Sub bDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bDelete.Click
        DoDelete()
    End Sub

    Public Sub DoNew()
        ' Set before the Before step, so if a handler hides the control, VisibleChanged shows it
        ' again.
        IsDoNotHide = True
        Dim b As New BeforeEventArgs
        DoBeforeNewItem(b)
        ' Handler exceptions are caught inside the Do methods, so an exception does not cancel:
        ' the After step runs unless Cancel was set, and IsDoNotHide is still reset.
        If Not b.Cancel Then DoAfterNewItem(b)
        IsDoNotHide = False
    End Sub

    Public Sub DoEdit()
        IsDoNotHide = True
        ' The args carry the grid's current index and row; DoEdit can also be called directly
        ' without a selection, and then they hold whatever the grid reports for none.
        Dim b As New MetroGridRowBeforeEventArgs(Me.MetroGrid1.SelectedRowIndex, Me.MetroGrid1.SelectedDataRow)
        DoBeforeEditItem(b)
        ' The args built for the Before step are handed on to the After step, so After handlers
        ' get the row and index that Before handlers saw.
        If Not b.Cancel Then DoAfterEditItem(b)
        IsDoNotHide = False
    End Sub

    Public Sub DoDelete()
        IsDoNotHide = True
        Dim b As New MetroGridRowBeforeEventArgs(Me.MetroGrid1.SelectedRowIndex, Me.MetroGrid1.SelectedDataRow)
        DoBeforeDeleteItem(b)
        If Not b.Cancel Then DoAfterDeleteItem(b)
        ' The host may have taken the row away, maybe the last one.
        EnableButtons()
        IsDoNotHide = False
    End Sub

    Private Sub bClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bClose.Click
        ' Focus goes back to the control recorded in the keyboard args before the editor hides.
        If Me.KeyboardArgs IsNot Nothing Then Me.KeyboardArgs.Control.Focus()
        Me.Visible = False
    End Sub

    Public Event AfterEnterClick(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Sub DoBeforeNewItem(ByVal e As BeforeEventArgs)
        ' An exception from a BeforeNewItem handler is reported through [Do].Msg with this
        ' method's name and not rethrown, so the caller carries on normally.
        Try
            RaiseEvent BeforeNewItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeNewItem", ex)
        End Try
    End Sub

    Public Sub DoAfterNewItem(ByVal e As EventArgs)
        Try
            RaiseEvent AfterNewItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterNewItem", ex)
        End Try
    End Sub

    Public Event BeforeNewItem(ByVal sender As Object, ByVal e As BeforeEventArgs)
    Public Event AfterNewItem(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub DoBeforeEditItem(ByVal e As cc.NorlaRix.Control.Metro.MetroGridRowBeforeEventArgs)
        ' Same catch-and-report pattern as DoBeforeNewItem, labelled with this method's name.
        Try : RaiseEvent BeforeEditItem(Me, e)
        Catch ex As Exception : [Do].Msg("DoBeforeEditItem", ex)
        End Try
    End Sub

    Public Sub DoAfterEditItem(ByVal e As MetroGridRowEventArgs)
        Try
            RaiseEvent AfterEditItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterEditItem", ex)
        End Try
    End Sub

    Public Event BeforeEditItem(ByVal sender As Object, ByVal e As MetroGridRowBeforeEventArgs)
    Public Event AfterEditItem(ByVal sender As Object, ByVal e As MetroGridRowEventArgs)

    Public Sub DoBeforeDeleteItem(ByVal e As cc.NorlaRix.Control.Metro.MetroGridRowBeforeEventArgs)
        Try
            RaiseEvent BeforeDeleteItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeDeleteItem", ex)
        End Try
    End Sub

    Public Sub DoAfterDeleteItem(ByVal e As MetroGridRowEventArgs)
        Try
            RaiseEvent AfterDeleteItem(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterDeleteItem", ex)
        End Try
    End Sub

    Public Event BeforeDeleteItem(ByVal sender As Object, ByVal e As MetroGridRowBeforeEventArgs)
    Public Event AfterDeleteItem(ByVal sender As Object, ByVal e As MetroGridRowEventArgs)

    Public ReadOnly Property Control() As System.Windows.Forms.Control Implements IMetroSelectorControl.Control
        Get
            Return Me
        End Get
    End Property

    Private TileColor As eMetroTileColor
    Public Sub SetBaseColor(ByVal Color As Color) Implements IMetroSelectorControl.SetBaseColor
        ' Only the tile color mapped from the given color is stored; the grid and buttons are not
        ' recoloured here.
        TileColor = MetroTileColors.GetTileColorOf(Color)
    End Sub

    Private Sub MetroGridEditor_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Hiding is undone while IsDoNotHide is set. Assigning True raises this handler once more,
        ' where assigning True again changes nothing, so the recursion stops.
        If Me.IsDoNotHide Then Me.Visible = True
    End Sub

    Private Sub MetroGrid1_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MetroGrid1.CellContentClick

    End Sub

    Private Sub MetroGrid1_ColumnSortModeChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles MetroGrid1.ColumnSortModeChanged

    End Sub

    Private Sub MetroGrid1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles MetroGrid1.ColumnHeaderMouseClick

    End Sub

    Private Sub MetroGrid1_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles MetroGrid1.SortCompare

    End Sub

    Private Sub MetroGrid1_Sorted(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetroGrid1.Sorted
        ' Wraps the column the grid is now sorted by in new column args for AfterColumnSort.
        RaiseEvent AfterColumnSort(Me, New DataGridViewColumnEventArgs(MetroGrid1.SortedColumn))
    End Sub

    Public Event AfterColumnSort(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs)
End Class
End Namespace
