Namespace cc.My
  ''' <summary>
  ''' The remoting server's trace: ApplicationServer and its clients write their steps into the
  ''' application's log while the application logs.
  ''' </summary>
  Public Module ServerMaster

    Public Sub Log(ByVal Text As String, ByVal Value As String)
      cc.NorlaRix.Application.Log(Text, Value)
    End Sub

  End Module
End Namespace
