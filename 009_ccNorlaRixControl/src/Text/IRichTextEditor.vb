' Defines what a rich-text editor control offers its host: content as RTF or plain text with a
' changed flag, opening and saving files, activation that switches its menu on and off, and events
' for edits, context-menu requests and caret moves. Menu commands pass through DoBeforeCommand and
' DoAfterCommand, so the host can watch each command or cancel it around its execution.
Imports System.Windows.Forms
Imports cc.NorlaRix.Data

Namespace Text
Public Interface IRichTextEditor
    Property RichText() As String
    Property PlainText() As String
    Property Changed() As Boolean
    Sub Fill()
    Sub Fill(ByVal Menu As IRichTextMenu)
    Sub Clear()
    Function OpenFromFile(ByVal FileName As String) As Boolean
    Function OpenFromFile() As Boolean
    Sub SaveToFile(ByVal FileName As String)
    Sub SaveToFile()
    Sub Activate()
    Sub DeActivate()
    Sub FillPlain(ByVal Text As String)
    ReadOnly Property RichTextControl() As System.Windows.Forms.Control
    <System.ComponentModel.Browsable(True)> Property IsReadOnly() As Boolean
    ReadOnly Property IsEmpty() As Boolean
    Property File() As File
    Property FileName() As String
    ReadOnly Property RibbonTabItem() As Bar.Ribbon.IRibbonTabItem

    Event AfterChange As AfterChangeEventHandler
    Delegate Sub AfterChangeEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Event AfterRtfContextMenuRequest As AfterRtfContextMenuRequestEventHandler
    Delegate Sub AfterRtfContextMenuRequestEventHandler(ByVal sender As IRichTextEditor, ByVal e As EventArgs)
    Event AfterRtfPositionChanged As AfterRtfPositionChangedEventHandler
    Delegate Sub AfterRtfPositionChangedEventHandler(ByVal sender As Object, ByVal e As RichTextPositionEventArgs)


    'Commands:
    Delegate Sub BeforeCommandEventHandler(ByVal sender As Object, ByVal e As RichTextMenuBeforeEventArgs)
    Delegate Sub AfterCommandEventHandler(ByVal sender As Object, ByVal e As RichTextMenuEventArgs)
    ''' <summary>
    ''' Implementations raise their before-command event from here. A handler can stop the command
    ''' by setting Cancel on the arguments.
    ''' </summary>
    Sub DoBeforeCommand(ByVal ev As cc.NorlaRix.Control.Text.RichTextMenuBeforeEventArgs)
    Sub DoAfterCommand(ByVal ev As cc.NorlaRix.Control.Text.RichTextMenuEventArgs)

End Interface
End Namespace
