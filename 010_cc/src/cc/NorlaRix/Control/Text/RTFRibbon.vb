' Provides a rich-text editing ribbon that turns clicks on its buttons, color pickers and font
' combos into command ids and reports each one through a cancellable BeforeCommand followed by
' AfterCommand. Fill has to run first: it hooks the font-size combo's inner editor so its key
' events reach this class, and it seeds font name, size and colors from DefaultSettings, so
' DefaultSettings must be assigned before Fill is called. The host mirrors editor state onto
' individual ribbon items through the many Enabled and Checked properties. FontName and FontSize
' keep cached values alongside the combo text, and AfterFontSize compares typed text against that
' cache to decide whether a new size is reported.
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports DevComponents.DotNetBar.Controls

Namespace cc.NorlaRix.Control.Text
Public Class RTFRibbon
    Implements IRichTextMenu

    ''' <summary>
    ''' Reads DefaultSettings with no null check, so calling this before DefaultSettings is set
    ''' fails. The font name is applied only when non-empty and the size only when above zero;
    ''' otherwise the combos keep their state, or the getters' defaults apply later. The two colors
    ''' are copied in every case.
    ''' </summary>
    Public Sub Fill() Implements IRichTextMenu.Fill
        ' Storing the inner ComboBoxEx in the WithEvents field is what connects
        ' FontSizeEx_KeyDown. Until this runs, pressing Enter in the size box commits nothing;
        ' only LostFocus does.
        Me.FontSizeEx = comboFontSize.ComboBoxEx

        ' A Nothing or empty name does not compare greater than "", so only a real font name
        ' overrides the combo.
        If Me.DefaultSettings.FontName > "" Then
            Me.FontName = Me.DefaultSettings.FontName
        End If
        If Me.DefaultSettings.FontSize > 0 Then
            Me.FontSize = Me.DefaultSettings.FontSize
        End If

        buttonTextColor.SelectedColor = Me.DefaultSettings.TextColor
        buttonBackColor.SelectedColor = Me.DefaultSettings.TextBackColor

    End Sub

    ''' <summary>
    ''' Shared handler for all six ribbon bars. d starts as the clicked item and ends up as
    ''' args.Data. Depending on the case it stays the item, is cleared to Nothing, or is replaced by
    ''' a color, a font name or a parsed size.
    ''' </summary>
    Private Sub RibbonBar_ItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ribbonBar2.ItemClick, ribbonBar1.ItemClick, ribbonBar4.ItemClick, ribbonBar3.ItemClick, RibbonBar0.ItemClick, RibbonBar5.ItemClick
        Dim btn As BaseItem = CType(sender, BaseItem)
        Dim d As Object = sender
        Dim name = btn.Name


        ' Color entries inside a picker have no name of their own. The name is fetched by late
        ' binding from two levels up, so that the picker's button name picks the case below.
        If name = "" Then
            'it could be color item, check parent item
            If TypeOf sender Is ColorItem Then
                name = sender.parent.parent.name
            End If
        End If

        ' A name that matches no case leaves id at the enum's default value, and both events are
        ' still raised with the sender as Data.
        Dim id As CommandIds
        Select Case name
            Case "buttonNew" : id = CommandIds.CmdNew
            Case "buttonOpen" : id = CommandIds.CmdOpen
            Case "buttonSave" : id = CommandIds.CmdSave
            Case "buttonSaveAs" : id = CommandIds.CmdSaveAs
            Case "buttonUndo" : id = CommandIds.CmdUndo
            Case "buttonRedo" : id = CommandIds.CmdRedo
            Case "buttonCopy" : id = CommandIds.CmdCopy
            Case "buttonCut" : id = CommandIds.CmdCut
            Case "buttonPaste" : id = CommandIds.CmdPaste
            Case "buttonDelete" : id = CommandIds.CmdDelete
            Case "buttonSelectAll" : id = CommandIds.CmdSelectAll
            ' Find, find-next, replace, preview, print and page setup carry no payload, so Data
            ' reaches handlers as Nothing instead of the ribbon item.
            Case "buttonFind" : d = Nothing : id = CommandIds.CmdFind
            Case "buttonFindNext" : d = Nothing : id = CommandIds.CmdFindNext
            Case "buttonReplace" : d = Nothing : id = CommandIds.CmdReplace
            Case "buttonPreview" : d = Nothing : id = CommandIds.CmdPreview
            Case "buttonPrint" : d = Nothing : id = CommandIds.CmdPrint
            Case "buttonPageSetup" : d = Nothing : id = CommandIds.CmdPageSetup
            Case "buttonFontBold" : id = CommandIds.CmdFontBold
            Case "buttonFontItalic" : id = CommandIds.CmdFontItalic
            Case "buttonFontUnderline" : id = CommandIds.CmdFontUnderline
            Case "buttonFontStrike" : id = CommandIds.CmdFontStrikethrough
            Case "buttonAlignLeft" : id = CommandIds.CmdParagraphAlignLeft
            Case "buttonAlignCenter" : id = CommandIds.CmdParagraphAlignCenter
            Case "buttonAlignRight" : id = CommandIds.CmdParagraphAlignRight
            Case "buttonAlignJustify" : id = CommandIds.CmdParagraphAlignJustify
            ' If the picker has no color selected, d stays the sender item, so handlers must check
            ' the type of Data before using it as a Color. The back-color case below works the
            ' same way.
            Case "buttonTextColor" : id = CommandIds.CmdTextColor : If Not buttonTextColor.SelectedColor.IsEmpty Then d = buttonTextColor.SelectedColor
            Case "buttonBackColor" : id = CommandIds.CmdTextBackColor : If Not buttonBackColor.SelectedColor.IsEmpty Then d = buttonBackColor.SelectedColor
            Case "comboFont" : id = CommandIds.CmdFontName
                ' The selected entry's ToString becomes Data. With no selection, Data stays the
                ' combo item itself.
                Dim combo As DevComponents.DotNetBar.ComboBoxItem = CType(sender, DevComponents.DotNetBar.ComboBoxItem)
                If combo.SelectedItem IsNot Nothing Then d = combo.SelectedItem.ToString

            Case "comboFontSize" : id = CommandIds.CmdFontSize
                ' Reads the editor text rather than the list selection, because sizes can be
                ' typed. For example, "12.5" is copied back to the item and sent as 12.5F, while
                ' "abc" fails IsNumeric and leaves the sender as Data. IsNumeric and CSng both
                ' parse with the current culture.
                Dim s = comboFontSize.ComboBoxEx.Text
                If IsNumeric(s) Then
                    comboFontSize.Text = s
                    d = CSng(s)
                End If
            Case "buttonBullets" : id = CommandIds.CmdParagraphBullets
            Case "buttonBulletsNum" : id = CommandIds.CmdParagraphBulletsNumeric
            Case "buttonBulletsIndIn" : id = CommandIds.CmdParagraphBulletsIndIn
            Case "buttonBulletsIndOut" : id = CommandIds.CmdParagraphBulletsIndOut

        End Select

        ' Data is set after construction. Both events are raised synchronously on this thread. A
        ' BeforeCommand handler that sets Cancel suppresses AfterCommand for this click only.
        Dim args As RichTextMenuBeforeEventArgs = New RichTextMenuBeforeEventArgs(id, sender)
        args.Data = d
        RaiseEvent BeforeCommand(Me, args)

        If Not args.Cancel Then
            RaiseEvent AfterCommand(Me, args)
        End If
    End Sub

    ''' <summary>
    ''' Caches behind FontName and FontSize. An empty name or a size of 0 means not yet set, which
    ''' makes the getters apply their defaults.
    ''' </summary>
    Private mFontName As String
    Private mFontSize As Single

    Public Event AfterCommand(ByVal sender As Object, ByVal e As RichTextMenuEventArgs) Implements IRichTextMenu.AfterCommand
    Public Event BeforeCommand(ByVal sender As Object, ByVal e As RichTextMenuBeforeEventArgs) Implements IRichTextMenu.BeforeCommand

    ''' <summary>
    ''' Each Enabled property reads and writes the ribbon item directly, so the item is the only
    ''' store of that state and no copy is kept here.
    ''' </summary>
    Public Property SaveEnabled As Boolean Implements IRichTextMenu.SaveEnabled
        Get
            Return Me.buttonSave.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonSave.Enabled = value
        End Set
    End Property
    Public Property RedoEnabled As Boolean Implements IRichTextMenu.RedoEnabled
        Get
            Return Me.buttonRedo.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonRedo.Enabled = value
        End Set
    End Property
    Public Property UndoEnabled As Boolean Implements IRichTextMenu.UndoEnabled
        Get
            Return Me.buttonUndo.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonUndo.Enabled = value
        End Set
    End Property
    Public Property CutEnabled As Boolean Implements IRichTextMenu.CutEnabled
        Get
            Return Me.buttonCut.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonCut.Enabled = Value
        End Set
    End Property
    Public Property CopyEnabled As Boolean Implements IRichTextMenu.CopyEnabled
        Get
            Return Me.buttonCopy.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonCopy.Enabled = Value
        End Set
    End Property
    Public Property DeleteEnabled As Boolean Implements IRichTextMenu.DeleteEnabled
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Property PasteEnabled As Boolean Implements IRichTextMenu.PasteEnabled
        Get
            Return Me.buttonPaste.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonPaste.Enabled = Value
        End Set
    End Property
    Public Property SelectAllEnabled As Boolean Implements IRichTextMenu.SelectAllEnabled
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Property FindEnabled As Boolean Implements IRichTextMenu.FindEnabled
        Get
            Return Me.buttonFind.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonFind.Enabled = Value
        End Set
    End Property
    Public Property FindNextEnabled As Boolean Implements IRichTextMenu.FindNextEnabled
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property
    Public Property ReplaceEnabled As Boolean Implements IRichTextMenu.ReplaceEnabled
        Get
            Return Me.buttonReplace.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonReplace.Enabled = Value
        End Set
    End Property
    Public Property PreviewEnabled As Boolean Implements IRichTextMenu.PreviewEnabled
        Get
            Return Me.buttonPreview.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonPreview.Enabled = value
        End Set
    End Property

    Public Property PrintEnabled As Boolean Implements IRichTextMenu.PrintEnabled
        Get
            Return Me.buttonPrint.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonPrint.Enabled = value
        End Set
    End Property

    Public Property PageSetupEnabled As Boolean Implements IRichTextMenu.PageSetupEnabled
        Get
            Return Me.buttonPageSetup.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonPageSetup.Enabled = value
        End Set
    End Property

    Public Property TextColorEnabled As Boolean Implements IRichTextMenu.TextColorEnabled

        Get
            Return Me.buttonTextColor.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonTextColor.Enabled = Value
        End Set
    End Property
    Public Property TextBackColorEnabled As Boolean Implements IRichTextMenu.TextBackColorEnabled
        Get
            Return Me.buttonBackColor.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonBackColor.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Like the Enabled properties, each Checked property passes straight through to the toggle
    ''' button's Checked flag.
    ''' </summary>
    Public Property BoldChecked As Boolean Implements IRichTextMenu.BoldChecked
        Get
            Return Me.buttonFontBold.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonFontBold.Checked = Value
        End Set
    End Property
    Public Property ItalicChecked As Boolean Implements IRichTextMenu.ItalicChecked
        Get
            Return Me.buttonFontItalic.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonFontItalic.Checked = Value
        End Set
    End Property
    Public Property UnderlineChecked As Boolean Implements IRichTextMenu.UnderlineChecked
        Get
            Return Me.buttonFontUnderline.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonFontUnderline.Checked = Value
        End Set
    End Property
    Public Property StrikethroughChecked As Boolean Implements IRichTextMenu.StrikethroughChecked
        Get
            Return Me.buttonFontStrike.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonFontStrike.Checked = Value
        End Set
    End Property
    Public Property AlignLeftChecked As Boolean Implements IRichTextMenu.AlignLeftChecked
        Get
            Return Me.buttonAlignLeft.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonAlignLeft.Checked = Value
        End Set
    End Property
    Public Property AlignRightChecked As Boolean Implements IRichTextMenu.AlignRightChecked
        Get
            Return Me.buttonAlignRight.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonAlignRight.Checked = Value
        End Set
    End Property
    Public Property AlignCenterChecked As Boolean Implements IRichTextMenu.AlignCenterChecked
        Get
            Return Me.buttonAlignCenter.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonAlignCenter.Checked = Value
        End Set
    End Property
    Public Property AlignJustifyChecked As Boolean Implements IRichTextMenu.AlignJustifyChecked
        Get
            Return Me.buttonAlignJustify.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.buttonAlignJustify.Checked = value
        End Set

    End Property

    Public Property BoldEnabled As Boolean Implements IRichTextMenu.BoldEnabled
        Get
            Return Me.buttonFontBold.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonFontBold.Enabled = Value
        End Set
    End Property
    Public Property ItalicEnabled As Boolean Implements IRichTextMenu.ItalicEnabled
        Get
            Return Me.buttonFontItalic.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonFontItalic.Enabled = Value
        End Set
    End Property
    Public Property UnderlineEnabled As Boolean Implements IRichTextMenu.UnderlineEnabled
        Get
            Return Me.buttonFontUnderline.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonFontUnderline.Enabled = Value
        End Set
    End Property
    Public Property StrikethroughEnabled As Boolean Implements IRichTextMenu.StrikethroughEnabled
        Get
            Return Me.buttonFontStrike.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonFontStrike.Enabled = Value
        End Set
    End Property
    Public Property AlignLeftEnabled As Boolean Implements IRichTextMenu.AlignLeftEnabled
        Get
            Return Me.buttonAlignLeft.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonAlignLeft.Enabled = Value
        End Set
    End Property
    Public Property AlignRightEnabled As Boolean Implements IRichTextMenu.AlignRightEnabled
        Get
            Return Me.buttonAlignRight.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonAlignRight.Enabled = Value
        End Set
    End Property
    Public Property AlignCenterEnabled As Boolean Implements IRichTextMenu.AlignCenterEnabled
        Get
            Return Me.buttonAlignCenter.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.buttonAlignCenter.Enabled = Value
        End Set
    End Property
    Public Property AlignJustifyEnabled As Boolean Implements IRichTextMenu.AlignJustifyEnabled
        Get
            Return Me.buttonAlignJustify.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonAlignJustify.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Affects only the font-name combo; the size combo has its own FontSizeEnabled.
    ''' </summary>
    Public Property FontSelectionEnabled As Boolean Implements IRichTextMenu.FontSelectionEnabled
        Get
            Return Me.comboFont.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.comboFont.Enabled = Value
        End Set
    End Property
    Public Property BulletsChecked As Boolean Implements IRichTextMenu.BulletsChecked
        Get
            Return Me.buttonBullets.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.buttonBullets.Checked = value
        End Set
    End Property

    Public Property BulletsEnabled As Boolean Implements IRichTextMenu.BulletsEnabled
        Get
            Return Me.buttonBullets.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonBullets.Enabled = value
        End Set
    End Property

    Public Property BulletsNumChecked As Boolean Implements IRichTextMenu.BulletsNumChecked
        Get
            Return Me.buttonBulletsNum.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.buttonBulletsNum.Checked = value
        End Set
    End Property

    Public Property BulletsNumEnabled As Boolean Implements IRichTextMenu.BulletsNumEnabled
        Get
            Return Me.buttonBulletsNum.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonBulletsNum.Enabled = value
        End Set
    End Property


    Public Property BulletsIndInEnabled As Boolean Implements IRichTextMenu.BulletsIndInEnabled
        Get
            Return Me.buttonBulletsIndIn.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonBulletsIndIn.Enabled = value
        End Set
    End Property

    Public Property BulletsIndOutEnabled As Boolean Implements IRichTextMenu.BulletsIndOutEnabled
        Get
            Return Me.buttonBulletsIndOut.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.buttonBulletsIndOut.Enabled = value
        End Set
    End Property


    ''' <summary>
    ''' The getter has side effects. On the first read with an empty cache it picks "Calibri", falls
    ''' back to this control's own font name when My.ControlMaster.FontFromName returns Nothing for
    ''' it, and writes the choice into the combo text.
    ''' </summary>
    Public Property FontName As String Implements IRichTextMenu.FontName
        Get
            If mFontName = "" Then
                mFontName = "Calibri"
                If IsNothing(My.ControlMaster.FontFromName("Calibri", 10.0, Drawing.FontStyle.Regular)) Then mFontName = Me.Font.Name
                comboFont.ComboBoxEx.Text = mFontName
            End If
            Return mFontName
        End Get
        Set(ByVal value As String)
            mFontName = value
            ' An empty value clears the selection and also empties the cache, so the next read
            ' runs the default logic again.
            If value = "" Then
                Me.comboFont.SelectedIndex = -1
            Else
                ' The text is rewritten only when no list item is selected or the shown text
                ' differs from the value.
                If comboFont.SelectedItem Is Nothing OrElse Me.comboFont.ComboBoxEx.Text <> value Then
                    Me.comboFont.ComboBoxEx.Text = value
                End If
            End If
        End Set
    End Property
    Public Property FontSizeEnabled As Boolean Implements IRichTextMenu.FontSizeEnabled
        Get
            Return Me.comboFontSize.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.comboFontSize.Enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' A cache of 0 means unset. The first read writes "10" into the item, selects the matching
    ''' list entry, and caches 10; FindStringExact gives -1 when "10" is not in the list, which
    ''' leaves nothing selected.
    ''' </summary>
    Public Property FontSize As Single Implements IRichTextMenu.FontSize
        Get
            If mFontSize = 0 Then
                comboFontSize.Text = "10"
                comboFontSize.SelectedIndex = comboFontSize.ComboBoxEx.FindStringExact("10")
                mFontSize = 10
            End If
            Return mFontSize
        End Get
        Set(ByVal Value As Single)
            ' -1 clears the selection and leaves mFontSize unchanged, so the getter keeps
            ' returning the last real size.
            If Value = -1 Then
                Me.comboFontSize.SelectedIndex = -1
            Else
                ' For example, with text "10" and value 12, CSng("10") differs, so the text
                ' becomes "12" and 12 is cached. With value 10 the text is left as it is.
                ' Non-numeric text is always overwritten.
                If Not IsNumeric(comboFontSize.ComboBoxEx.Text) Then
                    Me.comboFontSize.ComboBoxEx.Text = Value.ToString
                ElseIf CSng(comboFontSize.ComboBoxEx.Text) <> Value Then
                    Me.comboFontSize.ComboBoxEx.Text = Value.ToString
                End If
                mFontSize = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigned in Fill; the KeyDown handler below has no effect until then.
    ''' </summary>
    Private WithEvents FontSizeEx As DevComponents.DotNetBar.Controls.ComboBoxEx
    ''' <summary>
    ''' Leaving the size box commits typed text the same way Enter does.
    ''' </summary>
    Private Sub comboFontSize_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboFontSize.LostFocus         'like combobox selection change
        Me.AfterFontSize()                  'text changed - need recalc of font size
    End Sub
    Private Sub FontSizeEx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FontSizeEx.KeyDown  'text changed - need recalc of font size
        If e.KeyCode = Keys.Enter Then
            Me.AfterFontSize()
        End If
    End Sub
    ''' <summary>
    ''' Reading Me.FontSize may itself seed "10" when the cache is still 0. Numeric text that
    ''' differs from the cached size makes the combo raise its click, so the value is reported as if
    ''' picked from the list. Anything else restores the cached size, e.g. "abc" with 11 cached
    ''' shows "11" again. mFontSize is not updated here; it changes only when the host sets
    ''' FontSize, so pressing Enter again on the same text reports the size again.
    ''' </summary>
    Private Sub AfterFontSize()
        Dim s = comboFontSize.ComboBoxEx.Text
        If IsNumeric(s) AndAlso CSng(s) <> Me.FontSize Then
            comboFontSize.RaiseClick()
        Else
            comboFontSize.Text = Me.FontSize.ToString
        End If

    End Sub


    ''' <summary>
    ''' Holds the settings Fill reads; the property below stores and returns it unchanged, with no
    ''' validation.
    ''' </summary>
    Private mDefaultSettings As RtfTextSettings

    Public Property DefaultSettings As RtfTextSettings Implements IRichTextMenu.DefaultSettings
        Get
            Return mDefaultSettings
        End Get
        Set(ByVal value As RtfTextSettings)
            mDefaultSettings = value
        End Set
    End Property
End Class
End Namespace
