Namespace cc.NorlaRix.Remoting.TCP

  ''' <summary>
  ''' Collection of identity names
  ''' </summary>
  ''' <remarks>See: System.Collections.Generic.List(Of String)</remarks>
  <Serializable()>
  Public Class IdentityNames
    Inherits Global.System.Collections.Generic.List(Of String)

#Region "Constructors"

    ''' <summary>
    ''' Creates an empty ordered collection of identity names
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Creates an ordered collection of identity names
    ''' </summary>
    ''' <param name="Identities">A collection where the identity names will be taken from.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Identities As Identities)
      ' Only stores the owner, which ToString uses. The list starts empty and no names are taken
      ' from the owner.
      Me.Identities = Identities
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The owner collection of identity names
    ''' </summary>
    ''' <remarks>If owned by a collection of identities, ToString() returns also the user friendly names</remarks>
    Public ReadOnly Identities As Identities

#End Region

#Region "string"

    ''' <summary>
    ''' Serializes the collection of identity names as string representation
    ''' </summary>
    ''' <returns>A concatenation of identity names delimited by vbCrLf</returns>
    ''' <remarks></remarks>
    Public Overloads Function ToString() As String
      ' Example: with names id1 and id2, where the owner holds id2 with Text Desk, the result is
      ' id1, a line break, then "id2 Desk". An empty list gives an empty string. Overloads hides
      ' Object.ToString, so calls through an Object or List reference do not reach this.
      Dim Result As String = ""
      For Each IdentityName As String In Me
        ' Any non-empty string compares greater than the empty string, so the separator goes
        ' before every entry but the first.
        If Result > "" Then Result &= vbCrLf
        If Me.Identities Is Nothing OrElse Not Me.Identities.Contains(IdentityName) Then
          Result &= IdentityName

        Else
          Result &= IdentityName + " " + Me.Identities(IdentityName).Text
        End If
      Next
      Return Result
    End Function

#End Region


  End Class

  ''' <summary>
  ''' Evnet arguments for a message 
  ''' </summary>
  ''' <remarks>Used by a sesson object for the AfterSendMessage and BeforeSendMessage() events</remarks>
  <Serializable()>
  Public Class IdentitiesMessageEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Creates an instance from <see cref="IdentitiesMessageEventArgs"/>
    ''' </summary>
    ''' <param name="Recepients">Collection of identity names who must recieve the <paramref name="Message"/></param>
    ''' <param name="Message">The message to send to the <paramref name="Recepients"/></param>
    Public Sub New(ByVal Recepients As IdentityNames, ByVal Message As Message)
      Me.Recepients = Recepients
      Me.Message = Message
    End Sub

    ''' <summary>
    ''' Gets the collection of identity names who must recieve the <see cref="Message"/>
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Recepients As IdentityNames

    ''' <summary>
    ''' Gets the message to send to the <see cref="Recepients"/>
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Message As Message

  End Class

  ''' <summary>
  ''' Evnet arguments for a message 
  ''' </summary>
  ''' <remarks>Used by a sesson object for the AfterSendMessage and BeforeSendMessage() events</remarks>
  <Serializable()>
  Public Class IdentitiesMessageBeforeEventArgs
    Inherits IdentitiesMessageEventArgs

    Public Sub New(ByVal Recepients As IdentityNames, ByVal Message As Message)
      MyBase.New(Recepients, Message)
    End Sub

    ''' <summary>
    ''' False unless a handler sets it to True.
    ''' </summary>
    Public Cancel As Boolean

  End Class

  ''' <summary>
  ''' The identities logged in at an ApplicationServer, looked up by their Name.
  ''' </summary>
  ''' <remarks>Travels by value to the clients, which list it (IdentitiesSelector).</remarks>
  <Serializable()>
  Public Class Identities
    Inherits Global.System.Collections.Generic.List(Of Identity)

    <NonSerialized()>
    Public ReadOnly Server As ApplicationServer

    Public Sub New(ByVal Server As ApplicationServer)
      Me.Server = Server
    End Sub

    ''' <summary>
    ''' Adds the identity, or takes the place of the one with its Name, and stamps its login time.
    ''' </summary>
    Public Sub Login(ByVal Identity As Identity)
      SyncLock Me
        Dim Known As Identity = Me.Item(Identity.Name)
        If Known IsNot Nothing Then MyBase.Remove(Known)
        Identity.LoginTime = Now
        MyBase.Add(Identity)
      End SyncLock
    End Sub

    Public Overloads Function Contains(ByVal Name As String) As Boolean
      Return Me.Item(Name) IsNot Nothing
    End Function

    Default Public Overloads ReadOnly Property Item(ByVal Name As String) As Identity
      Get
        For Each Identity As Identity In Me.ToArray()
          If Identity.Name = Name Then Return Identity
        Next
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Drops the messages queued for each identity that are older than Mins minutes.
    ''' </summary>
    Public Sub ClearMessages(ByVal Mins As Integer)
      Dim Limit As Date = Now.AddMinutes(-Mins)
      For Each Identity As Identity In Me.ToArray()
        If Identity.HasDatas Then
          Identity.Datas.RemoveAll(Function(Data) TypeOf Data.Value Is Message AndAlso CType(Data.Value, Message).Time < Limit)
        End If
      Next
    End Sub

    ''' <summary>
    ''' The names and texts of the identities, one a line.
    ''' </summary>
    Public Overrides Function ToString() As String
      Dim Result As String = ""
      For Each Identity As Identity In Me.ToArray()
        If Result > "" Then Result &= vbCrLf
        Result &= Identity.Name + " " + Identity.Text
      Next
      Return Result
    End Function

  End Class

End Namespace
