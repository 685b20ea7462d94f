' Wraps a RichTextBox as an IRichTextEditor. Content is set through RichText, PlainText or the
' Fill overloads, and the OnSet flag keeps those programmatic writes from marking the text as
' changed. Commands come from the attached IRichTextMenu or the find dialog: they pass through
' DoBeforeCommand, run in DoCommand against the box, and end with a menu refresh and
' DoAfterCommand. EnableMenuItems and EnableSelectionItems copy the caret's formatting, the
' clipboard state and the Changed flag onto the menu. File commands treat .txt as plain text and
' everything else as RTF.
Imports System.Windows.Forms

Namespace Text
Partial Public Class RtfText
    Implements IRichTextEditor

    ''' <summary>
    ''' Backing field for Changed. User edits set it; Fill, Clear and a save that is not a save-as
    ''' clear it.
    ''' </summary>
    Private mChanged As Boolean
    ''' <summary>
    ''' True while RichText or PlainText writes into the box, so the TextChanged handler treats the
    ''' change as programmatic.
    ''' </summary>
    Private OnSet As Boolean


    Public Sub New()
        Me.InitializeComponent()
    End Sub


    Public Property Changed As Boolean Implements IRichTextEditor.Changed
        Get
            Return mChanged
        End Get
        Set(ByVal value As Boolean)
            ' Parses as (mChanged = value) = False, so the field is written and the menu refreshed
            ' only when the value really differs.
            If mChanged = value = False Then
                mChanged = value
                EnableMenuItems()
            End If
        End Set
    End Property

    Public Property PlainText() As String Implements IRichTextEditor.PlainText
        Get
            Return RichTextBox1.Text
        End Get
        Set(ByVal Value As String)
            OnSet = True
            RichTextBox1.Text = Value
            ' A VB string comparison that is true for any non-empty value and false for empty or
            ' Nothing. After a load, the menu's font boxes then follow the font at the caret.
            If Value > "" Then
                If RichTextBox1.SelectionFont IsNot Nothing AndAlso Menu IsNot Nothing Then
                    Menu.FontName = RichTextBox1.SelectionFont.Name
                    Menu.FontSize = RichTextBox1.SelectionFont.Size
                End If
            End If
            OnSet = False
        End Set
    End Property

    Public Property RichText() As String Implements IRichTextEditor.RichText
        Get
            Return RichTextBox1.Rtf
        End Get
        Set(ByVal Value As String)
            ' Same guard and menu font sync as PlainText, but the value is parsed as RTF markup.
            OnSet = True
            RichTextBox1.Rtf = Value
            If Value > "" Then
                If RichTextBox1.SelectionFont IsNot Nothing AndAlso Menu IsNot Nothing Then
                    Menu.FontName = RichTextBox1.SelectionFont.Name
                    Menu.FontSize = RichTextBox1.SelectionFont.Size
                End If
            End If
            OnSet = False
        End Set
    End Property

    ''' <summary>
    ''' Loads the file as RTF through LoadFile's single-argument form. Any exception is shown via
    ''' [Do].Msg instead of reaching the caller, unlike OpenFromFile.
    ''' </summary>
    Public Sub LoadFromFile(ByVal FileName As String)
        Try
            RichTextBox1.LoadFile(FileName)
        Catch ex As Exception
            [Do].Msg(ex)
        End Try
    End Sub

    Public Sub Fill() Implements IRichTextEditor.Fill
        ' Resets the box to empty RTF, which also clears Changed.
        Me.Fill(String.Empty)
    End Sub
    ''' <summary>
    ''' Blocks re-entry into Fill(Menu) while one call is still running.
    ''' </summary>
    Dim OnFill As Boolean
    Public Sub Fill(ByVal Menu As IRichTextMenu) Implements IRichTextEditor.Fill
        If OnFill = False Then
            OnFill = True
            Fill()
            ' The menu is attached after the text is reset, so its default font name and size
            ' apply to the box; Changed is cleared again afterwards.
            Me.Menu = Menu
            Changed = False
            OnFill = False
        End If
    End Sub

    ''' <summary>
    ''' Calls FillMenus, then loads the RTF under the OnSet guard, then marks the content unchanged.
    ''' </summary>
    Public Sub Fill(ByVal RichText As String)
        FillMenus()
        Me.RichText = RichText
        Changed = False
    End Sub

    Public Sub Fill(ByVal RichText As String, ByVal Menu As IRichTextMenu)
        Fill(RichText)
        Me.Menu = Menu
        Changed = False
    End Sub

    Public Sub FillPlain(ByVal Text As String) Implements IRichTextEditor.FillPlain
        ' Setting PlainText goes through the OnSet guard, so the load itself does not set Changed.
        PlainText = Text

        FillMenus()

        Changed = False
    End Sub
    Public Sub Clear() Implements IRichTextEditor.Clear
        ' Empties the box, then resets the menu's font boxes to the default settings. Only
        ' defaults that are set count: a non-empty name or a positive size.
        RichTextBox1.Clear()
        If Menu IsNot Nothing Then
            If Menu.DefaultSettings.FontName > "" Then
                Menu.FontName = Menu.DefaultSettings.FontName
            End If
            If Menu.DefaultSettings.FontSize > 0 Then
                Menu.FontSize = Menu.DefaultSettings.FontSize
            End If
        End If
        Changed = False
    End Sub
    Public ReadOnly Property RichTextControl() As System.Windows.Forms.Control Implements IRichTextEditor.RichTextControl
        Get
            Return RichTextBox1
        End Get
    End Property
    Public Sub Activate() Implements IRichTextEditor.Activate
        EnableMenuItems()
        ' Reset=True forces AfterRtfPositionChanged even if the caret has not moved, so a newly
        ' activated host receives the current line and index.
        DoPositionInfo(True)

    End Sub
    Public Sub DeActivate() Implements IRichTextEditor.DeActivate
        DisableMenuItems()


    End Sub
    Public ReadOnly Property IsEmpty As Boolean Implements IRichTextEditor.IsEmpty
        Get
            ' Checks the plain text, so content that holds only formatting counts as empty.
            Return RichTextBox1.Text = ""
        End Get
    End Property
    Dim mIsReadOnly As Boolean
    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Property IsReadOnly() As Boolean Implements IRichTextEditor.IsReadOnly
        Get
            Return mIsReadOnly
        End Get
        Set(ByVal Value As Boolean)
            ' The flag is stored and also pushed into the box's ReadOnly; the two agree only while
            ' writes go through this property.
            mIsReadOnly = Value
            RichTextBox1.ReadOnly = Value

        End Set
    End Property

    ''' <summary>
    ''' Declared private under another name; callers subscribe through IRichTextEditor.AfterChange.
    ''' </summary>
    Private Event AfterValueChange(ByVal sender As Object, ByVal e As EventArgs) Implements IRichTextEditor.AfterChange
    Public Event AfterRtfContextMenuRequest As IRichTextEditor.AfterRtfContextMenuRequestEventHandler Implements IRichTextEditor.AfterRtfContextMenuRequest
    Public Event AfterRtfPositionChanged As IRichTextEditor.AfterRtfPositionChangedEventHandler Implements IRichTextEditor.AfterRtfPositionChanged
    ''' <summary>
    ''' Last reported 1-based line and character index of the caret. Both start at -1, so the first
    ''' real position always differs.
    ''' </summary>
    Private mLine As Integer = -1
    Private mPosition As Integer = -1
    Private Sub DoPositionInfo(ByVal Reset As Boolean)
        ' GetLineFromCharIndex is zero-based, so adding 1 gives a 1-based line; a caret on the
        ' third line reports 3.
        Dim Zeile As Integer = RichTextBox1.GetLineFromCharIndex(RichTextBox1.SelectionStart) + 1
        If Reset OrElse Zeile <> mLine OrElse RichTextBox1.SelectionStart <> mPosition Then
            Dim i As Integer = RichTextBox1.SelectionStart
            ' The event fires only when the caret index moved or Reset is set. A line can only
            ' change when the index changes, because the line is derived from the index.
            If Reset OrElse i <> mPosition Then
                mPosition = i
                mLine = Zeile
                Dim ea As New RichTextPositionEventArgs(Me, Zeile, i)
                RaiseEvent AfterRtfPositionChanged(Me, ea)
            End If
        End If
    End Sub

    Private Sub RichTextBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox1.MouseUp
        ' Only the right button raises the context-menu request; the host decides what to show.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            RaiseEvent AfterRtfContextMenuRequest(Me, New EventArgs)
        End If
    End Sub
    Private Sub RichTextBox1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.SelectionChanged
        ' Every caret or selection move refreshes the selection-dependent menu state, which may
        ' also raise a position event.
        EnableSelectionItems()
    End Sub

    Private Sub RichTextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox1.TextChanged
        ' User edits set Changed and raise AfterChange; programmatic loads only refresh the menu.
        If OnSet = False Then
            Changed = True
            RaiseEvent AfterValueChange(Me, e)

        Else
            EnableMenuItems()
        End If

    End Sub
#Region " Menu "


#Region " Ribbon "

    Private mRibbonTabItem As Bar.Ribbon.IRibbonTabItem

    Public ReadOnly Property RibbonTabItem As Bar.Ribbon.IRibbonTabItem Implements IRichTextEditor.RibbonTabItem
        Get
            Return Nothing
        End Get
    End Property
    Private Sub FillMenus()

    End Sub

    ''' <summary>
    ''' Declared WithEvents so the menu's BeforeCommand and AfterCommand reach this control's
    ''' handlers.
    ''' </summary>
    Private WithEvents mMenu As IRichTextMenu
    Public Property Menu() As IRichTextMenu
        Get
            Return mMenu
        End Get
        Set(ByVal Value As IRichTextMenu)
            ' Assigning a menu calls its Fill and applies its default font to the whole box. The
            ' name is applied first and the size second; each step keeps the box's other current
            ' font values.
            mMenu = Value
            If mMenu IsNot Nothing Then
                mMenu.Fill()
                If Value.DefaultSettings.FontName > "" Then
                    RichTextBox1.Font = My.ControlMaster.FontFromName(Value.DefaultSettings.FontName, RichTextBox1.Font.Size, RichTextBox1.Font.Style)
                End If
                If Value.DefaultSettings.FontSize > 0 Then
                    RichTextBox1.Font = My.ControlMaster.FontFromName(RichTextBox1.Font.Name, Value.DefaultSettings.FontSize, RichTextBox1.Font.Style)
                End If

            End If
        End Set
    End Property
    ''' <summary>
    ''' Builds a clipboard bar (Paste with a large image on top, then Cut and Copy) and an empty
    ''' font bar, and adds both to RibbonTabItem.
    ''' </summary>
    Private Sub FillRibbon()
        Dim Bar As New Bar.Ribbon.RibbonBar("rtfBarClip")
        Bar.Text = Cc.To.Language("Zwischenablage", "Appunti", "Clipboard")
        RibbonTabItem.Bars.Add(Bar)
        Dim item As New Bar.Ribbon.RibbonBarItem("rtfPaste")
        item.BeginGroup = True
        item.Image = My.Resources.RichTextMenu.Paste32
        item.ImagePosition = cc.NorlaRix.Control.Bar.ImagePosition.Top
        item.ItemStyle = cc.NorlaRix.Control.Bar.ItemStyles.ImageAndText
        item.Text = cc.My.Texts.Paste
        Bar.Items.Add(item)

        item = New Bar.Ribbon.RibbonBarItem("rtfCut")
        item.BeginGroup = True
        item.Image = My.Resources.RichTextMenu.Cut16
        item.Text = Cc.To.Language("Ausschneiden", "Taglia", "Cut")
        Bar.Items.Add(item)

        item = New Bar.Ribbon.RibbonBarItem("rtfCopy")
        item.Image = My.Resources.RichTextMenu.Copy16
        item.Text = cc.My.Texts.Copy

        Bar.Items.Add(item)

        Bar = New Bar.Ribbon.RibbonBar("rtfBarFont")
        Bar.Text = Cc.To.Language("Schrift", "Font", "Font")
        RibbonTabItem.Bars.Add(Bar)
    End Sub

#End Region

#Region " Dialoge "
    ''' <summary>
    ''' Index of the last match and the text searched for, shared by CmdFind and CmdFindNext.
    ''' </summary>
    Private LastFindIndex As Integer
    Private LastFindText As String
    ''' <summary>
    ''' Created on the first find without text, then reused. Its command events are routed like the
    ''' menu's.
    ''' </summary>
    Private WithEvents FindFrm As RichTextFind = Nothing
#End Region
#End Region

#Region " Commands "
    ''' <summary>
    ''' Exceptions from BeforeCommand handlers are shown and then swallowed, so the caller
    ''' continues. Handlers veto a command through Cancel on the arguments.
    ''' </summary>
    Public Sub DoBeforeCommand(ByVal e As RichTextMenuBeforeEventArgs) Implements IRichTextEditor.DoBeforeCommand
        Try
            RaiseEvent BeforeCommand(Me, e)
        Catch ex As Exception
            [Do].Msg("DoBeforeCommand", ex)
        End Try

    End Sub
    Public Sub DoAfterCommand(ByVal e As RichTextMenuEventArgs) Implements IRichTextEditor.DoAfterCommand
        Try
            RaiseEvent AfterCommand(Me, e)
        Catch ex As Exception
            [Do].Msg("DoAfterCommand", ex)
        End Try

    End Sub
    Public Event BeforeCommand(ByVal sender As Object, ByVal e As RichTextMenuBeforeEventArgs)
    Public Event AfterCommand(ByVal sender As Object, ByVal e As RichTextMenuEventArgs)

    Private Sub FindFrm_BeforeCommand(ByVal sender As Object, ByVal ev As RichTextMenuBeforeEventArgs) Handles FindFrm.BeforeCommand
        DoBeforeCommand(ev)
    End Sub
    Private Sub FindFrm_DoCommand(ByVal sender As Object, ByVal ev As RichTextMenuEventArgs) Handles FindFrm.AfterCommand
        ' Find-dialog commands take the same path as menu commands, so searching and replacing run
        ' through DoCommand.
        mMenu_DoCommand(sender, ev)
    End Sub


    Private Sub mMenu_BeforeCommand(ByVal sender As Object, ByVal ev As RichTextMenuBeforeEventArgs) Handles mMenu.BeforeCommand
        DoBeforeCommand(ev)
    End Sub


    Private Sub mMenu_DoCommand(ByVal sender As Object, ByVal e As RichTextMenuEventArgs) Handles mMenu.AfterCommand
        DoCommand(e)
    End Sub

    ''' <summary>
    ''' Runs one command against the box. Doit records whether the selection-dependent menu items
    ''' should be refreshed afterwards; any case that cannot apply its change clears it.
    ''' </summary>
    Private Sub DoCommand(ByVal e As RichTextMenuEventArgs)
        Dim Doit As Boolean = True
        Select Case e.Command
            ' Empty and CmdFind return early, so neither refreshes the menu nor raises
            ' AfterCommand.
            Case CommandIds.Empty
                Doit = True
                Return
            Case CommandIds.CmdNew
                ' If the text has unsaved changes and the user answers Yes, a CmdSave is first
                ' raised through BeforeCommand. Unless a handler cancels it, that save runs
                ' recursively before the box is cleared.
                If Changed AndAlso [Do].Msg([To].Language("Die Änderungen speichern", "Salvare le modifiche", "Do you want to save the changes"), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim EV As New RichTextMenuBeforeEventArgs(CommandIds.CmdSave, Nothing)
                    DoBeforeCommand(EV)
                    If EV.Cancel = False Then
                        DoCommand(EV)
                    End If
                End If
                Clear()
                Changed = True

            Case CommandIds.CmdOpen
                ' Changed is set only when a file was picked and loaded; a cancelled dialog leaves
                ' it as it was.
                If OpenFromFile() Then
                    Changed = True
                End If
            Case CommandIds.CmdSave
                ' When the command's values carry IsSaveAsOnSave as true, no file is written here.
                If e.Values.BooleanValue("IsSaveAsOnSave") = False Then
                    SaveToFile()
                End If
            Case CommandIds.CmdSaveAs
                ' SaveAsName returns an empty string on cancel, and the save then writes nothing.
                ' A save-as leaves Changed untouched.
                SaveToFile(SaveAsName())
            Case CommandIds.CmdUndo
                RichTextBox1.Undo()
            Case CommandIds.CmdRedo
                RichTextBox1.Redo()
            Case CommandIds.CmdCut
                RichTextBox1.Cut()
            Case CommandIds.CmdCopy
                RichTextBox1.Copy()
            Case CommandIds.CmdPaste
                RichTextBox1.Paste()
            Case CommandIds.CmdDelete
                RichTextBox1.SelectedText = ""
            Case CommandIds.CmdSelectAll
                RichTextBox1.SelectAll()
            Case CommandIds.CmdFind
                ' Without search text, the find dialog opens prefilled with the last text. With
                ' text, the search starts just past the current selection, so repeated finds move
                ' forward.
                If e.Data Is Nothing Then
                    If FindFrm Is Nothing Then
                        FindFrm = New RichTextFind
                        FindFrm.ParentFrm = ParentForm
                    End If
                    FindFrm.ShowFind(LastFindText)
                Else
                    LastFindText = e.Data.ToString
                    ' Find selects the match and returns its index, or -1 when there is none.
                    LastFindIndex = RichTextBox1.Find(LastFindText, RichTextBox1.SelectionStart + RichTextBox1.SelectionLength, RichTextBoxFinds.None)
                End If
                Doit = False
                Return
            Case CommandIds.CmdFindNext
                If LastFindText > "" Then
                    ' Wraps around. When the last match sat on or past the last character, the
                    ' index becomes -1 and the next search starts at 0; a previous -1 (no match)
                    ' also leads to 0. Example: length 10 and last index 9 gives -1, so the search
                    ' restarts at 0.
                    If LastFindIndex >= RichTextBox1.TextLength - 1 Then LastFindIndex = -1
                    LastFindIndex = RichTextBox1.Find(LastFindText, LastFindIndex + 1, RichTextBoxFinds.None)
                End If
                Doit = False
            Case CommandIds.CmdReplace
                ' Writes the supplied text over the current selection; without data nothing
                ' happens and Doit is cleared.
                If e.Data Is Nothing = False Then
                    RichTextBox1.SelectedText = e.Data.ToString
                Else
                    Doit = False
                End If
            Case CommandIds.CmdPreview
                RichTextBox1.Preview()
            Case CommandIds.CmdPrint
                RichTextBox1.Print()
            Case CommandIds.CmdPageSetup
                RichTextBox1.PageSetup()
            Case CommandIds.CmdFontBold
                ' Toggles bold. A font with the Bold bit flipped is built only to learn the target
                ' state; clearing uses style And Not (style And Bold), so Bold|Italic (3) becomes
                ' Italic (2). If the selection has mixed fonts (SelectionFont is Nothing) or the
                ' font cannot be built, nothing changes.
                Dim Font As System.Drawing.Font = Nothing
                If RichTextBox1.SelectionFont IsNot Nothing Then
                    If RichTextBox1.SelectionFont.Bold Then
                        Font = My.ControlMaster.FontFromName(RichTextBox1.SelectionFont.Name, RichTextBox1.SelectionFont.Size, RichTextBox1.SelectionFont.Style And Not (RichTextBox1.SelectionFont.Style And System.Drawing.FontStyle.Bold))
                    Else
                        Font = My.ControlMaster.FontFromName(RichTextBox1.SelectionFont.Name, RichTextBox1.SelectionFont.Size, RichTextBox1.SelectionFont.Style Or System.Drawing.FontStyle.Bold)

                    End If
                End If
                If IsNothing(Font) = False Then
                    RichTextBox1.SetSelectionBold(Font.Bold)
                Else
                    Doit = False
                End If
            Case CommandIds.CmdFontItalic
                ' Same toggle for italic, applied through SetSelectionItalic.
                Dim Font As System.Drawing.Font = Nothing
                If RichTextBox1.SelectionFont IsNot Nothing Then
                    If RichTextBox1.SelectionFont.Italic Then
                        Font = My.ControlMaster.FontFromName(RichTextBox1.SelectionFont.Name, RichTextBox1.SelectionFont.Size, RichTextBox1.SelectionFont.Style And Not (RichTextBox1.SelectionFont.Style And System.Drawing.FontStyle.Italic))
                    Else
                        Font = My.ControlMaster.FontFromName(RichTextBox1.SelectionFont.Name, RichTextBox1.SelectionFont.Size, RichTextBox1.SelectionFont.Style Or System.Drawing.FontStyle.Italic)

                    End If
                End If
                If IsNothing(Font) = False Then
                    RichTextBox1.SetSelectionItalic(Font.Italic)
                Else
                    Doit = False
                End If
            Case CommandIds.CmdFontUnderline
                ' Same toggle for underline, applied through SetSelectionUnderlined.
                Dim Font As System.Drawing.Font = Nothing
                If RichTextBox1.SelectionFont IsNot Nothing Then
                    If RichTextBox1.SelectionFont.Underline Then
                        Font = My.ControlMaster.FontFromName(RichTextBox1.SelectionFont.Name, RichTextBox1.SelectionFont.Size, RichTextBox1.SelectionFont.Style And Not (RichTextBox1.SelectionFont.Style And System.Drawing.FontStyle.Underline))
                    Else
                        Font = My.ControlMaster.FontFromName(RichTextBox1.SelectionFont.Name, RichTextBox1.SelectionFont.Size, RichTextBox1.SelectionFont.Style Or System.Drawing.FontStyle.Underline)

                    End If
                End If
                If IsNothing(Font) = False Then
                    RichTextBox1.SetSelectionUnderlined(Font.Underline)
                Else
                    Doit = False
                End If
            Case CommandIds.CmdFontStrikethrough
                ' Strikeout is applied by assigning the built font to the whole selection. The
                ' selection therefore also takes the name, size and other styles of the font at
                ' the caret.
                Dim Font As System.Drawing.Font = Nothing
                If RichTextBox1.SelectionFont IsNot Nothing Then
                    If RichTextBox1.SelectionFont.Strikeout Then
                        Font = My.ControlMaster.FontFromName(RichTextBox1.SelectionFont.Name, RichTextBox1.SelectionFont.Size, RichTextBox1.SelectionFont.Style And Not (RichTextBox1.SelectionFont.Style And System.Drawing.FontStyle.Strikeout))
                    Else
                        Font = My.ControlMaster.FontFromName(RichTextBox1.SelectionFont.Name, RichTextBox1.SelectionFont.Size, RichTextBox1.SelectionFont.Style Or System.Drawing.FontStyle.Strikeout)

                    End If
                End If
                If IsNothing(Font) = False Then
                    RichTextBox1.SelectionFont = Font
                Else
                    Doit = False
                End If
            Case CommandIds.CmdParagraphBullets
                RichTextBox1.SelectionBullet = Not RichTextBox1.SelectionBullet
            Case CommandIds.CmdParagraphBulletsNumeric
                ' Works on the selected RTF, or on the whole document when nothing is selected
                ' (gesamttext). If the text already holds decimal numbering, bullets are simply
                ' switched off.
                Dim inrtf As String = RichTextBox1.SelectedRtf
                Dim gesamttext As Boolean = False
                If inrtf = "" Then
                    inrtf = RichTextBox1.Rtf
                    gesamttext = True
                End If
                If inrtf.IndexOf("pndec") >= 0 Then
                    inrtf = inrtf.Replace("\pndec", "\pnlvlblt")
                    RichTextBox1.SelectionBullet = False
                Else
                    RichTextBox1.SelectionBullet = Not RichTextBox1.SelectionBullet
                    ' Runs when bullets were just switched on. The bullet markup is rewritten in
                    ' three passes: \pnlvlblt to \pndec, '1\tab' to '1)\tab', and \pnindent0 to
                    ' \pnindent4. Each pass writes back into the box and reads the control's
                    ' re-serialized RTF before the next replace.
                    If RichTextBox1.SelectionBullet Then
                        If gesamttext Then
                            inrtf = RichTextBox1.Rtf
                        Else
                            inrtf = RichTextBox1.SelectedRtf
                        End If
                        inrtf = inrtf.Replace("\pnlvlblt", "\pndec")
                        If gesamttext Then
                            RichTextBox1.Rtf = inrtf
                            inrtf = RichTextBox1.Rtf
                        Else
                            RichTextBox1.SelectedRtf = inrtf
                            inrtf = RichTextBox1.SelectedRtf
                        End If

                        inrtf = inrtf.Replace("1\tab", "1)\tab")
                        If gesamttext Then
                            RichTextBox1.Rtf = inrtf
                            inrtf = RichTextBox1.Rtf
                        Else
                            RichTextBox1.SelectedRtf = inrtf
                            inrtf = RichTextBox1.SelectedRtf
                        End If

                        inrtf = inrtf.Replace("\pnindent0", "\pnindent4")
                        If gesamttext Then
                            RichTextBox1.Rtf = inrtf
                        Else
                            RichTextBox1.SelectedRtf = inrtf
                        End If
                    End If

                End If
            Case CommandIds.CmdParagraphBulletsIndIn
                ' Reduces the indent by 10 and stops at 0, so 25 becomes 15 and 7 becomes 0.
                ' Bullet paragraphs change BulletIndent, others SelectionIndent. Nothing happens
                ' when the selection has mixed fonts.
                If RichTextBox1.SelectionFont IsNot Nothing Then
                    If RichTextBox1.SelectionBullet Then
                        If RichTextBox1.BulletIndent >= 10 Then
                            RichTextBox1.BulletIndent -= 10
                        Else
                            RichTextBox1.BulletIndent = 0
                        End If
                    Else
                        If RichTextBox1.SelectionIndent >= 10 Then
                            RichTextBox1.SelectionIndent -= 10
                        Else
                            RichTextBox1.SelectionIndent = 0
                        End If
                    End If
                End If
            Case CommandIds.CmdParagraphBulletsIndOut
                ' Adds 10 to the same indent, with no upper limit.
                If RichTextBox1.SelectionFont IsNot Nothing Then
                    If RichTextBox1.SelectionBullet Then
                        RichTextBox1.BulletIndent += 10
                    Else
                        RichTextBox1.SelectionIndent += 10
                    End If
                End If
            Case CommandIds.CmdParagraphAlignLeft
                RichTextBox1.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Left
            Case CommandIds.CmdParagraphAlignCenter
                RichTextBox1.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Center
            Case CommandIds.CmdParagraphAlignRight
                RichTextBox1.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Right
            Case CommandIds.CmdParagraphAlignJustify
                ' Justification goes through Win32 messages on the range from selection start to
                ' start plus length. Afterwards the helper moves the selection to the document
                ' start.
                Dim mRichTextJustify As New clsRichTextJustify
                Dim start As Integer = RichTextBox1.SelectionStart
                Dim leng As Integer = RichTextBox1.SelectionLength
                mRichTextJustify.Justify(RichTextBox1.Handle, start, start + leng)
            Case CommandIds.CmdTextColor
                ' The colour is applied to the selection and stored as the new default in the
                ' menu's settings. The settings are read, changed and assigned back rather than
                ' edited in place.
                If e.Data IsNot Nothing AndAlso TypeOf (e.Data) Is System.Drawing.Color Then
                    Dim c As System.Drawing.Color = CType(e.Data, System.Drawing.Color)
                    RichTextBox1.SelectionColor = c
                    Dim sett As RtfTextSettings = Menu.DefaultSettings
                    sett.TextColor = c
                    Menu.DefaultSettings = sett
                End If
            Case CommandIds.CmdTextBackColor
                If e.Data IsNot Nothing AndAlso TypeOf (e.Data) Is System.Drawing.Color Then
                    Dim c As System.Drawing.Color = CType(e.Data, System.Drawing.Color)
                    RichTextBox1.SelectionBackColor = c
                    Dim sett As RtfTextSettings = Menu.DefaultSettings
                    sett.TextBackColor = c
                    Menu.DefaultSettings = sett
                End If
            Case CommandIds.CmdFontName
                ' The font name may arrive as a Font or a String. Anything else leaves it empty,
                ' and the command does nothing.
                Dim FontName As String = ""
                If TypeOf (e.Data) Is System.Drawing.Font Then
                    FontName = CType(e.Data, System.Drawing.Font).Name
                ElseIf TypeOf (e.Data) Is String Then
                    FontName = CStr(e.Data)
                End If
                If FontName > "" AndAlso RichTextBox1.SelectionFont IsNot Nothing Then
                    Dim Font As System.Drawing.Font = My.ControlMaster.FontFromName(FontName, RichTextBox1.SelectionFont.Size, RichTextBox1.SelectionFont.Style)
                    If Font IsNot Nothing Then
                        RichTextBox1.SetSelectionFont(FontName)
                        Dim sett As RtfTextSettings = Menu.DefaultSettings
                        sett.FontName = Font.Name()
                        Menu.DefaultSettings = sett
                    Else
                        Doit = False
                        ' If the font cannot be created, the menu's font box is reset to the
                        ' selection's current font so it does not keep showing the rejected name.
                        Menu.FontName = RichTextBox1.SelectionFont.Name
                    End If
                Else
                    Doit = False
                End If
            Case CommandIds.CmdFontSize
                If IsNumeric(e.Data) AndAlso RichTextBox1.SelectionFont IsNot Nothing Then
                    ' The size is parsed with CSng but applied with CInt, which rounds half to
                    ' even: 10.5 gives 10 and 11.5 gives 12. The settings store the unrounded
                    ' Font.Size.
                    Dim Font As System.Drawing.Font = My.ControlMaster.FontFromName(RichTextBox1.SelectionFont.Name, CSng(e.Data), RichTextBox1.SelectionFont.Style)
                    If Font IsNot Nothing Then
                        RichTextBox1.SetSelectionSize(CInt(Font.Size))
                        Dim sett As RtfTextSettings = Menu.DefaultSettings
                        sett.FontSize = Font.Size
                        Menu.DefaultSettings = sett
                    Else
                        Doit = False
                    End If
                Else
                    Doit = False
                End If
            Case CommandIds.CmdPageBreak
                ' Inserts an RTF fragment holding a paragraph and a page break at the caret.
                RichTextBox1.SelectedRtf = "{\rtf1 \par \page}"
            Case CommandIds.CmdPicture
                Dim Filter As New cc.NorlaRix.Data.FileFilter
                Filter.Add(New Data.ImagesFilterItem)
                Filter.AddAllFilesItem()
                ' The picture folder is remembered under RtfEditor.PicDir between uses.
                Dim Image As Data.File = Data.File.OpenFile(cc.My.LayoutMaster.DefaultDirValue("RtfEditor.PicDir"), "", "", Filter)
                If Image IsNot Nothing Then
                    cc.My.LayoutMaster.DirValue("RtfEditor.PicDir") = Image.Dir

                    Dim img As Bitmap = New Bitmap(Image.LongName)


                    ' The image is inserted by putting it on the clipboard and pasting; whatever
                    ' the clipboard held before is replaced and then cleared.
                    My.Computer.Clipboard.SetImage(img)

                    Dim Format As DataFormats.Format = DataFormats.GetFormat(DataFormats.Bitmap)

                    If RichTextBox1.CanPaste(Format) = True Then
                        RichTextBox1.Paste()
                    End If


                    My.Computer.Clipboard.Clear()
                    ' Disposing releases the lock that a Bitmap loaded from a path keeps on its
                    ' source file.
                    img.Dispose()

                End If

        End Select

        ' Commands that applied refresh the selection state. EnableMenuItems and AfterCommand run
        ' for every command that reaches this point, so listeners see the updated menu.
        If Doit Then
            EnableSelectionItems()
        End If
        EnableMenuItems()
        DoAfterCommand(e)
    End Sub
    ''' <summary>
    ''' Enables every command that does not depend on the selection, keeps numbered bullets
    ''' disabled, then refreshes the selection-dependent items.
    ''' </summary>
    Private Sub EnableMenuItems()
        If Menu IsNot Nothing Then
            With Menu
                .SelectAllEnabled = True
                .FindEnabled = True
                .FindNextEnabled = True
                .ReplaceEnabled = True
                .PreviewEnabled = True
                .PrintEnabled = True
                .AlignLeftEnabled = True
                .AlignRightEnabled = True
                .AlignCenterEnabled = True
                .AlignJustifyEnabled = True

                .BoldEnabled = True

                .ItalicEnabled = True

                .UnderlineEnabled = True

                .StrikethroughEnabled = True

                .TextColorEnabled = True

                .TextBackColorEnabled = True

                .FontSelectionEnabled = True

                .FontSizeEnabled = True

                .BulletsEnabled = True
                .BulletsNumEnabled = False

                .BulletsIndInEnabled = True
                .BulletsIndOutEnabled = True

            End With

            EnableSelectionItems()
        End If

    End Sub
    Private Sub EnableSelectionItems()
        If Menu IsNot Nothing Then

            ' Each refresh also reports caret moves, so position events follow selection changes.
            DoPositionInfo(False)
            With Menu
                ' Save is enabled only while there are unsaved changes.
                .SaveEnabled = Changed
                .UndoEnabled = RichTextBox1.CanUndo
                .RedoEnabled = RichTextBox1.CanRedo

                .PasteEnabled = False

                ' Paste is enabled if any clipboard format is present and accepted by the box.
                ' Clipboard access errors, such as the clipboard being held by another process,
                ' leave it disabled.
                Try
                    Dim formats As Object = System.Windows.Forms.Clipboard.GetDataObject().GetFormats()
                    Dim n As String
                    For Each n In formats
                        If System.Windows.Forms.Clipboard.GetDataObject.GetDataPresent(n) AndAlso RichTextBox1.CanPaste(System.Windows.Forms.DataFormats.GetFormat(n)) Then
                            .PasteEnabled = True
                            Exit For
                        End If
                    Next n
                Catch ex As Exception
                    .PasteEnabled = False
                End Try

                .PreviewEnabled = True
                .PrintEnabled = True
                ' Cut, Copy and Delete need a non-empty selection.
                If RichTextBox1.SelectionLength = 0 Then
                    .CutEnabled = False
                    .CopyEnabled = False
                    .DeleteEnabled = False
                Else
                    .CutEnabled = True
                    .CopyEnabled = True
                    .DeleteEnabled = True
                End If
                .PreviewEnabled = True
                .PrintEnabled = True
                If RichTextBox1.SelectionFont IsNot Nothing Then
                    .BoldChecked = RichTextBox1.SelectionFont.Bold
                    .ItalicChecked = RichTextBox1.SelectionFont.Italic
                    .UnderlineChecked = RichTextBox1.SelectionFont.Underline
                    .StrikethroughChecked = RichTextBox1.SelectionFont.Strikeout
                End If
                .BulletsChecked = False
                .BulletsNumChecked = False
                ' Bullets and numbered bullets exclude each other. SelectionBullet wins; otherwise
                ' \pndec in the selected RTF marks a numbered list.
                If RichTextBox1.SelectionBullet Then
                    .BulletsChecked = True
                ElseIf RichTextBox1.SelectedRtf.IndexOf("\pndec") >= 0 Then
                    .BulletsNumChecked = True
                End If

                ' SelectionAlignment does not report justification, so it is detected as \qj\ in
                ' the RTF. Escaped backslashes are first replaced by '+' so a literal '\\' cannot
                ' fake a control word. The whole document is searched unless the selected RTF
                ' starts with viewkind or contains \ltrpar\.
                If RichTextBox1.SelectedRtf.StartsWith("viewkind") = False AndAlso RichTextBox1.SelectedRtf.IndexOf("\ltrpar\") < 0 Then
                    .AlignJustifyChecked = RichTextBox1.Rtf.Replace("\\", "+").IndexOf("\qj\") >= 0

                Else
                    .AlignJustifyChecked = RichTextBox1.SelectedRtf.Replace("\\", "+").IndexOf("\qj\") >= 0

                End If
                ' Justified text clears the other three alignment checks.
                If .AlignJustifyChecked Then
                    .AlignLeftChecked = False
                    .AlignRightChecked = False
                    .AlignCenterChecked = False
                Else
                    .AlignLeftChecked = RichTextBox1.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Left
                    .AlignRightChecked = RichTextBox1.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Right
                    .AlignCenterChecked = RichTextBox1.SelectionAlignment = System.Windows.Forms.HorizontalAlignment.Center

                End If
                ' The font boxes follow the caret only when the box has text. Mixed fonts
                ' (Nothing) blank the name and set the size to -1.
                If RichTextBox1.SelectionFont IsNot Nothing Then
                    If RichTextBox1.Text > "" Then
                        If .FontName <> RichTextBox1.SelectionFont.Name Then
                            .FontName = RichTextBox1.SelectionFont.Name
                        End If
                        .FontSize = RichTextBox1.SelectionFont.Size
                    End If
                Else
                    .FontName = Nothing
                    .FontSize = -1
                End If

            End With
            ' Focus returns to the box after every refresh, but only while it is visible.
            If RichTextBox1.Visible Then
                RichTextBox1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called from DeActivate, so an inactive editor leaves none of its commands enabled on the
    ''' menu.
    ''' </summary>
    Private Sub DisableMenuItems()
        If Menu IsNot Nothing Then
            With Menu
                .SaveEnabled = False
                .UndoEnabled = False
                .RedoEnabled = False
                .CutEnabled = False
                .CopyEnabled = False
                .PasteEnabled = False
                .DeleteEnabled = False
                .SelectAllEnabled = False
                .FindEnabled = False
                .FindNextEnabled = False
                .ReplaceEnabled = False
                .PreviewEnabled = False
                .PrintEnabled = False

                .AlignLeftEnabled = False
                .AlignRightEnabled = False
                .AlignCenterEnabled = False
                .AlignJustifyEnabled = False
                .BulletsEnabled = False
                .BulletsNumEnabled = False
                .BulletsIndInEnabled = False
                .BulletsIndOutEnabled = False


                .BoldEnabled = False
                .ItalicEnabled = False
                .UnderlineEnabled = False
                .StrikethroughEnabled = False

                .TextColorEnabled = False
                .TextBackColorEnabled = False

                .FontSelectionEnabled = False
                .FontSizeEnabled = False
            End With
        End If
    End Sub
#End Region

#Region " File Handling "
    Public Function OpenFromFile() As Boolean Implements IRichTextEditor.OpenFromFile
        ' Needs a Menu, because its default settings are read first. The start folder falls back
        ' from those settings to the stored RichTextEditor.DefaultOpenDir, then to the user's
        ' Personal folder.
        Dim DefaultDir As String = Menu.DefaultSettings.DefaultDirName
        If DefaultDir = "" Then
            DefaultDir = cc.My.LayoutMaster.TextValue("RichTextEditor.DefaultOpenDir")
            If DefaultDir = "" Then
                DefaultDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            End If

        End If


        Dim Fi As Data.File = Data.File.OpenFile(New Data.Dir(DefaultDir), "", "*.Rtf", Filter)
        ' A cancelled dialog returns False, the function's default value. On success the folder is
        ' remembered both in the layout store and in the menu settings.
        If Fi IsNot Nothing Then
            cc.My.LayoutMaster.DirValue("RichTextEditor.DefaultOpenDir") = Fi.Dir
            Dim sett As RtfTextSettings = Menu.DefaultSettings
            sett.DefaultDirName = Fi.Dir.LongName
            Menu.DefaultSettings = sett
            Return OpenFromFile(Fi.LongName)
        End If
    End Function
    Public Function OpenFromFile(ByVal FileName As String) As Boolean Implements IRichTextEditor.OpenFromFile
        ' The stream type comes from the last four characters: '.txt' in any case loads as plain
        ' text, everything else as RTF. Errors from LoadFile reach the caller.
        If FileName.Substring(FileName.Length - 4, 4).ToLower = ".txt" Then
            RichTextBox1.LoadFile(FileName, RichTextBoxStreamType.PlainText)
        Else
            RichTextBox1.LoadFile(FileName, RichTextBoxStreamType.RichText)
        End If
        ' Setting FileName updates or creates the File object that later saves reuse.
        Me.FileName = FileName
        Return True
    End Function

    ''' <summary>
    ''' Dialog filter written as description|pattern pairs: RTF, text, and all files.
    ''' </summary>
    Private Filter As String = "Rich Text Format (*.Rtf)|*.Rtf|Text (*.Txt)|*.Txt|All Formats (*.*)|*.*"

    '---------------------------------------
    '  Speichern 
    '--------------------------------------
    Public Sub SaveToFile() Implements IRichTextEditor.SaveToFile
        ' Without a current file name the user is asked for one, and an empty answer means nothing
        ' is saved. Passing False clears Changed once the write has gone through.
        If FileName = "" Then
            FileName = SaveAsName()
        Else
            FileName = Me.FileName
        End If
        SaveToFile(FileName, False)
    End Sub
    Public Sub SaveToFile(ByVal FileName As String) Implements IRichTextEditor.SaveToFile
        SaveToFile(FileName, True)
    End Sub
    ''' <summary>
    ''' When IsFromSaveAs is true, Changed keeps its value, so a Save As does not mark the document
    ''' as saved.
    ''' </summary>
    Private Sub SaveToFile(ByVal FileName As String, ByVal IsFromSaveAs As Boolean)
        If FileName > "" Then
            ' Same extension rule as loading: '.txt' in any case is written as plain text,
            ' everything else as RTF.
            If FileName.Substring(FileName.Length - 4, 4).ToLower = ".txt" Then
                RichTextBox1.SaveFile(FileName, System.Windows.Forms.RichTextBoxStreamType.PlainText)
            Else
                RichTextBox1.SaveFile(FileName, System.Windows.Forms.RichTextBoxStreamType.RichText)
            End If
            Me.FileName = FileName
            If IsFromSaveAs = False Then
                Changed = False
            End If
        End If
    End Sub
    Private Function SaveAsName() As String
        ' Same folder fallback as opening, but using RichTextEditor.DefaultSaveDir.
        Dim DefaultDir As String = Menu.DefaultSettings.DefaultDirName
        If DefaultDir = "" Then
            DefaultDir = cc.My.LayoutMaster.TextValue("RichTextEditor.DefaultSaveDir")
            If DefaultDir = "" Then
                DefaultDir = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            End If
        End If
        Dim Dir As New Data.Dir(DefaultDir)

        ' Proposes the current FileName and returns an empty string when the dialog is cancelled.
        Dim Fi As Data.File = Data.File.SaveAs(FileName, "*.Rtf", Filter)
        If Fi IsNot Nothing Then
            cc.My.LayoutMaster.DirValue("RichTextEditor.DefaultSaveDir") = Fi.Dir
            Dim sett As RtfTextSettings = Menu.DefaultSettings
            sett.DefaultDirName = Fi.Dir.LongName
            Menu.DefaultSettings = sett
            Return Fi.LongName

        Else
            Return String.Empty
        End If
    End Function

    Private mFile As Data.File
    Public Property File() As Data.File Implements IRichTextEditor.File
        Get
            Return mFile
        End Get
        Set(ByVal value As Data.File)
            mFile = value
        End Set
    End Property

    ''' <summary>
    ''' Derived from the File object; empty when there is none.
    ''' </summary>
    Public Property FileName() As String Implements IRichTextEditor.FileName
        Get
            If mFile IsNot Nothing Then
                Return mFile.LongName
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ' An empty name creates no File. Once a File exists, any value, even an empty one, is
            ' written to its LongName.
            If mFile Is Nothing Then
                If value > "" Then
                    mFile = New Data.File(value)
                End If
            Else
                mFile.LongName = value
            End If
        End Set
    End Property
#End Region

#Region " Justify "
    ''' <summary>
    ''' Sets paragraph alignment and tab stops through rich edit window messages, working on a range
    ''' given as character positions.
    ''' </summary>
    Friend Class clsRichTextJustify
        Private Const WM_USER As Short = 1024
        Private Const EM_EXSETSEL As Integer = 1079
        Private Const EM_SETSEL As Short = 177
        Private Const EM_GETSEL As Short = 176
        Private Const EM_GETPARAFORMAT As Integer = 1085
        Private Const EM_SETPARAFORMAT As Integer = 1095
        Private Const EM_GETSELTEXT As Integer = 1086
        Private Const EM_SETTYPOGRAPHYOPTIONS As Integer = 1226
        Private Const EM_GETTYPOGRAPHYOPTIONS As Integer = 1227
        Private Const TO_ADVANCEDTYPOGRAPHY As Short = 1
        Private Const TO_SIMPLELINEBREAK As Integer = 2
        Private Const PFM_ALIGNMENT As Short = 8
        Private Const PFM_TABSTOPS As Short = 16
        Private Const PFM_STYLE As Short = 1024
        Private Const PFA_LEFT As Short = 1
        Private Const PFA_RIGHT As Short = 2
        Private Const PFA_CENTER As Short = 3
        Private Const PFA_JUSTIFY As Short = 4
        Private Const PS_SOLID As Short = 0
        Private Const PFA_FULL_GLYPHS As Short = 7
        Private Const mZERO As Integer = 0

        ''' <summary>
        ''' SendMessageA declarations: one takes plain integers; two pass a PARAFORMAT2 or a
        ''' Charrange by reference so the control can read and fill it.
        ''' </summary>
        Private Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal uMgs As Integer, ByVal wParam As Integer, ByRef lParam As PARAFORMAT2) As Integer
        Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal uMgs As Integer, ByVal wParam As Integer, ByRef lParam As Charrange) As Integer

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Widens the Short positions to Integer and forwards to the main overload.
        ''' </summary>
        Public Sub Justify(ByVal hwndr As IntPtr, ByRef intStart As Short, ByRef intEnd As Short)
            Justify(hwndr, CInt(intStart), CInt(intEnd))
        End Sub

        Public Sub Justify(ByVal hwndr As IntPtr, ByVal intStart As Integer, ByVal intEnd As Integer)
            Dim udtPara As PARAFORMAT2
            ' cbsize tells the control which PARAFORMAT layout the buffer holds; Len gives the
            ' structure's size.
            udtPara.cbsize = CShort(Len(udtPara))
            Dim udtCharRange As Charrange
            udtCharRange.cpMax = intEnd
            udtCharRange.cpMin = intStart
            ' Selects the range first, because paragraph format messages act on the current
            ' selection.
            SendMessage(hwndr, EM_EXSETSEL, 0, udtCharRange)
            ' Rich edit shows full justification only with advanced typography, so alignment is
            ' changed only when the control accepts that option and returns 1.
            If SendMessageLong(hwndr, EM_SETTYPOGRAPHYOPTIONS, TO_ADVANCEDTYPOGRAPHY, TO_ADVANCEDTYPOGRAPHY) = 1 Then
                SendMessageLong(hwndr, EM_GETTYPOGRAPHYOPTIONS, 0, 0)
                SendMessage(hwndr, EM_GETPARAFORMAT, 0, udtPara)
                ' Only left-aligned paragraphs are switched. dwMask limits the update to
                ' alignment, so the control ignores the other fields.
                If udtPara.wAlignment = PFA_LEFT Then
                    udtPara.dwMask = PFM_ALIGNMENT
                    udtPara.wAlignment = PFA_JUSTIFY
                    SendMessage(hwndr, EM_SETPARAFORMAT, 0, udtPara)
                End If
            End If
            ' Collapses the selection to the start of the document afterwards.
            udtCharRange.cpMin = 0
            udtCharRange.cpMax = 0
            SendMessage(hwndr, EM_EXSETSEL, 0, udtCharRange)
        End Sub

        Public Sub Settabs(ByVal hwndr As IntPtr, ByRef lngArrTabs() As Integer, ByRef rwidth As Integer, Optional ByRef lngstart As Integer = 0, Optional ByRef lngEnd As Integer = 0)
            ' The end is widened by 4, and the change reaches the caller through ByRef. With the
            ' defaults 0 and 0, the end becomes 4, so the else branch selects 0 to 4.
            lngEnd = lngEnd + 4
            Dim udtPara As PARAFORMAT2
            Dim intCount As Short
            Dim udtCharRange As Charrange
            If lngstart = 0 And lngEnd = 0 Then
                udtCharRange.cpMin = 0
            Else
                udtCharRange.cpMax = lngEnd
                udtCharRange.cpMin = lngstart
            End If
            SendMessage(hwndr, EM_EXSETSEL, 0, udtCharRange)
            ' UBound is the last index. Entries from index 1 to UBound are used and index 0 is
            ' skipped; tabs wider than rwidth are left out, and cTabCount becomes the 1-based
            ' position of the last accepted tab. Example: {0,100,200,900} with rwidth 500 stores
            ' 100 and 200 with a count of 2.
            Dim intTabs As Integer = UBound(lngArrTabs, 1)
            udtPara.cbsize = CShort(Len(udtPara))
            SendMessage(hwndr, EM_GETPARAFORMAT, 0, udtPara)
            For intCount = 0 To CShort(intTabs - 1)
                If lngArrTabs(intCount + 1) <= rwidth Then
                    udtPara.lTabstops(intCount) = lngArrTabs(intCount + 1)
                    udtPara.cTabCount = CShort(intCount + 1)
                End If
            Next intCount
            ' The mask limits the update to tab stops.
            udtPara.dwMask = PFM_TABSTOPS
            SendMessage(hwndr, EM_SETPARAFORMAT, 0, udtPara)
            udtCharRange.cpMax = 0
            udtCharRange.cpMin = 0
            SendMessage(hwndr, EM_EXSETSEL, 0, udtCharRange)
        End Sub

        ''' <summary>
        ''' Laid out to match the Win32 PARAFORMAT2 structure, with the tab array marshalled inline
        ''' as 32 integers.
        ''' </summary>
        Private Structure PARAFORMAT2
            Dim cbsize As Short
            Dim dwpad As Short
            Dim dwMask As Integer
            Dim wNumbering As Short
            Dim wReserved As Short
            Dim dxStartIndent As Integer
            Dim dxRightIndent As Integer
            Dim dxOffset As Integer
            Dim wAlignment As Short
            Dim cTabCount As Short
            <VBFixedArray(31), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Dim lTabstops() As Integer
            Dim dySpaceBefore As Integer
            Dim dySpaceAfter As Integer
            Dim dyLineSpacing As Integer
            Dim sStyle As Short
            Dim bLineSpacingRule As Byte
            Dim bOutlineLevel As Byte
            Dim wShadingWeight As Short
            Dim wShadingStyle As Short
            Dim wNumberingStart As Short
            Dim wNumberingStyle As Short
            Dim wNumberingTab As Short
            Dim wBorderSpace As Short
            Dim wBorderWidth As Short
            Dim wBorders As Short

            ''' <summary>
            ''' Allocates the 32 tab slots that the marshalling attribute expects.
            ''' </summary>
            Public Sub Initialize()
                ReDim lTabstops(31)
            End Sub
        End Structure

        ''' <summary>
        ''' Selection range sent with EM_EXSETSEL: cpMin is the start position and cpMax the end
        ''' position.
        ''' </summary>
        Private Structure Charrange
            Dim cpMin As Integer
            Dim cpMax As Integer
        End Structure
    End Class
#End Region
End Class
End Namespace
