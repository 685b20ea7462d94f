' Provides a Metro-style form that saves and restores its position, size and window state as a Bag
' kept under a layout name through LayoutMaster, and lets handlers veto closing. Closing saves the
' form's layout, and GetLayout also walks the control tree so each nested ILayoutControl with
' layout enabled stores its own bag under its own name. Setting LayoutName enables layout and
' restores from the stored bag at once, so the border style should already be final, since
' restoring checks it. BeforeLayout can cancel both saving and restoring.
Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Control.Metro

Public Class MetroForm
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm
    Implements ILayoutControl

#Region "Fields"

    Private mIsEnableLayout As Boolean
    Private mLayoutName As String

    ''' <summary>
    ''' When True, every close is cancelled even if BeforeClose allowed it, and AfterClose is not
    ''' raised.
    ''' </summary>
    Public DoNotClose As Boolean

#End Region

    ''' <summary>
    ''' BeforeClose handlers veto first, then FormClosing subscribers run through the base call. The
    ''' layout is saved only if neither cancelled and a name was explicitly set, since mLayoutName
    ''' is tested rather than the defaulted LayoutName, so a vetoed close leaves the stored layout
    ''' untouched.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        Dim args As New BeforeEventArgs

        RaiseEvent BeforeClose(Me, args)
        If args.Cancel = False Then
            If DoNotClose = False Then
                MyBase.OnFormClosing(e)
                If mLayoutName <> "" AndAlso e.Cancel = False Then SaveLayout()
            Else
                'do not close
                e.Cancel = True
            End If
            If Not e.Cancel Then
                RaiseEvent AfterClose(Me, args)
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    Public Sub SaveLayout() Implements ILayoutControl.SaveLayout
        cc.My.LayoutMaster.RegistrySettingBag(LayoutName) = GetLayout()
    End Sub

    Public Function GetLayout() As Bag Implements ILayoutControl.GetLayout
        Dim Layout As New Bag
        Dim Args As New LayoutBeforeEventArgs(Layout, True)

        Dim b As Rectangle

        RaiseEvent BeforeLayout(Me, Args)
        If Args.Cancel = False Then


            ' For a maximized form only WindowState 2 is written, because Bounds then holds the
            ' maximized rectangle; a minimized form writes no keys here. Width and Height are
            ' stored only for sizable borders, so a FixedDialog form saves Left, Top and
            ' WindowState 0.
            b = Me.Bounds
            Select Case WindowState
                Case FormWindowState.Minimized, FormWindowState.Maximized
                Case Else
                    Layout.IntegerValue("Left") = b.Left
                    Layout.IntegerValue("Top") = b.Top
                    Select Case FormBorderStyle
                        Case FormBorderStyle.Sizable, FormBorderStyle.SizableToolWindow
                            Layout.IntegerValue("Width") = b.Width
                            Layout.IntegerValue("Height") = b.Height
                    End Select
            End Select

            If WindowState <> FormWindowState.Minimized Then
                Layout.IntegerValue("WindowState") = WindowState
            End If


            ' Children's bags are written to their own names, not into Layout.
            GetChildLayoutOf(Me)

            RaiseEvent AfterLayout(Me, Args)
        End If
        Return Layout
    End Function

    ''' <summary>
    ''' A layout-enabled child is saved and then descended, so nested ones are saved too. A layout
    ''' control with layout disabled stops the descent, so its descendants are skipped even if
    ''' enabled; other controls are only descended.
    ''' </summary>
    Private Sub GetChildLayoutOf(ByVal ParentControl As Global.System.Windows.Forms.Control)

        For Each control As Global.System.Windows.Forms.Control In ParentControl.Controls
            If TypeOf control Is ILayoutControl Then
                Dim lc = DirectCast(control, ILayoutControl)
                If lc.IsEnableLayout Then
                    cc.My.LayoutMaster.RegistrySettingBag(lc.LayoutName) = lc.GetLayout()
                    GetChildLayoutOf(control)
                End If
            Else
                GetChildLayoutOf(control)
            End If
        Next
    End Sub

    Public Sub SetLayout(ByVal LayoutName As String) Implements ILayoutControl.SetLayout
        mLayoutName = LayoutName
        SetLayout(cc.My.LayoutMaster.RegistrySettingBag(LayoutName))
    End Sub

    Public Sub SetLayout(ByVal Value As Bag) Implements ILayoutControl.SetLayout
        Dim Args As New LayoutBeforeEventArgs(Value, False)

        Dim l, t, w, h As Integer

        RaiseEvent BeforeLayout(Me, Args)
        If Args.Cancel = False Then
            ' Cancel is tested before emptiness, and an empty or missing bag returns without
            ' raising AfterLayout.
            If Value Is Nothing OrElse Value.IsEmpty Then Exit Sub

            With Value
                ' Any nonzero value counts as stored bounds, e.g. Left 0, Top 0, Width 800, Height
                ' 600 still places the form at (0,0). All zeros falls back to the default
                ' location, restoring only the state, and only when its text is non-empty, which
                ' tells a missing key from a stored 0.
                If .IntegerValue("Left") <> 0 OrElse .IntegerValue("Top") <> 0 OrElse .IntegerValue("Width") <> 0 OrElse .IntegerValue("Height") <> 0 Then
                    StartPosition = FormStartPosition.Manual

                    l = .IntegerValue("Left")
                    t = .IntegerValue("Top")
                    Me.Location = New Point(l, t)

                    If FormBorderStyle = FormBorderStyle.Sizable OrElse FormBorderStyle = FormBorderStyle.SizableToolWindow Then
                        w = .IntegerValue("Width")
                        h = .IntegerValue("Height")
                        If w <> 0 AndAlso h <> 0 Then Me.Size = New Size(w, h)
                        ' State is applied after Location and Size, so a saved 2 maximizes over
                        ' the restored normal bounds.
                        Me.WindowState = .IntegerValue("WindowState")
                    End If
                Else
                    StartPosition = FormStartPosition.WindowsDefaultLocation
                    If Value.TextValue("WindowState") <> "" Then
                        If FormBorderStyle = FormBorderStyle.Sizable OrElse FormBorderStyle = FormBorderStyle.SizableToolWindow Then
                            Me.WindowState = Value.IntegerValue("WindowState")
                        End If
                    End If
                End If

                ' Runs on both branches, size before location.
                My.ControlMaster.Screens.CheckSizeOf(Me)
                My.ControlMaster.Screens.CheckLocationOf(Me)

            End With

            RaiseEvent AfterLayout(Me, Args)
        End If
    End Sub

    Public Property IsEnableLayout As Boolean Implements ILayoutControl.IsEnableLayout
        Set(ByVal value As Boolean)
            mIsEnableLayout = value
        End Set
        Get
            Return mIsEnableLayout
        End Get
    End Property

    Public Property LayoutName As String Implements ILayoutControl.LayoutName
        Get
            ' Without an explicit name the key is Name plus "Layout", e.g. "MainFormLayout" for a
            ' form named "MainForm".
            If mLayoutName = "" Then Return Me.Name & "Layout" Else Return mLayoutName
        End Get
        Set(ByVal value As String)
            mLayoutName = value
            IsEnableLayout = True
            ' Uses the getter, so an empty value falls back to the default name.
            SetLayout(cc.My.LayoutMaster.RegistrySettingBag(LayoutName))
        End Set
    End Property

    Default Public ReadOnly Property HasLayout(ByVal LayoutName As String) As Boolean
        Get
            ' Default property: form("X") is True when the bag stored under X is non-empty.
            Return Not cc.My.LayoutMaster.RegistrySettingBag(LayoutName).IsEmpty
        End Get
    End Property

#Region "Events"

    Public Event BeforeClose(sender As Object, e As BeforeEventArgs)
    Public Event AfterClose(sender As Object, e As EventArgs)

    Public Event AfterLayout(ByVal obj As Object, ByVal args As LayoutEventArgs) Implements ILayoutControl.AfterLayout
    Public Event BeforeLayout(ByVal obj As Object, ByVal args As LayoutBeforeEventArgs) Implements ILayoutControl.BeforeLayout

#End Region

    Private Sub Form_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' A modal form loses its minimize button once shown.
        If Modal Then MinimizeBox = False
    End Sub

    Function AskForSave() As Boolean
        Dim Cancel As Boolean = False
        ' Cancel is discarded here, so No and Cancel both return False.
        Return AskForSave(Cancel, String.Empty)
    End Function

    ''' <summary>
    ''' Yes gives True, No gives False, Cancel gives False and sets Cancel True; Cancel is never
    ''' reset to False, so callers must initialize it.
    ''' </summary>
    Function AskForSave(ByRef Cancel As Boolean, ByVal ValueText As String) As Boolean
        Dim answer As Boolean
        Dim msg = [To].Language("Die Änderungen speichern", "Salvare le modifiche", "Do you want to save the changes") & "?"
        Select Case [Do].Msg(msg, ValueText, MsgBoxStyle.YesNoCancel)
            Case MsgBoxResult.No
                answer = False
            Case MsgBoxResult.Yes
                answer = True
            Case MsgBoxResult.Cancel
                Cancel = True
                answer = False
        End Select
        Return answer
    End Function


End Class

End Namespace
