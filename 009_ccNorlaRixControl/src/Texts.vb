' Gives shared access to the library's text consumer, which is held in My.ControlMaster. Consumer
' reads or replaces it, and each caption property asks it for Language("System") and then a fixed
' key such as "Cancel". Nothing is cached, so after Consumer is replaced every later caption read
' comes from the new consumer.
Option Explicit On
Option Strict On

Public Class Texts
    ''' <summary>
    ''' Stores straight into My.ControlMaster with no check, so an assigned Nothing makes every
    ''' caption property below fail when read.
    ''' </summary>
    Public Shared Property Consumer() As cc.NorlaRix.Text.Texts.TextConsumer
        Set(ByVal Value As cc.NorlaRix.Text.Texts.TextConsumer)
            My.ControlMaster.Texts = Value
        End Set
        Get
            Return My.ControlMaster.Texts
        End Get
    End Property

    Public Shared ReadOnly Property CancelText() As String
        Get
            Return My.ControlMaster.Texts.Language("System").Get("Cancel")
        End Get
    End Property

    Public Shared ReadOnly Property CloseText() As String
        Get
            Return My.ControlMaster.Texts.Language("System").Get("Close")
        End Get
    End Property

    Public Shared ReadOnly Property AddText() As String
        Get
            Return My.ControlMaster.Texts.Language("System").Get("Add")
        End Get
    End Property

    Public Shared ReadOnly Property NewText() As String
        Get
            Return My.ControlMaster.Texts.Language("System").Get("New")
        End Get
    End Property

    Public Shared ReadOnly Property EditText() As String
        Get
            Return My.ControlMaster.Texts.Language("System").Get("Edit")
        End Get
    End Property

    Public Shared ReadOnly Property DeleteText() As String
        Get
            Return My.ControlMaster.Texts.Language("System").Get("Delete")
        End Get
    End Property

    Public Shared ReadOnly Property SaveText() As String
        Get
            Return My.ControlMaster.Texts.Language("System").Get("Save")
        End Get
    End Property
    ''' <summary>
    ''' Follows the same lookup as the other captions, with the key "Open".
    ''' </summary>
    Public Shared ReadOnly Property OpenText() As String
        Get
            Return My.ControlMaster.Texts.Language("System").Get("Open")
        End Get
    End Property
End Class
