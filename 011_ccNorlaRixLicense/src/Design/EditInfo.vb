Namespace Design
''' <summary>
''' The registration and licence info (FormInfo): the licensing data as EditLicense shows it,
''' always with the licence.
''' </summary>
Public Class EditInfo
    Inherits EditLicense

    Public Sub New()
        MyBase.New()
        IsShowLicense = True
    End Sub

End Class
End Namespace
