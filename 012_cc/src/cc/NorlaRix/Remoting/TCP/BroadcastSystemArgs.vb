' Carries one system notice as a serializable object: a kind from BCSystemArgTypes plus an
' optional Identity and an optional Exception. Each constructor stamps a fresh Guid. All
' properties are read-only, so an instance keeps the values it was built with.
Namespace cc.NorlaRix.Remoting.TCP

  <Serializable()>
  Public Class BroadcastSystemArgs

#Region "Properties"

    ''' <summary>
    ''' A new Guid is made per instance, so two notices built from equal arguments still differ by
    ''' MessageId.
    ''' </summary>
    Private mId As Guid
    Private mType As BCSystemArgTypes
    Private mIdentity As TCP.Identity
    Private mEx As System.Exception

    ''' <summary>
    ''' Identity and Ex stay Nothing when a constructor does not take them.
    ''' </summary>
    Public Sub New(ByVal Type As BCSystemArgTypes)
      Me.mType = Type
      Me.mId = System.Guid.NewGuid()
    End Sub

    Public Sub New(ByVal Type As BCSystemArgTypes, ByVal Identity As Identity)
      Me.mType = Type
      Me.mIdentity = Identity
      Me.mId = System.Guid.NewGuid()
    End Sub

    Public Sub New(ByVal Type As BCSystemArgTypes, ByVal Ex As Exception)
      Me.mType = Type
      Me.mEx = Ex
      Me.mId = System.Guid.NewGuid()
    End Sub

    Public Sub New(ByVal Type As BCSystemArgTypes, ByVal Identity As Identity, ByVal Ex As Exception)
      Me.mType = Type
      Me.mIdentity = Identity
      Me.mEx = Ex
      Me.mId = System.Guid.NewGuid()
    End Sub

    Public ReadOnly Property MessageId() As Guid
      Get
        Return Me.mId
      End Get
    End Property

    Public ReadOnly Property Type() As BCSystemArgTypes
      Get
        Return Me.mType
      End Get
    End Property

    Public ReadOnly Property Identity() As Identity
      Get
        Return Me.mIdentity
      End Get
    End Property

    Public ReadOnly Property Ex() As System.Exception
      Get
        Return Me.mEx
      End Get
    End Property

#End Region

  End Class

End Namespace
