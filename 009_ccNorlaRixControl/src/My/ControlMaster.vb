' Helpers shared by the control library: lazily made shared objects (log file, text source,
' application base for open forms, tooltip), geometry that walks parent chains, child collections
' and all screens, and recursive walks that set tab order, saved state, stored layout, disposal
' and focus chains. The shared objects live in module fields, are built on first access and are
' then reused by every caller. Focus works in two steps: SetNextFocusFields sorts each collection
' and sets each control's NextFocusField to the next one, and SetNextFocusField later follows
' those links, skipping hidden, disabled and read-only controls. Quit, IsReadOnly and
' NextFocusField are called late-bound on Object with their exceptions swallowed, so controls
' lacking those members are passed over.
Imports System.Reflection
Imports cc.NorlaRix.Control.My.ControlMaster.Screens
Imports cc.NorlaRix.Data
Imports System.Windows.Forms
Imports cc.NorlaRix.Application.BinDir

Namespace My
Public Module ControlMaster

#Region "Log"

    ''' <summary>
    ''' Shared by every Log call and opened on the first one, as Controls.Log in the Log folder
    ''' under the application's file directory.
    ''' </summary>
    Private LogFile As LogFile

    Public Sub Log(ByVal Text As String)
        ' Passes an empty value, so both overloads end in the same two-argument write.
        Log(Text, String.Empty)
    End Sub

    Public Sub Log(ByVal Text As String, ByVal Value As String)
        If LogFile Is Nothing Then
            LogFile = New LogFile(cc.NorlaRix.Application.BinDir.FileDir & "Log\Controls.Log")
        End If
        LogFile.Log(Text, Value)
    End Sub

#End Region

#Region "Texts"

    Private mTexts As cc.NorlaRix.Text.Texts.TextConsumer

    ''' <summary>
    ''' The text source of the controls' captions (Texts), made on first use.
    ''' </summary>
    Public Property Texts() As cc.NorlaRix.Text.Texts.TextConsumer
        Get
            If mTexts Is Nothing Then mTexts = New cc.NorlaRix.Text.Texts.TextConsumer("NorlaRix.Controls")
            Return mTexts
        End Get
        Set(ByVal Value As cc.NorlaRix.Text.Texts.TextConsumer)
            ' Setting Nothing is allowed; the getter then builds the default consumer again on its
            ' next read.
            mTexts = Value
        End Set
    End Property

#End Region

#Region "Application"

    Private mApplicationBase As Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase
    Public ReadOnly Property ApplicationBase() As Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase
        Get
            If mApplicationBase Is Nothing Then
                ' Built on first access and kept; OpenForms, FirstOpenForm and LastOpenForm all
                ' read the open forms through this one instance.
                mApplicationBase = New Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase
            End If
            Return mApplicationBase
        End Get
    End Property

    Public ReadOnly Property FirstOpenForm() As Form
        Get
            Dim forms As FormCollection = OpenForms
            ' Count is used as a Boolean: any nonzero count is True, so an empty collection
            ' returns Nothing instead of indexing into it.
            If forms IsNot Nothing AndAlso forms.Count Then
                Return forms(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property LastOpenForm() As Form
        Get
            Dim forms As FormCollection = OpenForms
            If forms IsNot Nothing AndAlso forms.Count Then
                ' The last index is Count - 1; with three open forms this returns forms(2).
                Return forms(forms.Count - 1)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property OpenForms() As FormCollection
        Get
            Return ApplicationBase.OpenForms
        End Get
    End Property

    Public Function FontFromName(ByVal FontName As String, ByVal Size As Single, ByVal Style As System.Drawing.FontStyle) As System.Drawing.Font
        Dim Font As System.Drawing.Font = Nothing
        ' Tries the requested style, then Regular, then Bold, because the Font constructor throws
        ' when a family does not offer a style; if all three attempts throw, the result is
        ' Nothing.
        Try
            Font = New System.Drawing.Font(FontName, Size, Style)
        Catch ex As Exception
            Try
                Font = New System.Drawing.Font(FontName, Size, FontStyle.Regular)
            Catch ex1 As Exception
                Try
                    Font = New System.Drawing.Font(FontName, Size, FontStyle.Bold)
                Catch
                End Try
            End Try
        End Try
        Return Font
    End Function

    Public Function SetFontBold(ByVal Control As System.Windows.Forms.Control, ByVal IsBold As Boolean) As System.Drawing.Font
        ' The font is replaced only when its bold state differs. The new Font keeps family and
        ' size, but the Regular branch sets the whole style, so a bold italic font comes back
        ' plain.
        If IsBold Then
            If Not Control.Font.Bold Then
                Control.Font = New System.Drawing.Font(Control.Font, FontStyle.Bold)
            End If
        ElseIf Control.Font.Bold Then
            Control.Font = New System.Drawing.Font(Control.Font, FontStyle.Regular)
        End If
        Return Control.Font
    End Function

#End Region

#Region "location & bounds"

    Public Sub SetMaximumWidth(ByVal Control As System.Windows.Forms.Control, ByVal Width As Integer)
        ' A width of zero or below leaves MaximumSize as it is. A maximum height of 0 is replaced
        ' by the height spanned by all screens; Width 300 with MaximumSize (0, 0) on screens 1080
        ' high gives (300, 1080).
        If Width > 0 Then
            Dim Height As Integer = Control.MaximumSize.Height
            If Height = 0 Then
                Height = Screens.Bounds.Height
            End If
            Control.MaximumSize = New Size(Width, Height)
        End If
    End Sub

    Public Function GetLocationOf(ByVal HostedControl As System.Windows.Forms.Control, ByVal ParentControl As System.Windows.Forms.Control) As Drawing.Point
        Dim Location As Drawing.Point
        ' Adds each control's Left and Top while climbing parents, stopping before ParentControl's
        ' own offset: a control at (10, 5) in a panel at (20, 30) inside ParentControl yields (30,
        ' 35). If ParentControl is not an ancestor, the climb runs to the top-level control and
        ' includes its location.
        While HostedControl IsNot Nothing AndAlso HostedControl IsNot ParentControl
            Location.X += HostedControl.Left
            Location.Y += HostedControl.Top
            HostedControl = HostedControl.Parent
        End While
        Return Location
    End Function

    Public Function GetFirstTopControlBounds(ByVal ParentControl As System.Windows.Forms.Control, ByVal IsOnlyVisibles As Boolean) As Drawing.Rectangle
        ' Starts as an empty rectangle at (0, 0), so a child replaces it only by lying above it,
        ' or on the same Top and further left.
        Dim Bounds As Drawing.Rectangle
        For Each Control As System.Windows.Forms.Control In ParentControl.Controls
            If Not IsOnlyVisibles OrElse Control.Visible Then
                ' Skips only children that are unnamed and whose ToString contains ScrollBar; a
                ' named control passes whatever its type.
                If Control.Name > String.Empty OrElse Control.ToString.IndexOf("ScrollBar", StringComparison.CurrentCultureIgnoreCase) < 0 Then
                    If Bounds.Top > Control.Top Then
                        Bounds = Control.Bounds
                    ElseIf Bounds.Top = Control.Top AndAlso Bounds.Left > Control.Left Then
                        Bounds = Control.Bounds
                    End If
                End If
            End If
        Next
        Return Bounds
    End Function

    Public Function GetLastBottomControlBounds(ByVal ParentControl As System.Windows.Forms.Control, ByVal IsOnlyVisibles As Boolean) As Drawing.Rectangle
        ' Starts empty at (0, 0). A child with a greater Top wins, and on an equal Top the one
        ' reaching further right wins: of two children at Top 10 with Right 50 and 80, the second
        ' is returned.
        Dim Bounds As Drawing.Rectangle
        For Each Control As System.Windows.Forms.Control In ParentControl.Controls
            If Not IsOnlyVisibles OrElse Control.Visible Then
                If Control.Name > String.Empty OrElse Control.ToString.IndexOf("ScrollBar", StringComparison.CurrentCultureIgnoreCase) < 0 Then
                    If Bounds.Top < Control.Top Then
                        Bounds = Control.Bounds
                    ElseIf Bounds.Top = Control.Top AndAlso Bounds.Right < Control.Right Then
                        Bounds = Control.Bounds
                    End If
                End If
            End If
        Next
        Return Bounds
    End Function

#End Region

#Region "Parent"

    Public Function GetControlByName(ByVal Controls As System.Windows.Forms.Control.ControlCollection, ByVal Name As String) As System.Windows.Forms.Control
        For Each Control As System.Windows.Forms.Control In Controls
            ' Searches direct children only and returns the first match, or Nothing when no child
            ' has that name.
            If Control.Name = Name Then Return Control
        Next
        Return Nothing
    End Function

    Public Function ParentFormOf(ByVal Control As System.Windows.Forms.Control) As Form
        ' Starts from the parent, so a Form passed in is not returned as its own parent form;
        ' Nothing means no Form encloses the control.
        Control = Control.Parent
        While Control IsNot Nothing
            If TypeOf Control Is Form Then
                Return DirectCast(Control, Form)
            End If
            Control = Control.Parent
        End While
        Return Nothing
    End Function

#End Region

#Region "layout"

    Public Function IsLayoutSuspendedOn(ByVal Control As System.Windows.Forms.Control) As Boolean
        ' Asks the control itself and then each ancestor, and only those implementing
        ' ISuspendLayoutControl; the first one found suspended gives True.
        If TypeOf Control Is ISuspendLayoutControl AndAlso DirectCast(Control, ISuspendLayoutControl).IsLayoutSuspended Then
            Return True
        End If
        Control = Control.Parent
        While Control IsNot Nothing
            If TypeOf Control Is ISuspendLayoutControl AndAlso DirectCast(Control, ISuspendLayoutControl).IsLayoutSuspended Then
                Return True
            End If
            Control = Control.Parent
        End While
        Return False
    End Function

#End Region

#Region "TabIndex"

    Public Sub SetTabIndex(ByVal Parent As System.Windows.Forms.Control)
        ' Each level gets its own list: children are collected and recursed into first, then
        ' sorted by Top and numbered from 0. Tops of 40, 10 and 25 give TabIndex 2, 0 and 1.
        Dim TabCtrls As New TabCtrls
        For Each Control As System.Windows.Forms.Control In Parent.Controls
            TabCtrls.Add(New TabCtrl(Control))
            SetTabIndex(Control)
        Next
        TabCtrls.SetTabIndex()
        TabCtrls.Clear()
    End Sub

    Private Class TabCtrl
        Public ReadOnly Ctrl As System.Windows.Forms.Control
        Public Sub New(ByVal Ctrl As System.Windows.Forms.Control)
            Me.Ctrl = Ctrl
        End Sub
    End Class

    Private Class TabCtrls : Inherits List(Of TabCtrl)

        Public Sub SetTabIndex()
            ' List.Sort is not stable and Left is not compared, so children sharing a Top can come
            ' out in either order.
            Sort(New Sorter)
            Dim Index As Integer
            For Each TabCtrl As TabCtrl In Me
                TabCtrl.Ctrl.TabIndex = Index
                Index += 1
            Next
        End Sub

#Region "Sorter"

        Private Class Sorter
            Inherits Generic.Comparer(Of TabCtrl)

            Public Overrides Function Compare(ByVal x As TabCtrl, ByVal y As TabCtrl) As Integer
                If x.Ctrl.Top > y.Ctrl.Top Then
                    Return 1
                ElseIf x.Ctrl.Top < y.Ctrl.Top Then
                    Return -1
                End If
                Return 0
            End Function
        End Class

#End Region

    End Class

#End Region

#Region "Size"

    Public Class Screens

        Public Shared ReadOnly Property Bounds() As Drawing.Rectangle
            Get
                Return Bounds(False)
            End Get
        End Property

        ''' <summary>
        ''' Same span, but built from each screen's working area, which leaves out areas such as the
        ''' taskbar.
        ''' </summary>
        Public Shared ReadOnly Property WorkingBounds() As Drawing.Rectangle
            Get
                Return Bounds(True)
            End Get
        End Property

        ''' <summary>
        ''' Spans all screens. Left is the smallest left edge but never above 0. Width first holds
        ''' the largest right edge and then has Left taken off. Height is the largest bottom, and
        ''' Top is always 0. Screens at (-1920, 0, 1920, 1080) and (0, 0, 2560, 1440) give (-1920,
        ''' 0, 4480, 1440).
        ''' </summary>
        Private Shared ReadOnly Property Bounds(ByVal IsWorking As Boolean) As Drawing.Rectangle
            Get
                Dim Left As Integer
                Dim Width As Integer
                Dim Height As Integer
                For Each Screen As Screen In Screen.AllScreens
                    If IsWorking Then
                        If Screen.WorkingArea.Left < Left Then
                            Left = Screen.WorkingArea.Left
                        End If
                        If Screen.WorkingArea.Right > Width Then
                            Width = Screen.WorkingArea.Right
                        End If
                        If Screen.WorkingArea.Bottom > Height Then
                            Height = Screen.WorkingArea.Bottom
                        End If
                    Else
                        If Screen.Bounds.Left < Left Then
                            Left = Screen.Bounds.Left
                        End If
                        If Screen.Bounds.Right > Width Then
                            Width = Screen.Bounds.Right
                        End If
                        If Screen.Bounds.Bottom > Height Then
                            Height = Screen.Bounds.Bottom
                        End If
                    End If
                Next
                Width -= Left
                Return New Drawing.Rectangle(Left, 0, Width, Height)
            End Get
        End Property

        Public Shared Sub CheckLocationOf(ByVal Control As System.Windows.Forms.Control)
            ' Uses the screen holding the largest part of the control. Left and top are clamped
            ' before right and bottom, so a control larger than the screen ends aligned to its
            ' right or bottom edge. On a screen ending at 1920, a control at Left 1800 with Width
            ' 300 moves to Left 1620.
            Dim Screen As Rectangle = System.Windows.Forms.Screen.FromControl(Control).Bounds
            If Control.Left < Screen.X Then
                Control.Left = Screen.X
            End If
            If Control.Top < Screen.Top Then
                Control.Top = Screen.Top
            End If
            If Control.Bounds.Right > Screen.Right Then
                Control.Location = New Point(Screen.Right - Control.Width, Control.Top)
            End If
            If Control.Bounds.Bottom > Screen.Bottom Then
                Control.Location = New Point(Control.Left, Screen.Bottom - Control.Height)
            End If
        End Sub

        Public Shared Function GetFormLocationOf(ByVal Bounds As Drawing.Rectangle) As Drawing.Point
            ' Bounds is a structure passed ByVal, so clamping changes only this copy. A negative X
            ' or Y becomes 0, not the working area's own left edge. The point is then pulled back
            ' until the rectangle fits: (1700, 900, 400, 300) against a right of 1920 and a bottom
            ' of 1040 gives (1520, 740).
            Dim Screens As Drawing.Rectangle = ControlMaster.Screens.WorkingBounds
            If Bounds.Left < 0 Then
                Bounds.X = 0
            End If
            If Bounds.Top < 0 Then
                Bounds.Y = 0
            End If
            Dim Location As Drawing.Point = Bounds.Location
            If Bounds.Right > Screens.Right Then
                Location = New Drawing.Point(Screens.Right - Bounds.Width, Bounds.Top)
            End If
            If Bounds.Bottom > Screens.Bottom Then
                Location = New Drawing.Point(Location.X, Screens.Bottom - Bounds.Height)
            End If
            Return Location
        End Function

        Public Shared Sub CheckSizeOf(ByVal Control As System.Windows.Forms.Control)
            ' Limits the size to the combined working area of all screens, not to the screen the
            ' control is on; the location is left unchanged.
            Dim Bounds As Drawing.Rectangle = ControlMaster.Screens.WorkingBounds
            If Control.Width > Bounds.Width Then
                Control.Width = Bounds.Width
            End If
            If Control.Height > Bounds.Height Then
                Control.Height = Bounds.Height
            End If
        End Sub

    End Class

#End Region

#Region "tooltip"

    Private mTooltipControl As ToolTip
    ''' <summary>
    ''' One ToolTip, created on first use, is shared by every control given a text through
    ''' SetToolTip.
    ''' </summary>
    Public ReadOnly Property TooltipControl() As ToolTip
        Get
            If mTooltipControl Is Nothing Then
                mTooltipControl = New ToolTip()
            End If
            Return mTooltipControl
        End Get
    End Property

    Sub SetToolTip(ByVal Control As System.Windows.Forms.Control, ByVal Text As String)
        TooltipControl.SetToolTip(Control, Text)
    End Sub

    Sub ClearToolTip()
        ' Removes every text but keeps the instance; does nothing if no tooltip was ever made.
        If mTooltipControl IsNot Nothing Then
            mTooltipControl.RemoveAll()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' FromArgb with an alpha and a color keeps the named color's RGB at the given alpha, so
    ''' LightRed and LightOrange are translucent. FocusColor and iSymbolBlue are not ReadOnly, so
    ''' assigning them changes the value for every later reader.
    ''' </summary>
    Structure Colors
        Shared ReadOnly LightBlue As Drawing.Color = Drawing.Color.AliceBlue
        Shared ReadOnly LightRed As Drawing.Color = Drawing.Color.FromArgb(&H84, Drawing.Color.LavenderBlush)
        Shared ReadOnly LightGreen As Drawing.Color = Drawing.Color.MintCream
        Shared ReadOnly LightOrange As Drawing.Color = Drawing.Color.FromArgb(&H54, Drawing.Color.Gold)
        Public Shared FocusColor As Drawing.Color = Drawing.Color.FromArgb(255, 255, 136)
        Public Shared iSymbolBlue As Drawing.Color = Drawing.Color.FromArgb(15, 122, 253)
    End Structure

#Region "save / layout"

    Public Sub SetSavedToChildren(ByVal Parent As System.Windows.Forms.Control)
        For Each Control As System.Windows.Forms.Control In Parent.Controls
            ' A control implementing IChangeableControl is marked saved and its children are not
            ' visited; other controls with children are searched further.
            If TypeOf Control Is IChangeableControl Then
                DirectCast(Control, IChangeableControl).SetSaved()
            ElseIf Control.Controls.Count Then
                SetSavedToChildren(Control)
            End If
        Next
    End Sub

    Public Sub SetLayoutToChildren(ByVal Bag As Bag, ByVal Control As System.Windows.Forms.Control)
        If Control IsNot Nothing Then
            ' Unlike SetSavedToChildren, this walk includes the starting control and also enters
            ' the children of layout controls. Values are keyed by LayoutName, so controls sharing
            ' a name receive the same stored value.
            If TypeOf Control Is ILayoutControl Then
                Dim LayoutControl As ILayoutControl = Control
                LayoutControl.SetLayout(Bag.BagValue(LayoutControl.LayoutName))
            End If
            For Each Control2 As System.Windows.Forms.Control In Control.Controls
                SetLayoutToChildren(Bag, Control2)
            Next
        End If
    End Sub

    Public Sub GetLayoutFromChildren(ByVal Bag As Bag, ByVal Control As System.Windows.Forms.Control)
        If Control IsNot Nothing Then
            ' Controls with the same LayoutName write to one key, so the control visited last in
            ' this depth-first walk is the one whose layout stays in the bag.
            If TypeOf Control Is ILayoutControl Then
                Dim LayoutControl As ILayoutControl = Control
                Bag.BagValue(LayoutControl.LayoutName) = LayoutControl.GetLayout
            End If
            For Each Control2 As System.Windows.Forms.Control In Control.Controls
                GetLayoutFromChildren(Bag, Control2)
            Next
        End If
    End Sub

    Public Function GetActiveControlOn(ByVal Control As System.Windows.Forms.Control) As System.Windows.Forms.Control
        ' Only a ContainerControl, such as a Form or UserControl, tracks an active control; any
        ' other control, and Nothing, gives Nothing.
        Dim ContainerControl As ContainerControl = TryCast(Control, ContainerControl)
        If ContainerControl IsNot Nothing Then
            Return ContainerControl.ActiveControl
        Else
            Return Nothing
        End If
    End Function

#End Region

#Region "height"

    Public Function GetLastControlsBottom(ByVal Parent As System.Windows.Forms.Control) As Integer
        Return GetLastControlsBottom(Parent, 0)
    End Function

    ''' <summary>
    ''' Top is Parent's offset inside its own container and is added to the result, so nested
    ''' bottoms come back in the caller's coordinates.
    ''' </summary>
    Private Function GetLastControlsBottom(ByVal Parent As System.Windows.Forms.Control, ByVal Top As Integer) As Integer
        Dim Height As Integer
        For Each Control As System.Windows.Forms.Control In Parent.Controls
            Dim IsParentControl As Boolean = False
            ' Only a control reaching lower than the best so far is examined. A container is
            ' measured by its content, not its own bottom: a panel at Top 100 and 200 high whose
            ' lowest child ends at 50 counts as 150, and an empty one counts as its Top.
            If Control.Bounds.Bottom > Height Then
                If Control.Controls.Count > 0 Then
                    IsParentControl = True
                ElseIf TypeOf Control Is Panel Then
                    IsParentControl = True
                Else
                    ' CompanyName comes from the assembly that defines the control's type; only
                    ' types from assemblies whose company name holds one of the two strings are
                    ' checked against the list of container type names.
                    Dim IsDevComponent As Boolean = Control.CompanyName.IndexOf("DevComponents", StringComparison.CurrentCultureIgnoreCase) >= 0
                    Dim IsNorlaRix As Boolean = False
                    If Not IsDevComponent Then
                        IsNorlaRix = Control.CompanyName.IndexOf("NorlaRix", StringComparison.CurrentCultureIgnoreCase) >= 0
                    End If
                    If IsDevComponent OrElse IsNorlaRix Then
                        Select Case Control.GetType.UnderlyingSystemType.Name
                            Case "PanelEx", "PanelExTitle", "ExplorerBar", "ItemPanel", "ItemContainer",
                                 "ExpandablePanel", "Bar", "ExpandableSplitter"
                                IsParentControl = True
                        End Select
                    End If
                End If
                If IsParentControl Then
                    Dim Height2 As Integer = GetLastControlsBottom(Control, Control.Top)
                    If Height2 > Height Then
                        Height = Height2
                    End If
                Else
                    Height = Control.Bounds.Bottom
                End If
            End If
        Next
        Return Height + Top
    End Function

    Public Function GetHeightOfContent(ByVal OfControl As System.Windows.Forms.Control) As Integer
        Dim Height As Integer
        For Each Control As System.Windows.Forms.Control In OfControl.Controls
            ' Uses the same scroll bar filter as the bounds helpers but always leaves out hidden
            ' controls. It measures direct children only and returns 0 when none qualifies.
            If (Control.Name > String.Empty OrElse Control.ToString.IndexOf("ScrollBar", StringComparison.CurrentCultureIgnoreCase) < 0) AndAlso Control.Visible Then
                If Height < Control.Bottom Then
                    Height = Control.Bottom
                End If
            End If
        Next
        Return Height
    End Function

#End Region

#Region "Quit"

    Public Sub TryQuit(ByVal Controls As System.Windows.Forms.Control.ControlCollection)
        ' The outer Try swallows any error from the walk, so the method returns without raising
        ' one.
        Try
            For Each Control As System.Windows.Forms.Control In Controls
                Try
                    ' A control without a Quit method throws here and is passed over. Quit runs on
                    ' a control before its children, while disposal runs on the children first.
                    CObj(Control).Quit()
                Catch ex As Exception
                End Try
                If Control.HasChildren Then
                    TryQuit(Control.Controls)
                End If
                If Not Control.IsDisposed Then
                    Control.Dispose()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "validation"

    Public Function GetValidation(ByVal Parent As Validation, ByVal Text As String) As Validation
        Return GetValidation(Parent, Nothing, Text)
    End Function

    Public Function GetValidation(ByVal Parent As Validation,
                                  ByVal Control As System.Windows.Forms.Control, ByVal Text As String) As Validation
        ' Without a parent, a new root Validation is made. With one, the new validation is added
        ' under the parent's ChildValidations, tied to Control when one is given.
        If Parent Is Nothing Then
            Return New Validation(Text)
        Else
            If Control Is Nothing Then
                Return Parent.ChildValidations.Add(Text)
            Else
                Return Parent.ChildValidations.Add(Control, Text)
            End If
        End If
    End Function

#End Region

#Region "NextFocusField"

    ''' <summary>
    ''' Kept between calls and emptied only when a control gets focus or a loop is found, so entries
    ''' left by a call that ended another way are still present in the next call.
    ''' </summary>
    Private InFocusControls As Controls

    ''' <summary>
    ''' InFocusControls records controls skipped on the way; meeting one again means the chain
    ''' loops, so the list is cleared and no control gets focus. It is cleared as well when a
    ''' control gets focus.
    ''' </summary>
    Public Function SetNextFocusField(ByVal NextFocusField As System.Windows.Forms.Control) As System.Windows.Forms.Control
        ' Nothing returns Nothing at once and leaves the list untouched.
        If NextFocusField IsNot Nothing Then
            If InFocusControls Is Nothing Then
                InFocusControls = New Controls
            ElseIf InFocusControls.Contains(NextFocusField) Then
                InFocusControls.Clear()
                Return Nothing
            End If
            ' A hidden or disabled control is recorded and the walk follows its NextFocusField. If
            ' the control has no such member, the late-bound call throws and the walk moves to the
            ' parent instead.
            If NextFocusField.Visible AndAlso NextFocusField.Enabled Then
                Try
                    ' A control without IsReadOnly throws into the outer Catch and is focused as
                    ' editable. A read-only control is passed over to its NextFocusField with no
                    ' parent fallback; if that lookup fails, Nothing is returned.
                    If CObj(NextFocusField).IsReadOnly Then
                        InFocusControls.Add(NextFocusField)
                        Try
                            Return SetNextFocusField(CObj(NextFocusField).NextFocusField)
                        Catch ex As Exception
                        End Try
                        Return Nothing
                    End If
                Catch ex As Exception
                End Try
                ' With A hidden, B read-only and C editable, linked A to B to C, A and B are
                ' recorded, C gets focus, the list is emptied and C is returned.
                InFocusControls.Clear()
                NextFocusField.Focus()
                Return NextFocusField
            Else
                InFocusControls.Add(NextFocusField)
                Try
                    Return SetNextFocusField(CObj(NextFocusField).NextFocusField)
                Catch ex As Exception
                    Try
                        Return SetNextFocusField(NextFocusField.Parent)
                    Catch ex1 As Exception
                    End Try
                End Try
            End If
        End If
        Return Nothing
    End Function
    Public Function SetNextFocusFields(ByVal Controls As System.Windows.Forms.Control.ControlCollection,
                                       ByVal NextFocusFieldType As NextFocusFieldTypes) As System.Windows.Forms.Control
        ' Returns the first control in sort order, which may be a plain container rather than a
        ' panel control.
        Dim FocusControls As New FocusControls(Controls)
        Dim NextFocusField As System.Windows.Forms.Control = FocusControls.SetNextFocusFields(NextFocusFieldType)
        FocusControls.Clear()
        Return NextFocusField
    End Function

    ''' <summary>
    ''' Only TabIndex changes behaviour; Empty and Location both sort by Top then Left and link
    ''' panel controls only.
    ''' </summary>
    Enum NextFocusFieldTypes
        Empty
        TabIndex
        Location
    End Enum

    Private Class FocusControl
        Public ReadOnly Control As System.Windows.Forms.Control
        Public Sub New(ByVal Control As System.Windows.Forms.Control)
            Me.Control = Control
        End Sub

    End Class
    Private Class FocusControls : Inherits List(Of FocusControl)
        Public Sub New(ByVal Controls As System.Windows.Forms.Control.ControlCollection)
            ' Keeps only parented controls that are panel controls or have children, so plain leaf
            ' controls never join a chain.
            For Each Control As System.Windows.Forms.Control In Controls
                If Control.Parent IsNot Nothing Then
                    If TypeOf Control Is IPanelControl OrElse Control.Controls.Count > 0 Then
                        Dim FocusControl As New FocusControl(Control)
                        Me.Add(FocusControl)
                    End If
                End If
            Next
        End Sub

        Public Function SetNextFocusFields(ByVal NextFocusFieldType As NextFocusFieldTypes) As System.Windows.Forms.Control
            Dim Control0 As System.Windows.Forms.Control = Nothing
            Dim Control As Object = Nothing
            ' Control holds the previous link as Object so NextFocusField can be set late-bound; a
            ' target without that member throws and the link is skipped.
            Sort(New Sorter(NextFocusFieldType))
            For Each FocusControl As FocusControl In Me
                Select Case NextFocusFieldType
                    ' Every kept control, containers included, is linked to the next one, with a
                    ' panel control's EditorControl as the target. With A (panel), B (container)
                    ' and C (panel) in that order, A points to B, and B is asked to point to C's
                    ' EditorControl.
                    Case ControlMaster.NextFocusFieldTypes.TabIndex
                        If Control IsNot Nothing Then
                            Try
                                If TypeOf FocusControl.Control Is IPanelControl Then
                                    Control.NextFocusField = DirectCast(FocusControl.Control, IPanelControl).EditorControl
                                Else
                                    Control.NextFocusField = FocusControl.Control
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                        Control = FocusControl.Control
                    Case Else
                        ' Links panel controls only, and to the panel itself rather than its
                        ' editor; all other entries stay out of the chain.
                        If TypeOf FocusControl.Control Is IPanelControl Then
                            If Control IsNot Nothing Then
                                Try
                                    Control.NextFocusField = FocusControl.Control
                                Catch ex As Exception
                                End Try
                            End If
                            Control = FocusControl.Control
                        End If
                End Select
                If Control0 Is Nothing Then
                    Control0 = FocusControl.Control
                End If
                ' Containers that are not panel controls have their children linked by a separate
                ' call, so each nested collection forms its own chain, and the last control of
                ' each chain gets no NextFocusField here.
                If FocusControl.Control.Controls.Count Then
                    If Not TypeOf FocusControl.Control Is IPanelControl Then
                        ControlMaster.SetNextFocusFields(FocusControl.Control.Controls, NextFocusFieldType)
                    End If
                End If
            Next
            Return Control0
        End Function


        Private Class Sorter : Inherits Generic.Comparer(Of FocusControl)
            Private NextFocusFieldType As NextFocusFieldTypes

            Public Sub New(ByVal NextFocusFieldType As NextFocusFieldTypes)
                Me.NextFocusFieldType = NextFocusFieldType
            End Sub

            Public Overrides Function Compare(ByVal x As FocusControl, ByVal y As FocusControl) As Integer
                ' TabIndex mode orders by TabIndex then Left; every other mode orders by Top then
                ' Left. Equal keys give 0, and List.Sort is not stable, so such ties may come out
                ' in either order.
                Select Case NextFocusFieldType
                    Case ControlMaster.NextFocusFieldTypes.TabIndex
                        If x.Control.TabIndex < y.Control.TabIndex Then
                            Return -1
                        ElseIf x.Control.TabIndex > y.Control.TabIndex Then
                            Return 1
                        ElseIf x.Control.Left < y.Control.Left Then
                            Return -1
                        ElseIf x.Control.Left > y.Control.Left Then
                            Return 1
                        End If
                    Case Else
                        If x.Control.Top < y.Control.Top Then
                            Return -1
                        ElseIf x.Control.Top > y.Control.Top Then
                            Return 1
                        ElseIf x.Control.Left < y.Control.Left Then
                            Return -1
                        ElseIf x.Control.Left > y.Control.Left Then
                            Return 1
                        End If
                End Select
                Return 0
            End Function
        End Class
    End Class

#End Region

End Module
End Namespace
