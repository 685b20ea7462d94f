Imports cc.NorlaRix.Data

Namespace Text
''' <summary>
''' The menu or ribbon that sends commands to a rich-text editor and shows its state.
''' </summary>
Public Interface IRichTextMenu
    Event BeforeCommand(ByVal sender As Object, ByVal e As RichTextMenuBeforeEventArgs)
    Event AfterCommand(ByVal sender As Object, ByVal e As RichTextMenuEventArgs)
    Sub Fill()
    Property DefaultSettings() As RtfTextSettings
    Property FontName() As String
    Property FontSize() As Single
    Property SaveEnabled() As Boolean
    Property UndoEnabled() As Boolean
    Property RedoEnabled() As Boolean
    Property CutEnabled() As Boolean
    Property CopyEnabled() As Boolean
    Property PasteEnabled() As Boolean
    Property DeleteEnabled() As Boolean
    Property SelectAllEnabled() As Boolean
    Property FindEnabled() As Boolean
    Property FindNextEnabled() As Boolean
    Property ReplaceEnabled() As Boolean
    Property PreviewEnabled() As Boolean
    Property PrintEnabled() As Boolean
    Property PageSetupEnabled() As Boolean
    Property TextColorEnabled() As Boolean
    Property TextBackColorEnabled() As Boolean
    Property FontSelectionEnabled() As Boolean
    Property FontSizeEnabled() As Boolean
    Property BoldEnabled() As Boolean
    Property ItalicEnabled() As Boolean
    Property UnderlineEnabled() As Boolean
    Property StrikethroughEnabled() As Boolean
    Property BoldChecked() As Boolean
    Property ItalicChecked() As Boolean
    Property UnderlineChecked() As Boolean
    Property StrikethroughChecked() As Boolean
    Property AlignLeftEnabled() As Boolean
    Property AlignRightEnabled() As Boolean
    Property AlignCenterEnabled() As Boolean
    Property AlignJustifyEnabled() As Boolean
    Property AlignLeftChecked() As Boolean
    Property AlignRightChecked() As Boolean
    Property AlignCenterChecked() As Boolean
    Property AlignJustifyChecked() As Boolean
    Property BulletsEnabled() As Boolean
    Property BulletsChecked() As Boolean
    Property BulletsNumEnabled() As Boolean
    Property BulletsNumChecked() As Boolean
    Property BulletsIndInEnabled() As Boolean
    Property BulletsIndOutEnabled() As Boolean
End Interface

''' <summary>
''' The commands of a rich-text menu; Empty (0) is no command.
''' </summary>
Public Enum CommandIds
    Empty
    CmdNew
    CmdOpen
    CmdSave
    CmdSaveAs
    CmdUndo
    CmdRedo
    CmdCut
    CmdCopy
    CmdPaste
    CmdDelete
    CmdSelectAll
    CmdFind
    CmdFindNext
    CmdReplace
    CmdPreview
    CmdPrint
    CmdPageSetup
    CmdFontBold
    CmdFontItalic
    CmdFontUnderline
    CmdFontStrikethrough
    CmdFontName
    CmdFontSize
    CmdTextColor
    CmdTextBackColor
    CmdParagraphAlignLeft
    CmdParagraphAlignCenter
    CmdParagraphAlignRight
    CmdParagraphAlignJustify
    CmdParagraphBullets
    CmdParagraphBulletsNumeric
    CmdParagraphBulletsIndIn
    CmdParagraphBulletsIndOut
    CmdPageBreak
    CmdPicture
End Enum

''' <summary>
''' A command with its data (a text, a colour, a font name or size) and further Values.
''' </summary>
Public Class RichTextMenuEventArgs
    Inherits EventArgs
    Public Command As CommandIds
    Public Data As Object
    Private mValues As Bag
    Public Sub New(ByVal Command As CommandIds, ByVal Data As Object)
        Me.Command = Command
        Me.Data = Data
    End Sub
    Public ReadOnly Property Values As Bag
        Get
            If mValues Is Nothing Then mValues = New Bag
            Return mValues
        End Get
    End Property
End Class

Public Class RichTextMenuBeforeEventArgs
    Inherits RichTextMenuEventArgs
    Public Cancel As Boolean
    Public Sub New(ByVal Command As CommandIds, ByVal Data As Object)
        MyBase.New(Command, Data)
    End Sub
End Class

''' <summary>
''' The caret position: line (from 1) and character index.
''' </summary>
Public Class RichTextPositionEventArgs
    Inherits EventArgs
    Public ReadOnly Editor As IRichTextEditor
    Public ReadOnly Line As Integer
    Public ReadOnly Position As Integer
    Public Sub New(ByVal Editor As IRichTextEditor, ByVal Line As Integer, ByVal Position As Integer)
        Me.Editor = Editor
        Me.Line = Line
        Me.Position = Position
    End Sub
End Class

''' <summary>
''' The fonts, colours and folder a rich-text menu starts with and keeps.
''' </summary>
Public Class RtfTextSettings
    Public Enum DefaultSettingTypes
        ByHand
        InitRtfByDefault
        FixedRtfAlways
    End Enum
    Public FontName As String
    Public FontSize As Single
    Public TextColor As Color
    Public TextBackColor As Color
    Public DefaultDirName As String
    Public DefaultFontName As String
    Public DefaultFontSize As Single
    Public DefaultSettingType As DefaultSettingTypes
End Class
End Namespace
