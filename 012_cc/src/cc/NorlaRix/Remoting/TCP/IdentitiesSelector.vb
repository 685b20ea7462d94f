' Shows the identities reported by an ApplicationClient as ListView rows with text, computer, time
' since login and login time. SetData(client) must come first, because it stores the client that
' the timer refresh and SelectedIdentities later call. After each fill, a 6-second timer fetches
' the identities again, drops rows whose Name is gone, refreshes the elapsed times and appends new
' names. Row check states feed HasSelection, SelectedIdentities and the check events.
Imports System.ComponentModel

Namespace cc.NorlaRix.Remoting.TCP

  Public Class IdentitiesSelector

    Private ApplicationClient As ApplicationClient
    Private WithEvents Timer As New Timer()

#Region "Items"

    ''' <summary>
    ''' Each row keeps its Identity, so refresh and selection can match rows by Name.
    ''' </summary>
    Private Class Item
      Inherits ListViewItem

      Public ReadOnly Identity As Identity

      Public Sub New(ByVal Identity As Identity)
        Me.Identity = Identity
        Me.Text = Identity.Text
        Me.SubItems.Add(Identity.ComputerName)
        Me.SubItems.Add(GetTime())
        Me.SubItems.Add(Identity.LoginTime.ToShortDateString & " " & Identity.LoginTime.ToShortTimeString)
      End Sub

      Public Sub Update()
        ' SubItems(0) is the row's own text, so index 2 is the elapsed-time column added third in
        ' New.
        Me.SubItems.Item(2).Text = GetTime()
      End Sub

      Private Function GetTime() As String
        ' Shows hours, minutes and seconds with at least two digits each. For example, 1 h 5 min 9 s since
        ' login gives 01:05:09.
        Dim Duration As TimeSpan = Now - Me.Identity.LoginTime
        ' Whole days are folded into the hours, so 1 day 3 h 4 min 5 s gives 27:04:05.
        Return (Duration.Days * 24 + Duration.Hours).ToString("00") & ":" & Duration.Minutes.ToString("00") & ":" & Duration.Seconds.ToString("00")
      End Function

    End Class

#End Region

#Region "Constructor"

    Public Sub New()
      Me.InitializeComponent()
    End Sub

#End Region

#Region "Fill"

    Public Sub Fill()
      Me.cText.Text = cc.To.Language("Anwender", "Utente", "User")
      Me.cComputer.Text = cc.To.Language("Computer", "Computer", "Computer")
      Me.cLoginTime.Text = cc.To.Language("Login Zeit", "Tempo login", "Login time")
      Me.cSince.Text = cc.To.Language("Seit", "Dalle", "Since")
    End Sub

#End Region

#Region "Set Data"

    Public Sub Clear()
      Me.ListView1.Items.Clear()
      ' Stopping the timer here means no refresh runs on an emptied list; after Clear it runs
      ' again only once SetData refills it.
      Me.Timer.Stop()
    End Sub

    Public Sub SetData(ByVal ApplicationClient As ApplicationClient)
      Me.ApplicationClient = ApplicationClient
      ' When the client returns Nothing, the list is emptied and the timer stays stopped.
      Dim Identities As Identities = ApplicationClient.GetIdentities()
      If Identities IsNot Nothing Then
        My.ServerMaster.Log("GetIdentities", CStr(Identities.Count))
        My.ServerMaster.Log("GetIdentitiesText", Identities.ToString())
        Me.SetData(Identities)
      Else
        My.ServerMaster.Log("GetIdentitiesId", "Nothing")
        Me.Clear()
      End If
    End Sub

    Private Sub SetData(ByVal Identities As Identities)
      ' Clearing first keeps repeated calls from duplicating rows.
      Me.Clear()
      For Each Identity As Identity In Identities
        Me.ListView1.Items.Add(New TCP.IdentitiesSelector.Item(Identity))
      Next
      Me.Timer.Interval = 6000
      Me.Timer.Start()

    End Sub

#End Region


#Region "Selection"


    Public Sub CheckAll()
      Me.CheckAll(True)
    End Sub

    Public Sub UncheckAll()
      Me.CheckAll(False)
    End Sub

    Private Sub CheckAll(ByVal Value As Boolean)
      For Each Item As Item In ListView1.Items
        Item.Checked = Value
      Next
    End Sub

#End Region

#Region "UpdateIdentities by Timer"

    Private Sub UpdateIdentities()
      ' The timer is paused while the server is queried so ticks cannot overlap. It is restarted
      ' at the end even when the result is Nothing or an exception was logged.
      Me.Timer.Stop()
      Dim Identities As Identities = Me.ApplicationClient.GetIdentities()
      If Identities IsNot Nothing Then

        Try


          'Remove all disconnected users and update the time of the others
          Dim HasRemove As Boolean
          ' A row cannot be removed while Items is being enumerated, so the scan stops after one
          ' removal and starts over. With rows A, B, C and B gone, pass one updates A and removes
          ' B, and pass two updates A and C.
          Do
            HasRemove = False
            For Each Item As Item In ListView1.Items
              If Not Identities.Contains(Item.Identity.Name) Then
                Me.ListView1.Items.Remove(Item)
                HasRemove = True
                Exit For
              End If
              Item.Update()
            Next
          Loop While HasRemove

          'Add all connected users
          For Each Identity In Identities
            ' Existing rows are matched by Name and keep the Identity object they were created
            ' with. Only names not yet listed are appended.
            Dim HasIdentity As Boolean = False
            For Each Item As Item In ListView1.Items
              If Item.Identity.Name = Identity.Name Then
                HasIdentity = True
                Exit For
              End If
            Next
            If Not HasIdentity Then
              Me.ListView1.Items.Add(New Item(Identity))
            End If
          Next


        Catch ex As Exception
          My.ServerMaster.Log("UpdateIdentities", ex.ToString())
        End Try


      End If


      Me.Timer.Start()
    End Sub

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
      Me.UpdateIdentities()
    End Sub

    Private Sub IdentitiesSelector_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
      Me.Timer.Stop()
      Me.Timer.Dispose()
    End Sub

#End Region

#Region "IsSelectable"

    ''' <summary>
    ''' Maps straight to the ListView check boxes.
    ''' </summary>
    <Browsable(True), Category("Behavior")> _
    Public Property IsSelectable() As Boolean
      Get
        Return Me.ListView1.CheckBoxes
      End Get
      Set(ByVal value As Boolean)
        Me.ListView1.CheckBoxes = value
      End Set
    End Property

#End Region

#Region "Selected"

    Public ReadOnly Property HasSelection() As Boolean
      Get
        For Each Item As Item In Me.ListView1.Items
          If Item.Checked Then
            Return True
          End If
        Next
        Return False
      End Get
    End Property

    ''' <summary>
    ''' The result is a new Identities bound to the client's Server, holding the checked rows in
    ''' list order. SetData must have run first.
    ''' </summary>
    Public ReadOnly Property SelectedIdentities() As Identities
      Get
        Dim Result As New Identities(Me.ApplicationClient.Server)
        For Each Item As Item In Me.ListView1.Items
          If Item.Checked Then
            Result.Add(Item.Identity)
          End If
        Next
        Return Result
      End Get
    End Property

#End Region

#Region "Events"

    Public Event AfterIdentyCheck(ByVal sender As Object, ByVal e As IdentityEventArgs)
    Public Event AfterIdentyUncheck(ByVal sender As Object, ByVal e As IdentityEventArgs)
    Public Event AfterSelectionChange(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Each check change raises AfterSelectionChange first and then the check or uncheck event, so
    ''' CheckAll raises them once per row.
    ''' </summary>
    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
      RaiseEvent AfterSelectionChange(Me, New System.EventArgs())
      Dim Item As Item = e.Item
      If Item.Checked Then
        RaiseEvent AfterIdentyCheck(Me, New IdentityEventArgs(Item.Identity))
      Else
        RaiseEvent AfterIdentyUncheck(Me, New IdentityEventArgs(Item.Identity))
      End If
    End Sub

#End Region

  End Class

End Namespace
