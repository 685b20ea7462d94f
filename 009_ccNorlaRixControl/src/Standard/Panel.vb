' An empty subclass of the Windows Forms panel, kept in the Standard namespace.
Namespace Standard
Public Class Panel
    Inherits System.Windows.Forms.Panel


End Class
End Namespace
