Namespace cc.NorlaRix.Remoting.TCP

  ''' <summary>
  ''' Represents a communication identification of an Application.Client
  ''' </summary>
  ''' <remarks>
  ''' Every Application.Client has his own Identity by login in through the BroadcastAdapter
  ''' </remarks>
  <Serializable()>
  Public Class Identity

    ''' <summary>
    ''' Since the class is &lt;Serializable()&gt;, these fields and mDatas travel with an instance
    ''' when it is serialized.
    ''' </summary>
    Private mName As String
    Private mText As String
    Private mValues As cc.NorlaRix.Data.Bag
    Private mComputerName As String
    Private mUserName As String
    Private mLoginTime As DateTime

    ''' <summary>
    ''' Used for reconnection identification
    ''' </summary>
    ''' <remarks></remarks>
    Friend RefreshTime As DateTime

    ''' <summary>
    ''' Creates a new Instance of <see cref="Identity"/>
    ''' </summary>
    ''' <param name="Text">User friendly text for display identities</param>
    ''' <remarks>The Text property must be unique</remarks>
    Public Sub New(ByVal Text As String)
      ' Name gets a fresh id on every construction. ComputerName and UserName are read from the
      ' machine and user running this constructor, not passed in. Text is stored as given, and its
      ' uniqueness is not checked here.
      Me.mText = Text
      Me.mName = cc.Get.NewId()
      Me.mComputerName = Global.My.Computer.Name
      Me.mUserName = Global.My.User.Name
    End Sub

    ''' <summary>
    ''' Gets the identity name automatically created.
    ''' </summary>
    ''' <value>Read-Only</value>
    ''' <remarks>
    ''' Every identity name is globally unique and generated automatically
    ''' </remarks>
    Public ReadOnly Property Name() As String
      Get
        Return Me.mName
      End Get
    End Property

    ''' <summary>
    ''' Gets the user friendly text of the identity.
    ''' </summary>
    ''' <remarks>
    ''' The user friendly text is visible in selection lists.
    ''' </remarks>
    Public ReadOnly Property Text() As String
      Get
        Return Me.mText
      End Get
    End Property

    ''' <summary>
    ''' Gets a collection of values defined by an Application.Client
    ''' </summary>
    ''' <value>Always Serializable</value>
    ''' <remarks>
    ''' The bag is a collection items. Every item has a key and the value can be 
    ''' store any serializeable data.
    ''' The bag lets an Appication.Client define own properties and values that can
    ''' be accessed by the Application.Server. These flexibilty allows to create user
    ''' defined control changes where we don't have to change the signature of the
    ''' Application.Server.
    ''' </remarks>
    Public ReadOnly Property Values() As cc.NorlaRix.Data.Bag
      Get
        ' Created on first access, so this property never returns Nothing. An instance serialized
        ' before any access carries no bag, and the receiving side then starts with an empty one.
        If Me.mValues Is Nothing Then
          Me.mValues = New cc.NorlaRix.Data.Bag()
        End If
        Return Me.mValues
      End Get
    End Property

    ''' <summary>
    ''' Gets the name of the computer where the Application.Client is running on.
    ''' </summary>
    ''' <value>Read-Only</value>
    ''' <remarks></remarks>
    Public ReadOnly Property ComputerName() As String
      Get
        Return Me.mComputerName
      End Get
    End Property

    ''' <summary>
    ''' Gets the userr name of the computer where the Application.Client is running on.
    ''' </summary>
    ''' <value>Read-Only</value>
    ''' <remarks></remarks>
    Public ReadOnly Property UserName() As String
      Get
        Return Me.mUserName
      End Get
    End Property

    ''' <summary>
    ''' Gets or sets the time when the identity has been logged in.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LoginTime() As DateTime
      Get
        Return Me.mLoginTime
      End Get
      Set(ByVal Value As DateTime)
        ' Setting the login time also resets RefreshTime to the same moment, so any earlier
        ' RefreshTime is lost.
        Me.mLoginTime = Value
        Me.RefreshTime = Value
      End Set
    End Property




    Friend Sub ClearDatas()
      If Me.mDatas IsNot Nothing Then Me.mDatas.Clear()
    End Sub

    Friend ReadOnly Property HasDatas As Boolean
      Get
        ' Reads the field rather than Datas, so a check does not create an empty collection.
        Return Me.mDatas IsNot Nothing AndAlso Me.mDatas.Count > 0
      End Get
    End Property

    Private mDatas As TcpDatas
    Friend ReadOnly Property Datas As TcpDatas
      Get
        ' Created on first access, so this property never returns Nothing.
        If Me.mDatas Is Nothing Then
          Me.mDatas = New TcpDatas()
        End If
        Return Me.mDatas
      End Get
    End Property

  End Class

  ''' <summary>
  ''' <see cref="System.EventArgs"/> for Application.Client related events
  ''' </summary>
  ''' <remarks></remarks>
  Public Class IdentityEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Creates an instance of this class.
    ''' </summary>
    ''' <param name="Identity"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Identity As Identity)
      Me.Identity = Identity
    End Sub

    ''' <summary>
    ''' Gets the <see cref="Identity"/> of the Application.Client
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Identity As Identity

  End Class

  ''' <summary>
  ''' <see cref="System.EventArgs"/> for Application.Client 'Before' events
  ''' </summary>
  ''' <remarks></remarks>
  Public Class IdentityBeforeEventArgs
    Inherits IdentityEventArgs

    ''' <summary>
    ''' Creates an instance of this class
    ''' </summary>
    ''' <param name="Identity">The Application.Client <see cref="Identity"/></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Identity As Identity)
      MyBase.New(Identity)
    End Sub

    ''' <summary>
    ''' Gets or set a value whether the action, the object or the event shall be canceled.
    ''' </summary>
    ''' <remarks></remarks>
    Public Cancel As Boolean

  End Class

  ''' <summary>
  ''' Carries only an identity name, the value of Identity.Name, not the Identity itself.
  ''' </summary>
  Public Class IdentityNameEventArgs
    Inherits EventArgs

    Public Sub New(ByVal IdentityName As String)
      Me.IdentityName = IdentityName
    End Sub

    Public ReadOnly IdentityName As String

  End Class

  Public Class IdentityNameBeforeEventArgs
    Inherits IdentityNameEventArgs

    Public Sub New(ByVal IdentityName As String)
      MyBase.New(IdentityName)
    End Sub

    ''' <summary>
    ''' False unless a handler sets it to True.
    ''' </summary>
    Public Cancel As Boolean

  End Class

End Namespace
