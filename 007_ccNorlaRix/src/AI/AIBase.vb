Imports cc.NorlaRix.Data

Namespace AI
    ''' <summary>
    ''' The licence state of an installation code as the licence server keeps it ("Lic" or "Base"
    ''' box of the code): enabled, users may be activated, valid until. Until a box is read it is
    ''' the temporary demo licence, or refused when the licence server refused the login.
    ''' </summary>
    Public Class AIBaseLic
        Protected ReadOnly Context As Control.AITextControlContext
        Public ReadOnly BaseCode As String
        Public IsLoaded As Boolean
        Public IsEnabled As Boolean
        Public CanActivateUser As Boolean
        Public ValidTo As Date

        Public Sub New(Context As Control.AITextControlContext, BaseCode As String)
            Me.Context = Context
            Me.BaseCode = BaseCode
        End Sub

        Public Sub FromBox(Box As DataBox)
            IsEnabled = Box.BooleanValue("IsEnabled")
            CanActivateUser = Box.BooleanValue("CanActivateUser")
            ValidTo = Box.DateValue("ValidTo")
        End Sub

        Public Function GetLicenseText() As String
            If IsEnabled AndAlso CanActivateUser Then
                If ValidTo.Ticks = 0 Then Return [To].Language("Lizenziert", "Licenziato", "Licensed")
                Return [To].Language("Lizenziert bis ", "Licenziato fino al ", "Licensed until ") & ValidTo.ToShortDateString
            ElseIf IsLoaded Then
                Return [To].Language("Die Lizenz ist nicht freigegeben", "La licenza non è abilitata", "The license is not enabled")
            ElseIf My.AIMaster.AIWebClient.WebClient.State.ErrState = Remoting.Web.WebClient(Of Remoting.JALMETO.Update.WebFileId, Remoting.JALMETO.Update.WebFile).ErrStates.AuthenticationErr Then
                Return [To].Language("Der Lizenzserver hat die Aktivierung abgelehnt", "Il server delle licenze ha rifiutato l'attivazione", "The license server refused the activation")
            Else
                Return [To].Language("Temporäre Demo-Lizenz (nicht aktiviert)", "Licenza demo temporanea (non attivata)", "Temporary demo license (not activated)")
            End If
        End Function
    End Class

    ''' <summary>
    ''' The licence state read from the server's "Base" folder.
    ''' </summary>
    Public Class AIBase
        Inherits AIBaseLic

        Public Sub New(Context As Control.AITextControlContext, BaseCode As String)
            MyBase.New(Context, BaseCode)
        End Sub
    End Class
End Namespace
