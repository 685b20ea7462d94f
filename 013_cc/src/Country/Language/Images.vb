' Exposes three shared read-only images, one per language, each passed straight through from the
' project's embedded resources so callers need not reference My.Resources.
Namespace Country.Language
Public Class Images
  Public Shared ReadOnly Property German24() As System.Drawing.Image
    Get
      Return My.Resources.German24
    End Get
  End Property
  Public Shared ReadOnly Property Italian24() As System.Drawing.Image
    Get
      Return My.Resources.Italian24
    End Get
  End Property
  Public Shared ReadOnly Property English24() As System.Drawing.Image
    Get
      Return My.Resources.English24
    End Get
  End Property
End Class
End Namespace
