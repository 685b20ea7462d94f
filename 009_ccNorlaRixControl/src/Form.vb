''' <summary>
''' Standard form for all application
''' </summary>
Public Class Form
    Inherits System.Windows.Forms.Form
    Implements ILayoutControl

    ''' <summary>
    ''' Holds the layout name last applied by SetLayout(Bag); a second call with the same LayoutName
    ''' is skipped, so a stored layout is applied only once per name.
    ''' </summary>
    Private LayoutNameDone As String

    Private mIsEnableLayout As Boolean
    Private mLayoutName As String
    Public DoNotClose As Boolean
    Public Event BeforeClose(ByVal sender As Object, ByVal e As BeforeEventArgs)
    Public Event AfterClose(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AfterLayout As ILayoutControl.AfterLayoutEventHandler Implements ILayoutControl.AfterLayout
    Public Event BeforeLayout As ILayoutControl.BeforeLayoutEventHandler Implements ILayoutControl.BeforeLayout
    Public Sub New()
    End Sub
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' BeforeClose subscribers can set Cancel; the veto is copied into e so the base form also
        ' aborts the close.
        Dim be As New BeforeEventArgs
        RaiseEvent BeforeClose(Me, be)
        If Not be.Cancel Then
            ' DoNotClose skips the layout save and the base call, so FormClosing subscribers are
            ' not notified, and cancels the close.
            If Not Me.DoNotClose Then
                ' Only saves when a layout name was set explicitly; mLayoutName is Nothing by
                ' default, which VB compares as equal to "", so the Name-derived fallback never
                ' triggers a save.
                If Me.mLayoutName <> "" AndAlso Not e.Cancel Then
                    Me.SaveLayout()
                End If
                MyBase.OnFormClosing(e)
            Else
                e.Cancel = True
            End If
            ' AfterClose is raised only when no FormClosing subscriber cancelled, and it receives
            ' the BeforeEventArgs rather than e.
            If Not e.Cancel Then
                RaiseEvent AfterClose(Me, be)
            End If
        Else
            e.Cancel = True
        End If
    End Sub
    Public Sub SaveLayout() Implements ILayoutControl.SaveLayout
        ' Writes the bag built by GetLayout back under LayoutName; GetLayout also stores the
        ' layouts of child controls as a side effect.
        cc.My.LayoutMaster.RegistrySettingBag(Me.LayoutName) = Me.GetLayout
    End Sub
    Public Function GetLayout() As Data.Bag Implements ILayoutControl.GetLayout
        ' Starts from the stored bag, so keys not written below, such as Width for a fixed border,
        ' keep their earlier values.
        Dim b As Data.Bag = cc.My.LayoutMaster.RegistrySettingBag(Me.LayoutName)
        ' Passes True here and False in SetLayout(Bag), so handlers can tell reading from
        ' applying.
        Dim Args As New LayoutBeforeEventArgs(b, True)
        RaiseEvent BeforeLayout(Me, Args)
        If Not Args.Cancel Then
            Dim r As Rectangle = Me.Bounds()
            Select Case Me.WindowState
                ' Bounds are not recorded while minimized or maximized, so the saved normal
                ' position is not overwritten by the minimized or maximized bounds.
                Case FormWindowState.Minimized, FormWindowState.Maximized
                Case Else
                    b.IntegerValue("Left") = r.Left
                    b.IntegerValue("Top") = r.Top
                    Select Case Me.FormBorderStyle
                        Case Windows.Forms.FormBorderStyle.Sizable, Windows.Forms.FormBorderStyle.SizableToolWindow
                            b.IntegerValue("Width") = r.Width
                            b.IntegerValue("Height") = r.Height
                    End Select
            End Select
            ' A minimized form keeps its earlier stored WindowState, so it reopens normal or
            ' maximized instead of minimized.
            If Me.WindowState <> FormWindowState.Minimized Then
                b.IntegerValue("WindowState") = Me.WindowState
            End If
            Me.GetChildLayoutOf(Me)
            RaiseEvent AfterLayout(Me, Args)
        End If
        Return b
    End Function
    ''' <summary>
    ''' Walks the control tree depth-first. An enabled ILayoutControl stores its bag under its own
    ''' name before its children are visited. A disabled one is skipped together with its whole
    ''' subtree. Other controls are only passed through.
    ''' </summary>
    Private Sub GetChildLayoutOf(ByVal ParentControl As Windows.Forms.Control)
        Dim C As Windows.Forms.Control
        For Each C In ParentControl.Controls
            If TypeOf C Is ILayoutControl Then
                Dim ILC As ILayoutControl = DirectCast(C, ILayoutControl)
                If ILC.IsEnableLayout Then
                    cc.My.LayoutMaster.RegistrySettingBag(ILC.LayoutName) = ILC.GetLayout
                    Me.GetChildLayoutOf(C)
                End If
            Else
                Me.GetChildLayoutOf(C)
            End If
        Next
    End Sub
    Public Sub SetLayout(ByVal LayoutName As String) Implements ILayoutControl.SetLayout
        Me.IsEnableLayout = True
        Me.LayoutName = LayoutName
        Me.SetLayout(cc.My.LayoutMaster.RegistrySettingBag(LayoutName))
    End Sub
    Public Sub SetLayout(ByVal Value As Data.Bag) Implements ILayoutControl.SetLayout
        ' LayoutNameDone <= String.Empty is true for Nothing or "", so the first call always
        ' proceeds.
        If Me.LayoutNameDone <= String.Empty OrElse Me.LayoutNameDone <> LayoutName Then
            Me.LayoutNameDone = LayoutName
            Dim Args As New LayoutBeforeEventArgs(Value, False)
            RaiseEvent BeforeLayout(Me, Args)
            If Not Args.Cancel Then
                If Value IsNot Nothing AndAlso Not Value.IsEmpty Then
                    With Value
                        ' All four values zero counts as no saved position. For example, Left=0,
                        ' Top=0, Width=0, Height=0 falls through to the Windows default location.
                        If .IntegerValue("Left") <> 0 OrElse .IntegerValue("Top") <> 0 OrElse .IntegerValue("Width") <> 0 OrElse .IntegerValue("Height") <> 0 Then
                            Me.StartPosition = FormStartPosition.Manual
                            Dim X As Integer = .IntegerValue("Left")
                            Dim Y As Integer = .IntegerValue("Top")
                            Me.Location = New Point(X, Y)
                            Select Case Me.FormBorderStyle
                                Case Windows.Forms.FormBorderStyle.Sizable, Windows.Forms.FormBorderStyle.SizableToolWindow
                                    Dim Width As Integer = .IntegerValue("Width")
                                    Dim Height As Integer = .IntegerValue("Height")
                                    ' Size is applied only when both values are nonzero, so a bag
                                    ' holding just a location keeps the designer size.
                                    If Width <> 0 AndAlso Height <> 0 Then
                                        Me.Size = New Size(Width, Height)
                                    End If
                                    ' The stored integer is cast back to FormWindowState; a
                                    ' missing value reads as 0, which is Normal.
                                    Me.WindowState = CType(.IntegerValue("WindowState"), FormWindowState)
                            End Select
                        Else
                            Me.StartPosition = FormStartPosition.WindowsDefaultLocation
                            ' Without a position, WindowState is restored only when the key has
                            ' text, so an absent key does not force Normal.
                            If Value.TextValue("WindowState") <> String.Empty Then
                                Select Case Me.FormBorderStyle
                                    Case Windows.Forms.FormBorderStyle.Sizable, Windows.Forms.FormBorderStyle.SizableToolWindow
                                        Me.WindowState = CType(Value.IntegerValue("WindowState"), FormWindowState)
                                End Select
                            End If
                        End If
                        ' Screens checks are skipped for maximized forms, whose bounds come from
                        ' the screen.
                        If WindowState <> FormWindowState.Maximized Then
                            My.ControlMaster.Screens.CheckSizeOf(Me)
                            My.ControlMaster.Screens.CheckLocationOf(Me)
                        End If
                    End With
                End If
                ' Raised even when the bag is Nothing or empty, provided no handler cancelled.
                RaiseEvent AfterLayout(Me, Args)
            End If
        End If
    End Sub
    Private Sub Form_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
    End Sub
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Property IsEnableLayout() As Boolean Implements ILayoutControl.IsEnableLayout
        Get
            Return Me.mIsEnableLayout
        End Get
        Set(ByVal value As Boolean)
            Me.mIsEnableLayout = value
        End Set
    End Property
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Property LayoutName() As String Implements ILayoutControl.LayoutName
        Get
            ' Falls back to the form's Name plus "Layout"; a form named "MainForm" reads as
            ' "MainFormLayout".
            If Me.mLayoutName = "" Then
                Return Me.Name & "Layout"
            Else
                Return Me.mLayoutName
            End If
        End Get
        Set(ByVal value As String)
            ' Setting a name enables layout and at once applies the stored bag for it.
            Me.mLayoutName = value
            IsEnableLayout = True
            SetLayout(cc.My.LayoutMaster.RegistrySettingBag(LayoutName))
        End Set
    End Property

    ''' <summary>
    ''' Default property: form("SomeLayout") is True when a non-empty bag is stored under that name.
    ''' </summary>
    Default Public ReadOnly Property HasLayout(ByVal LayoutName As String) As Boolean
        Get
            Return Not cc.My.LayoutMaster.RegistrySettingBag(LayoutName).IsEmpty
        End Get
    End Property
    Private Sub Form_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' Location is checked again when the form is shown, except when maximized.
        If WindowState <> FormWindowState.Maximized Then
            My.ControlMaster.Screens.CheckLocationOf(Me)
        End If
        If Me.Modal Then
            Me.MinimizeBox = False
        End If
    End Sub
    Public Function AskForSave() As MsgBoxResult
        Return AskForSave(String.Empty)
    End Function
    Public Function AskForSave(ByVal ValueText As String) As MsgBoxResult
        ' The prompt text is chosen among German, Italian and English by [To].Language; ValueText
        ' is passed as a second argument to [Do].Msg.
        Return [Do].Msg([To].Language("Die Änderungen speichern", "Salvare le modifiche", "Do you want to save the changes") & "?", ValueText, MsgBoxStyle.YesNoCancel)
    End Function
    ''' <summary>
    ''' Yes returns True. Cancel sets the ByRef flag and returns False. No returns False. The flag
    ''' is never reset to False, so callers must initialize it.
    ''' </summary>
    Public Function AskForSave(ByRef Cancel As Boolean, ByVal ValueText As String) As Boolean
        Select Case AskForSave(ValueText)
            Case MsgBoxResult.Yes : Return True
            Case MsgBoxResult.Cancel : Cancel = True : Return False
            Case MsgBoxResult.No : Return False
        End Select
    End Function

    Private mIsResizeOnEnd As Boolean = False
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("Advanced")> _
    Public Property IsResizeOnEnd() As Boolean
        Get
            Return mIsResizeOnEnd
        End Get
        Set(ByVal value As Boolean)
            mIsResizeOnEnd = value
        End Set
    End Property
    ''' <summary>
    ''' Last seen maximized state; OnResize compares it with the current state to detect maximize
    ''' and restore.
    ''' </summary>
    Private WasMaximized As Boolean
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        ' With IsResizeOnEnd, the base resize, and so the Resize event, is held back during a
        ' drag and runs once in OnResizeEnd.
        If Not IsResizeOnEnd OrElse Not mIsOnResize Then
            MyBase.OnResize(e)
        End If
        If Not mIsOnResize Then
            ' A flip in either direction (Normal to Maximized or back) triggers
            ' doAfterWindowsStateChange. This is checked only outside a drag, since dragging
            ' cannot change WindowState.
            If WasMaximized <> (WindowState = FormWindowState.Maximized) Then
                WasMaximized = WindowState = FormWindowState.Maximized
                doAfterWindowsStateChange(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' True between OnResizeBegin and OnResizeEnd, that is, during an interactive move or size.
    ''' </summary>
    Private mIsOnResize As Boolean
    Public ReadOnly Property IsOnResize() As Boolean
        Get
            Return mIsOnResize
        End Get
    End Property
    Protected Overrides Sub OnResizeBegin(ByVal e As EventArgs)
        ' Set before the base call so resizes during the drag see it and are deferred when
        ' IsResizeOnEnd is on.
        mIsOnResize = True
        RaiseEvent BeforeResizeForm(Me, e)
        MyBase.OnResizeBegin(e)
    End Sub
    Protected Overrides Sub OnResizeEnd(ByVal e As EventArgs)
        If Me.IsResizeOnEnd Then
            [Do].CursorWait()
            RaiseEvent BeforeFinishResizeForm(Me, e)
            ' Runs the Resize that OnResize held back, once, after BeforeFinishResizeForm.
            MyBase.OnResize(e)
        End If
        ' Cleared before the base end call, so handlers of ResizeEnd and AfterResizeForm see
        ' IsOnResize as False.
        mIsOnResize = False
        MyBase.OnResizeEnd(e)
        RaiseEvent AfterResizeForm(Me, e)
        If Me.IsResizeOnEnd Then
            RaiseEvent AfterFinishResizeForm(Me, e)
            Me.ResumeLayout()
            [Do].CursorReset()
        End If
    End Sub
    Private Sub Form_MaximizedBoundsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MaximizedBoundsChanged

    End Sub
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    Public Event BeforeResizeForm(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AfterResizeForm(ByVal sender As Object, ByVal e As EventArgs)
    Public Event BeforeFinishResizeForm(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AfterFinishResizeForm(ByVal sender As Object, ByVal e As EventArgs)

    Public Event BeforeWindowsStateChange(ByVal sender As Object, ByVal e As EventArgs)
    Public Sub doAfterWindowsStateChange(ByVal e As EventArgs)
        Try
            ' With IsResizeOnEnd, maximize and restore raise the same finish events as the end of
            ' a drag, so subscribers rebuild once either way.
            If Me.IsResizeOnEnd Then
                RaiseEvent BeforeWindowsStateChange(Me, e)
                RaiseEvent AfterResizeForm(Me, e)
                RaiseEvent AfterFinishResizeForm(Me, e)
            End If
            RaiseEvent AfterWindowsStateChange(Me, e)
        Catch ex As Exception
            ' Exceptions from any handler are shown in a message instead of propagating into the
            ' resize.
            [Do].Msg("Form.AfterWindowsStateChange", ex)
        End Try
    End Sub
    Public Event AfterWindowsStateChange(ByVal sender As Object, ByVal e As EventArgs)
End Class

''' <summary>
''' Carries a field name, fixed at construction.
''' </summary>
Public Class FieldInfoEventArgs
    Inherits EventArgs
    Public Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub
    Public ReadOnly Name As String
End Class
Public Class FieldInfoBeforeEventArgs
    Inherits FieldInfoEventArgs
    Public Sub New(ByVal Name As String, ByVal InfoText As String)
        MyBase.New(Name)
        Me.InfoText = InfoText
    End Sub
    ''' <summary>
    ''' Public and writable, so handlers can change the info text that the raiser reads back
    ''' afterwards.
    ''' </summary>
    Public InfoText As String
End Class
