' Models a bar that holds a name, text, image and checked, enabled and visible state, and can be
' tied to any object through BoundItem. Each property setter stores the value, copies it to the
' bound object by late binding, then raises the matching change event. Setting BoundItem copies
' the current state onto the new object, so later setters only need to send single changes. The
' bar's child list is a BarItems collection. Bar listens to that list and re-raises its add,
' assign and remove events as BarAdded, BarAssigned and BarRemoved. Those events carry
' BarItemsEventArgs, which hold both the bar and the affected item.
Imports cc.NorlaRix.Control
Imports cc.NorlaRix.Cln
Imports System.ComponentModel
Imports System.Drawing

Namespace Global.cc.NorlaRix.Control.Bar
#Region "Bar"
  Public Class Bar
    Implements IBar
    Dim mChecked As Boolean
    Dim mEnabled As Boolean = True
    Dim mImage As Image
    Dim mName As String
    ''' <summary>
    ''' WithEvents lets the Handles clauses below relay this list's events. Assigning a new list
    ''' detaches the handlers from the old one and attaches them to the new one.
    ''' </summary>
    Private WithEvents mBarItems As BarItems
    Dim mText As String
    Dim mVisible As Boolean = True

    Public Event CheckedChanged(ByVal Sender As Object, ByVal Args As BarEventArgs) Implements IBar.CheckedChanged
    Public Event EnabledChanged(ByVal Sender As Object, ByVal Args As BarEventArgs) Implements IBar.EnabledChanged
    Public Event ImageChanged(ByVal Sender As Object, ByVal Args As BarEventArgs) Implements IBar.ImageChanged
    Public Event TextChanged(ByVal Sender As Object, ByVal Args As BarEventArgs) Implements IBar.TextChanged
    Public Event VisibleChanged(ByVal Sender As Object, ByVal Args As BarEventArgs) Implements IBar.VisibleChanged
    Public Event BarAdded(ByVal Sender As Object, ByVal Args As BarItemsEventArgs) Implements IBar.BarAdded
    Public Event BarAssigned(ByVal Sender As Object, ByVal Args As BarItemsEventArgs) Implements IBar.BarAssigned
    Public Event BarRemoved(ByVal Sender As Object, ByVal Args As BarItemsEventArgs) Implements IBar.BarRemoved

    Public Sub New(ByVal Name As String)
      mName = Name
    End Sub
    Public Sub New(ByVal Name As String, ByVal Text As String)
      mName = Name
      mText = Text
    End Sub
    Public Sub New(ByVal Name As String, ByVal Text As String, ByVal Image As Drawing.Image)
      mName = Name
      mText = Text
      mImage = Image
    End Sub

    Public Property Checked() As Boolean Implements IBar.Checked
      Get
        Return mChecked
      End Get
      Set(ByVal Value As Boolean)
        ' The Checked, Enabled, Image, Text and Visible setters all follow the same pattern. The
        ' field is updated first, so the bar's own state changes even if the bound object rejects
        ' the value.
        mChecked = Value
        If (mBoundItem IsNot Nothing) Then
          ' mBoundItem is typed Object, so the member is found by name at run time. A missing
          ' member or a wrong value type throws, and that exception is swallowed here.
          Try : mBoundItem.[checked] = Value
          Catch Exc As Exception : End Try
        End If
        ' The event is raised on every assignment, even when Value equals the old value, and each
        ' raise builds a fresh BarEventArgs.
        RaiseEvent CheckedChanged(Me, Args())
      End Set
    End Property
    Public Property Enabled() As Boolean Implements IBar.Enabled
      Get
        Return mEnabled
      End Get
      Set(ByVal Value As Boolean)
        mEnabled = Value
        If (mBoundItem IsNot Nothing) Then
          Try : mBoundItem.[enabled] = Value
          Catch Exc As Exception : End Try
        End If
        RaiseEvent EnabledChanged(Me, Args())
      End Set
    End Property
    Public Property Image() As Drawing.Image Implements IBar.Image
      Get
        Return mImage
      End Get
      Set(ByVal Value As Drawing.Image)
        mImage = Value
        If (mBoundItem IsNot Nothing) Then
          Try : mBoundItem.[image] = Value
          Catch Exc As Exception : End Try
        End If
        RaiseEvent ImageChanged(Me, Args())
      End Set
    End Property
    Public ReadOnly Property Name() As String Implements IBar.Name
      Get
        Return mName
      End Get
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public ReadOnly Property Items() As BarItems Implements IBar.Items
      Get
        ' The list is created on first read with this bar as owner. Until then no list exists, so
        ' none of the relayed item events can fire.
        If mBarItems Is Nothing Then mBarItems = New BarItems(Me)
        Return mBarItems
      End Get
    End Property
    ''' <summary>
    ''' Lets a subclass swap the list. Events from the replaced list stop being relayed. Passing
    ''' Nothing makes the next Items read build a fresh empty list.
    ''' </summary>
    Protected Sub SetBarItems(ByVal BarItems As BarItems)
      mBarItems = BarItems
    End Sub
    Public Property Text() As String Implements IBar.Text
      Get
        Return mText
      End Get
      Set(ByVal Value As String)
        mText = Value
        If (mBoundItem IsNot Nothing) Then
          Try : mBoundItem.[text] = Value
          Catch Exc As Exception : End Try
        End If
        RaiseEvent TextChanged(Me, Args())
      End Set
    End Property
    Public Property Visible() As Boolean Implements IBar.Visible
      Get
        Return mVisible
      End Get
      Set(ByVal Value As Boolean)
        mVisible = Value
        If (mBoundItem IsNot Nothing) Then
          Try : mBoundItem.[visible] = Value
          Catch Exc As Exception : End Try
        End If
        RaiseEvent VisibleChanged(Me, Args())
      End Set
    End Property

    Private Function Args() As BarEventArgs
      Return New BarEventArgs(Me)
    End Function

    ''' <summary>
    ''' The item comes from the list's event args and is wrapped with this bar as both sender and
    ''' Bar.
    ''' </summary>
    Private Sub mBarItems_ItemAdded(ByVal sender As Object, ByVal e As GenericListEventArgs(Of IBarItem)) Handles mBarItems.ItemAdded
      RaiseEvent BarAdded(Me, New BarItemsEventArgs(Me, e.Item))
    End Sub
    Private Sub mBarItems_ItemAssigned(ByVal sender As Object, ByVal e As GenericListEventArgs(Of IBarItem)) Handles mBarItems.ItemAssigned
      RaiseEvent BarAssigned(Me, New BarItemsEventArgs(Me, e.Item))
    End Sub
    Private Sub mBarItems_ItemRemoved(ByVal sender As Object, ByVal e As GenericListEventArgs(Of IBarItem)) Handles mBarItems.ItemRemoved
      RaiseEvent BarRemoved(Me, New BarItemsEventArgs(Me, e.Item))
    End Sub

    ''' <summary>
    ''' This can be any object. The setters only write to it when it is not Nothing.
    ''' </summary>
    Dim mBoundItem As Object

    Public Property BoundItem() As Object Implements IBar.BoundItem
      Get
        Return mBoundItem
      End Get
      Set(ByVal Value As Object)
        ' Setting Nothing just drops the link and leaves the old object as it was. The Name
        ' property is never copied.
        mBoundItem = Value
        If (Value IsNot Nothing) Then
          ' Each member is copied in its own Try, in the order Text, Image, Checked, Visible,
          ' Enabled. An object that lacks, say, an image member still gets the other four values.
          Try : mBoundItem.Text = Text
          Catch Exc As Exception : End Try
          Try : mBoundItem.image = Image
          Catch Exc As Exception : End Try
          Try : mBoundItem.checked = Checked
          Catch Exc As Exception : End Try
          Try : mBoundItem.visible = Visible
          Catch Exc As Exception : End Try
          Try : mBoundItem.enabled = Enabled
          Catch Exc As Exception : End Try
        End If
      End Set
    End Property
  End Class
#End Region

#Region "BarItems"
  ''' <summary>
  ''' Holds the IBarItem children of one bar. The owner is fixed at construction and exposed
  ''' read-only.
  ''' </summary>
  Public Class BarItems
    Inherits GenericList(Of IBarItem)
    Dim mBar As IBar

    Public Sub New(ByVal Bar As IBar)
      mBar = Bar
    End Sub
    Public ReadOnly Property Bar() As IBar
      Get
        Return mBar
      End Get
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overloads Sub Clear()
      MyBase.Clear()
    End Sub
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overloads Sub Sort()
      MyBase.Sort()
    End Sub
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Overloads Sub Sort(ByVal Comparer As System.Collections.Generic.IComparer(Of IBar))
      MyBase.Sort(Comparer)
    End Sub

  End Class
#End Region

#Region "EventArgs"
  ''' <summary>
  ''' Carries the bar whose property changed. It is passed to the CheckedChanged, EnabledChanged,
  ''' ImageChanged, TextChanged and VisibleChanged handlers.
  ''' </summary>
  Public Class BarEventArgs
    Inherits EventArgs
    Dim mBar As IBar
    Public Sub New(ByVal Bar As IBar)
      mBar = Bar
    End Sub

    Public ReadOnly Property Bar() As IBar
      Get
        Return mBar
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Extends BarEventArgs with the list item that was added, assigned or removed.
  ''' </summary>
  Public Class BarItemsEventArgs
    Inherits BarEventArgs
    Dim mItem As IBarItem
    Public Sub New(ByVal Bar As IBar, ByVal Item As IBarItem)
      MyBase.New(Bar)
      mItem = Item
    End Sub
    Public ReadOnly Property Item() As IBarItem
      Get
        Return mItem
      End Get
    End Property
  End Class
#End Region

End Namespace
