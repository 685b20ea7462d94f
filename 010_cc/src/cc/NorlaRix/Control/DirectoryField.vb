' A folder-picker field: a text box holding a folder path, plus one button that opens the folder
' and one that starts a folder selection. SelectDir picks a starting folder from the current text,
' DefaultDir and MasterLinkDir, raises a cancellable BeforeSelection, then asks D.ChooseDirName
' for a path. It writes the result into Text, optionally into LayoutMaster under LayoutName, and
' then raises AfterSelection. Each text change re-enables or disables the open button through
' HasValidDir, and focus changes report before/after text to an optional UnDoMaster.
Namespace cc.NorlaRix.Control

<System.ComponentModel.DefaultEvent("AfterSelection")> _
Public Class DirectoryField
  Implements Control.UnDo.IUndoableObject

  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    Me.ButtonCustom.DisplayPosition = 0
    Me.ButtonCustom2.DisplayPosition = 1
    Me.ButtonDropDown.Visible = False
    If Me.DesignMode Then License.Licenser(Of Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
    ' TextBox1 is assigned here so that its WithEvents Handles clause (PreviewKeyDown) is wired to
    ' the inner text box; without this, Enter would not start a selection.
    TextBox1 = Me.TextBox

  End Sub

  Private WithEvents TextBox1 As System.Windows.Forms.TextBox

  ''' <summary>
  ''' Tooltips are not set by the constructor, so callers must run Fill to get them; each call picks
  ''' the German, Italian or English text through [To].Language.
  ''' </summary>
  Public Sub Fill()

    Me.ButtonCustom.Tooltip = [To].Language("Ordner in Dateiexplorer öffnen", _
                                          "Apri cartella in Esplora files", "Show folder")

    Me.ButtonCustom2.Tooltip = [To].Language("Ordner auswählen", _
                                          "Seleziona cartella", "Select a folder")
  End Sub

  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility _
  (System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property SelectedDirName As String
    Get
      Return Me.Text
    End Get
    Set(ByVal value As String)
      Me.Text = value
    End Set
  End Property

  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility _
  (System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property SelectedDir As Data.Dir
    Get
      ' Any non-empty text yields a Dir. One cached instance is reused and its LongName is
      ' overwritten, so every caller gets the same object, which tracks the current text.
      If Me.Text > "" Then
        If Me.DesignMode Then License.Licenser(Of Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
        If mSelectedDir Is Nothing Then
          mSelectedDir = New Data.Dir(Me.Text)
        Else
          mSelectedDir.LongName = Me.Text
        End If
        Return mSelectedDir
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal value As Data.Dir)
      If value Is Nothing Then
        Me.Text = ""
      Else
        Me.Text = value.LongName
      End If
    End Set
  End Property
  Private mSelectedDir As Data.Dir

  ''' <summary>
  ''' Setting true also disables the select button and forces the Window back color, so a read-only
  ''' field keeps the look of an editable one.
  ''' </summary>
  <System.ComponentModel.Category("Advanced")> _
  <System.ComponentModel.Browsable(True)> _
  Public Property IsReadOnly As Boolean
    Get
      Return mIsReadOnly
    End Get
    Set(ByVal Value As Boolean)
      mIsReadOnly = Value
      Me.ReadOnly = Value
      Me.ButtonCustom2.Enabled = Not Value
      If Value = True Then
        Me.TextBox1.BackColor = SystemColors.Window
      End If
    End Set
  End Property

  Private mIsReadOnly As Boolean

  <System.ComponentModel.Category("Advanced")> _
  <System.ComponentModel.Browsable(True)> _
  Public Property IsAllowOpen As Boolean
    Get
      Return mIsAllowOpen
    End Get
    Set(ByVal Value As Boolean)
      mIsAllowOpen = Value
      Me.ButtonCustom.Visible = Value
    End Set
  End Property
  Private mIsAllowOpen As Boolean

  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility _
    (System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property DefaultDir As Data.Dir
    Get
      ' When LayoutName was set explicitly and a MasterLinkDir exists, a fresh value is read from
      ' LayoutMaster on every call and never cached. If it is not under MasterLinkDir
      ' (case-insensitive prefix check), a clone of MasterLinkDir is returned instead.
      If Me.mLayoutName > String.Empty AndAlso Me.MasterLinkDir IsNot Nothing Then
        Dim D As Data.Dir = cc.My.LayoutMaster.DefaultDirValue(Me.LayoutName)
        If Not D.LongName.ToLower.StartsWith(Me.MasterLinkDir.LongName.ToLower) Then
          D = Me.MasterLinkDir.Clone
        End If
        Return D
      ElseIf Me.mDefaultDir Is Nothing Then
        If Me.SelectedDir Is Nothing Then
          If Me.DesignMode Then License.Licenser(Of Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
          Me.mDefaultDir = cc.My.LayoutMaster.DefaultDirValue(Me.LayoutName)
        Else
          Me.mDefaultDir = New Data.Dir(Me.SelectedDirName)
        End If
        Return Me.mDefaultDir
      Else
        Return Me.mDefaultDir
      End If
    End Get
    Set(ByVal Value As Data.Dir)
      If Me.DesignMode Then License.Licenser(Of Data.Licenser).LicenseKey = "JALMETO.Data.Developer"
      Me.mDefaultDir = Value
    End Set
  End Property
  Private mDefaultDir As Data.Dir
  Public MasterLinkDir As Data.Dir

  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility _
    (System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public ReadOnly Property IsEmpty As Boolean
    Get
      ' Text made only of whitespace counts as empty.
      Return Me.Text.Trim = ""
    End Get
  End Property

  Private Sub TextBox1_PreviewKeyDown _
    (ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) _
    Handles TextBox1.PreviewKeyDown
    ' Enter in the inner text box starts the same selection as the select button.
    If e.KeyCode = Keys.Enter Then
      SelectDir()
    End If
  End Sub

  Private Sub DirectoryField_ButtonCustom2Click _
    (ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Me.ButtonCustom2Click
    SelectDir()
  End Sub

  Public ReadOnly Property HasValidDir() As Boolean
    Get
      Dim ExistText As String
      If Me.SelectedDir IsNot Nothing Then
        If Me.SelectedDir.Exists Then
          Return True
        ElseIf Me.Value.IndexOf("[") > 0 Then
          ExistText = Me.Value.Substring(0, Me.Value.IndexOf("["))
          Dim D As New Data.Dir(ExistText)
          Return D.Exists
        Else
          Return False
        End If
      Else
        Return False
      End If
    End Get
  End Property

  Private Sub DirectoryField_ButtonCustomClick _
    (ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ButtonCustomClick

    If Not Me.IsEmpty Then
      Dim SelectedDir As Data.Dir = Me.SelectedDir
      ' The same bracket trimming is applied, but only to the cached SelectedDir object. The next
      ' SelectedDir read resets its LongName to Text.
      If Not SelectedDir.Exists AndAlso Me.Value.IndexOf("[") > 0 Then
        Dim ExistText As String = Me.Value.Substring(0, Me.Value.IndexOf("["))
        SelectedDir.LongName = ExistText
      End If
      SelectedDir.Show()
    End If
  End Sub

  Public Sub SelectDir()
    Dim D As Data.Dir = Me.SelectedDir

    ' An empty field, or one equal to MasterLinkDir, starts from DefaultDir. With MasterLinkDir
    ' "C:\Proj", a start of "D:\Other" is replaced by a clone of "C:\Proj", so the chooser never
    ' opens outside it.
    If D Is Nothing OrElse D = Me.MasterLinkDir Then D = Me.DefaultDir
    If Me.MasterLinkDir IsNot Nothing Then
      If Not D.LongName.ToLower.StartsWith(Me.MasterLinkDir.LongName.ToLower) Then
        D = Me.MasterLinkDir.Clone
      End If
    End If
    Dim Ev As New Data.DirBeforeEventArgs(D)
    RaiseEvent BeforeSelection(Me, Ev)
    ' A BeforeSelection handler can set Cancel to stop the dialog from opening.
    If Ev.Cancel Then Exit Sub

    Dim folderName As String = D.ChooseDirName([To].Language("Ordner", "Cartella", "Folder"), True)
    ' An empty result leaves Text, layout storage and events untouched, so no AfterSelection is
    ' raised.
    If folderName > "" Then
      If Me.LayoutName <> String.Empty Then
        cc.My.LayoutMaster.TextValue(Me.LayoutName) = folderName
        ' This updates whatever object DefaultDir returns. In the explicit-layout branch, that is
        ' the one freshly read from LayoutMaster.
        Me.DefaultDir.LongName = folderName
      End If
      Me.Text = folderName
      DoChange(True)
      RaiseEvent AfterSelection(Me, New Data.DirEventArgs(Me.SelectedDir))
    End If
  End Sub

  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.DesignerSerializationVisibility _
  (System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  Public Property LayoutName As String
    Get
      ' With no layout name set, the control's Name is used, so SelectDir stores the chosen
      ' folder under Name whenever Name is set.
      If Me.mLayoutName = "" Then
        Return Me.Name
      Else
        Return Me.mLayoutName
      End If
    End Get
    Set(ByVal value As String)
      Me.mLayoutName = value
      ' Clearing the cache makes the next DefaultDir read reload from the new layout name.
      Me.mDefaultDir = Nothing
    End Set
  End Property
  Private mLayoutName As String

  Private Sub DirectoryField_AfterTextChange _
    (ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Me.AfterTextChange

    EnableButtons()

  End Sub

  Public Event BeforeSelection As BeforeSelectionEventHandler
  Public Delegate Sub BeforeSelectionEventHandler(ByVal sender As Object, ByVal e As Data.DirBeforeEventArgs)


  ''' <summary>
  ''' AfterSelection event.
  ''' </summary>
  Public Event AfterSelection As AfterSelectionEventHandler

  Public Delegate Sub AfterSelectionEventHandler _
    (ByVal sender As Object, ByVal e As Data.DirEventArgs)

  Public Sub EnableButtons()
    ' The open button is enabled only for non-empty text whose folder, or bracket-trimmed prefix,
    ' exists. This runs after every text change.
    Me.ButtonCustom.Enabled = Not Me.IsEmpty AndAlso Me.HasValidDir
  End Sub

  Public Sub UnDo(ByVal Item As Control.UnDo.IUnDoInfo) Implements Control.UnDo.IUndoableObject.UnDo
    ' Restores the text recorded by UnDoMaster, which comes from SetBefore/SetAfter in the focus
    ' handlers below.
    Me.Text = Item.Value
  End Sub


  Public Property UnDoText As String Implements Control.UnDo.IUndoableObject.UnDoText
    Get
      Return mUnDoText
    End Get
    Set(ByVal value As String)
      mUnDoText = value
    End Set
  End Property

  Private mUnDoText As String

  Public Property UnDoMaster As Control.UnDo.UnDoMaster Implements Control.UnDo.IUndoableObject.UnDoMaster
    Get
      Return mUnDoMaster
    End Get
    Set(ByVal value As Control.UnDo.UnDoMaster)
      mUnDoMaster = value
      ' HasUnDo mirrors whether a master is attached, so the focus handlers do nothing until one
      ' is set.
      Me.HasUnDo = value IsNot Nothing
    End Set
  End Property
  Private mUnDoMaster As Control.UnDo.UnDoMaster
  Private HasUnDo As Boolean

  Private Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
    ' The text on entering the field is the before-state, and the text on leaving (next handler)
    ' is the after-state of one undo step.
    If Me.HasUnDo AndAlso Me.UnDoMaster IsNot Nothing Then Me.UnDoMaster.SetBefore(Me, Me.Text)
  End Sub

  Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
    If Me.HasUnDo AndAlso Me.UnDoMaster IsNot Nothing Then Me.UnDoMaster.SetAfter(Me, Me.Text)
  End Sub
End Class
End Namespace
