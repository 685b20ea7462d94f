Imports cc.NorlaRix.Data

Namespace NorlaRix.Net

  ''' <summary>
  ''' Event ausgelöst immer bevor die Mail versendet wird
  ''' </summary>
  Public Class MailEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' von Adresse
    ''' </summary>
    Public OfAdress As EmailAddress
    ''' <summary>
    ''' Liste der Empfänger-Adressen
    ''' </summary>
    Public ToAdresses As New EmailAddresses
    ''' <summary>
    ''' Betreff des Textes
    ''' </summary>
    Public SubjectText As String
    ''' <summary>
    ''' Text wie er normal angezeigt wird
    ''' </summary>
    Public BodyTxt As String
    ''' <summary>
    ''' etxt wie er als HTML angezeigt wird
    ''' </summary>
    Public BodyHtml As String
    ''' <summary>
    ''' Liste der Anlagen
    ''' </summary>
    Public ReadOnly Attachments As New cc.NorlaRix.Data.Files
    ''' <summary>
    ''' Definiert, dass die Nachricht bereits an dieser
    ''' Stelle behandelt wurde, dann wird kein SMTP-Code
    ''' ausgeführt
    ''' </summary>
    Public Handled As Boolean

    Private mValues As Bag
    Public Tag As Object
    ''' <summary>
    ''' Liste unbekannter Parameter
    ''' </summary>
    Public ReadOnly Property Values() As Bag
      Get
        ' Values is created on first read, so the property never returns Nothing; the backing
        ' field stays Nothing until then.
        If (mValues Is Nothing) Then
          mValues = New Bag()
        End If
        Return mValues
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Only the before-send arguments carry Cancel; the after-send base class has Handled but no way
  ''' to cancel.
  ''' </summary>
  Public Class MailBeforeEventArgs
    Inherits MailEventArgs
    ''' <summary>
    ''' Breicht Ausführen ab
    ''' </summary>
    Public Cancel As Boolean

  End Class

End Namespace
