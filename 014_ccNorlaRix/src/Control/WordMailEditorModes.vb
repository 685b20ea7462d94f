' Modes a mail text form can open in; Empty is zero, so it is the default.
Namespace Control
Public Enum WordMailEditorModes
    Empty
    PlainText
    MailText
    MailDefaultText
End Enum
End Namespace
