' Shares one text consumer for the assembly name NorlaRix.System, created on first use; a consumer
' assigned in its place gets the same assembly name set on it.
Namespace NorlaRix.Text
Public Class SystemTexts

    Private Shared mTexts As Texts.TextConsumer

    Public Shared Property Texts() As Texts.TextConsumer
        Get
            If mTexts Is Nothing Then
                mTexts = New Texts.TextConsumer("NorlaRix.System")
            End If
            Return mTexts
        End Get

        Set(ByVal value As Texts.TextConsumer)
            mTexts = value
            mTexts.AssemblyName = "NorlaRix.System"
        End Set
    End Property

End Class
End Namespace
