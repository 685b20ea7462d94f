' Holds the state of one bar item (text, image, checked, enabled, visible, grouping, style, tip
' text, hosted control) and mirrors it onto an optional bound object of any type. Most property
' setters store the value in their field, then, if a bound object is set, assign the same member
' on it through late binding inside a Try that discards any exception, and then raise the matching
' changed event. Assigning BoundItem copies the current values onto the new object in one pass.
' Child items live in a lazily created BarItemItems list whose add, assign and remove
' notifications are re-raised as BarAdded, BarAssigned and BarRemoved with this item as sender.
Imports cc.NorlaRix.Cln
Namespace Bar
Public Class BarItem
		Implements IBarItem

#Region "Privates"
	Private mChecked As Boolean
	Private mEnabled As Boolean = True
  Private mImage As Image
  Private mName As String
  ''' <summary>
  ''' Declared WithEvents so the three mBarItems_ handlers below stay attached to whichever list
  ''' this field holds, including one swapped in by SetSubItems.
  ''' </summary>
  Private WithEvents mBarItems As BarItemItems
	Private mText As String
  Private mVisible As Boolean = True
	Private mBeginGroup As Boolean
  Private mImagePosition As ImagePosition
  Private mItemStyle As ItemStyles
  Private mTipText As String
	Private mControl As System.Windows.Forms.Control

#End Region

#Region "Construtor"
  Public Sub New(ByVal Name As String)
    mName = Name
  End Sub

  Public Sub New(ByVal Name As String, ByVal Text As String)
    mName = Name
    mText = Text
  End Sub

  Public Sub New(ByVal Name As String, ByVal Text As String, ByVal Image As Image)
    mName = Name
    mText = Text
    mImage = Image
  End Sub

#End Region

#Region "Properties"
  Public Property Checked As Boolean Implements IBarItem.Checked
		Get
			Return mChecked
		End Get
		Set(ByVal value As Boolean)
			mChecked = value
			' Pushes the value onto the bound object by late binding; if that object lacks the
			' member or rejects the value, the exception is swallowed and the local value still
			' stands.
			If mBoundItem IsNot Nothing Then
				Try
					mBoundItem.checked = value
				Catch ex As Exception
				End Try
			End If
			' Raised on every assignment, even when the new value equals the old one.
			RaiseEvent CheckedChanged(Me, Args)
		End Set
	End Property

  Public Property Enabled As Boolean Implements IBarItem.Enabled
		Get
			Return mEnabled
		End Get
		Set(ByVal value As Boolean)
			mEnabled = value
			If mBoundItem IsNot Nothing Then
				Try
					mBoundItem.Enabled = value
				Catch ex As Exception
				End Try
			End If
			RaiseEvent EnabledChanged(Me, Args)
		End Set
	End Property

	Public Property Image As Image Implements IBarItem.Image
		Get
			Return mImage
		End Get
		Set(ByVal value As Image)
			mImage = value
			If mBoundItem IsNot Nothing Then
				Try
					mBoundItem.Image = value
				Catch ex As Exception
				End Try
			End If
      RaiseEvent ImageChanged(Me, Args)
    End Set
  End Property

	Public ReadOnly Property Name As String Implements IBarItem.Name
		Get
			Return mName
		End Get

	End Property

  Public ReadOnly Property SubItems As BarItemItems Implements IBarItem.SubItems
    Get
      ' Created on first read with this item as owner, so an item that never has children
      ' allocates no list.
      If mBarItems Is Nothing Then
        mBarItems = New BarItemItems(Me)
      End If
      Return mBarItems
    End Get
  End Property

  ''' <summary>
  ''' Assigning the WithEvents field moves the handlers to the new list, so the old list no longer
  ''' forwards its changes.
  ''' </summary>
  Protected Sub SetSubItems(ByVal SubItems As BarItemItems)
    mBarItems = SubItems
  End Sub

  Public Property Text As String Implements IBarItem.Text
		Get
			Return mText
		End Get
		Set(ByVal value As String)
			mText = value
			If mBoundItem IsNot Nothing Then
				Try
					mBoundItem.Text = value
				Catch ex As Exception
				End Try
      End If
      RaiseEvent TextChanged(Me, Args)
    End Set
  End Property

  Public Property Visible As Boolean Implements IBarItem.Visible
    Get
      Return mVisible
    End Get
    Set(ByVal value As Boolean)
      mVisible = value
      If mBoundItem IsNot Nothing Then
        Try
          mBoundItem.Visible = value
        Catch ex As Exception
        End Try
      End If
      RaiseEvent VisibleChanged(Me, Args)
    End Set

  End Property

  ''' <summary>
  ''' Pushed to the bound object like the other properties, but no changed event is raised.
  ''' </summary>
  Public Property BeginGroup As Boolean Implements IBarItem.BeginGroup
    Get
      Return mBeginGroup
    End Get
    Set(ByVal value As Boolean)
      mBeginGroup = value
      If mBoundItem IsNot Nothing Then
        Try
          mBoundItem.BeginGroup = value
        Catch ex As Exception
        End Try
      End If
    End Set
  End Property

  ''' <summary>
  ''' Kept only locally: neither this setter nor BoundItem passes it to the bound object, and no
  ''' event is raised.
  ''' </summary>
  Public Property ImagePosition As ImagePosition Implements IBarItem.ImagePosition
    Get
      Return mImagePosition

    End Get
    Set(ByVal value As ImagePosition)
      mImagePosition = value
    End Set
  End Property

  ''' <summary>
  ''' The bound object receives this value under the member name ButtonStyle rather than ItemStyle;
  ''' it is not part of IBarItem, so it is reachable only through a BarItem reference.
  ''' </summary>
  Public Property ItemStyle As ItemStyles
    Get
      Return mItemStyle
    End Get
    Set(ByVal value As ItemStyles)
      mItemStyle = value
      If mBoundItem IsNot Nothing Then
        Try
          mBoundItem.ButtonStyle = value
        Catch ex As Exception
        End Try
      End If
      RaiseEvent ItemStyleChanged(Me, Args)
  End Set
  End Property

  ''' <summary>
  ''' Like ImagePosition, stored only in the field; the bound object never receives it and no event
  ''' fires.
  ''' </summary>
  Public Property TipText As String Implements IBarItem.TipText
    Get
      Return mTipText
    End Get
    Set(ByVal value As String)
      mTipText = value
    End Set
  End Property

  Public Property Control As System.Windows.Forms.Control Implements IBarItem.Control
    Get
      Return mControl
    End Get
    Set(ByVal value As System.Windows.Forms.Control)
      mControl = value
      ' No null check comes before this call; with no bound object the late-bound assignment
      ' throws, the Catch absorbs it, and ControlChanged is still raised.
      Try
        mBoundItem.control = value
      Catch ex As Exception
      End Try
      RaiseEvent ControlChanged(Me, Args)
    End Set
  End Property


#End Region

#Region "Events"
  Public Event ControlChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs) Implements IBarItem.ControlChanged

  Public Event CheckedChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs) Implements IBarItem.CheckedChanged

  Public Event EnabledChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs) Implements IBarItem.EnabledChanged

  Public Event ImageChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs) Implements IBarItem.ImageChanged

  Public Event TextChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs) Implements IBarItem.TextChanged

  Public Event VisibleChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs) Implements IBarItem.VisibleChanged

  Public Event BarAdded(ByVal Sender As Object, ByVal e As BarSubItemEventArgs) Implements IBarItem.BarAdded

  Public Event BarAssigned(ByVal Sender As Object, ByVal e As BarSubItemEventArgs) Implements IBarItem.BarAssigned

  Public Event BarRemoved(ByVal Sender As Object, ByVal e As BarSubItemEventArgs) Implements IBarItem.BarRemoved

  Public Event ItemStyleChanged(ByVal Sender As Object, ByVal e As BarItemEventArgs) Implements IBarItem.ItemStyleChanged

#End Region

#Region "Methods"
  ''' <summary>
  ''' Builds a fresh BarItemEventArgs naming this item for each raised event, so handlers never
  ''' share an instance.
  ''' </summary>
  Private Function Args() As BarItemEventArgs
    Return New BarItemEventArgs(Me)
  End Function

  ''' <summary>
  ''' Re-raises the child list's notification with this item as sender and the affected child as
  ''' Item, so listeners need only subscribe to the parent.
  ''' </summary>
  Private Sub mBarItems_ItemAdded(ByVal sender As Object, ByVal e As GenericListEventArgs(Of IBarItem)) Handles mBarItems.ItemAdded
    RaiseEvent BarAdded(Me, New BarSubItemEventArgs(Me, e.Item))
  End Sub

  Private Sub mBarItems_ItemAssigned(ByVal sender As Object, ByVal e As GenericListEventArgs(Of IBarItem)) Handles mBarItems.ItemAssigned
    RaiseEvent BarAssigned(Me, New BarSubItemEventArgs(Me, e.Item))

  End Sub

  Private Sub mBarItems_ItemRemoved(ByVal sender As Object, ByVal e As GenericListEventArgs(Of IBarItem)) Handles mBarItems.ItemRemoved
    RaiseEvent BarRemoved(Me, New BarSubItemEventArgs(Me, e.Item))

  End Sub
#End Region

  ''' <summary>
  ''' Typed Object so any element exposing members with these names can be bound; the calls resolve
  ''' at run time, where Visual Basic matches member names without regard to case, which lets
  ''' spellings such as checked and buttonstyle work.
  ''' </summary>
  Private mBoundItem As Object
  Public Property BoundItem As Object Implements IBarItem.BoundItem
    Get
      Return mBoundItem
    End Get
    Set(ByVal value As Object)
      ' Each member is copied in its own Try so one unsupported member does not stop the rest;
      ' ImagePosition and TipText are not copied and no changed events are raised. Setting Nothing
      ' only clears the field and leaves the previous object as it was.
      mBoundItem = value
      If mBoundItem IsNot Nothing Then
        Try
          mBoundItem.Text = Text
        Catch ex As Exception
        End Try
        Try
          mBoundItem.image = Image
        Catch ex As Exception
        End Try

        Try
          mBoundItem.checked = Checked
        Catch ex As Exception
        End Try

        Try
          mBoundItem.visible = Visible
        Catch ex As Exception
        End Try

        Try
          mBoundItem.enabled = Enabled
        Catch ex As Exception
        End Try

        Try
          mBoundItem.BeginGroup = BeginGroup
        Catch ex As Exception
        End Try

        Try
          mBoundItem.buttonstyle = ItemStyle
        Catch ex As Exception
        End Try

        Try
          mBoundItem.control = Control
        Catch ex As Exception
        End Try


      End If
    End Set
  End Property

End Class
End Namespace
