' A Windows Forms splitter that saves and restores its split position as a layout Bag, and can
' paint coloured margins on its left and right. GetLayout and SetLayout wrap the position in
' BeforeLayout and AfterLayout events, so handlers can cancel or add to the Bag. SetLayout(String)
' and SaveLayout read and write that Bag through cc.My.LayoutMaster under LayoutName. Moving the
' splitter writes the Bag again once a name has been set explicitly. The padding setters turn
' owner drawing on only while a margin is positive.
Imports cc.NorlaRix.Data

Namespace Standard
Public Class Splitter
    Inherits System.Windows.Forms.Splitter
    Implements ILayoutControl

    <Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' With both margins at zero nothing is drawn here, and the padding setters have also
        ' turned UserPaint off in that case.
        If PaddingLeft > 0 OrElse PaddingRight > 0 Then
            Dim Rectangle As Rectangle

            ' The band between the margins takes BackColor. Example: control width 100 with margins 5
            ' and 10 gives a band starting 5 in and 85 wide.
            Rectangle = New Rectangle(ClientRectangle.Left + PaddingLeft, ClientRectangle.Top, ClientRectangle.Width - PaddingLeft - PaddingRight, ClientRectangle.Height)
            Using Brush As New SolidBrush(BackColor)
                e.Graphics.FillRectangle(Brush, Rectangle)
            End Using

            ' The margins are painted after the band: a left strip PaddingLeft wide from the
            ' client edge, and a right strip ending at the right edge. With width 100 and margins
            ' 5 and 10, the strips cover 0–5 and 90–100.
            Using Brush As New SolidBrush(PaddingColor)
                Rectangle = New Rectangle(ClientRectangle.Left, ClientRectangle.Top, PaddingLeft, ClientRectangle.Height)
                e.Graphics.FillRectangle(Brush, Rectangle)

                Rectangle = New Rectangle(ClientRectangle.Right - PaddingRight, ClientRectangle.Top, PaddingRight, ClientRectangle.Height)
                e.Graphics.FillRectangle(Brush, Rectangle)
            End Using

            '비정상적인 디자인이 최대한 표시되지 않도록
            If Padding.Left > 0 Then
                ' The inherited Padding area is then painted over in the system control colour, on
                ' top of any PaddingColor strip at that edge.
                Rectangle = New Rectangle(ClientRectangle.Left, ClientRectangle.Top, Padding.Left, ClientRectangle.Height)
                e.Graphics.FillRectangle(SystemBrushes.Control, Rectangle)
            End If
            If Padding.Right > 0 Then
                Rectangle = New Rectangle(ClientRectangle.Right - Padding.Right, ClientRectangle.Top, Padding.Right, ClientRectangle.Height)
                e.Graphics.FillRectangle(SystemBrushes.Control, Rectangle)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds a new Bag and lets BeforeLayout cancel or pre-fill it, then stores SplitPosition
    ''' under the key "Width". A cancelled call still returns the Bag, but without the Width entry,
    ''' and AfterLayout is skipped.
    ''' </summary>
    Public Function GetLayout() As Bag Implements ILayoutControl.GetLayout
        Dim Value As New Bag
        Dim Args As LayoutBeforeEventArgs = New LayoutBeforeEventArgs(Value, True)

        ' Both events get the same Args and Bag, so AfterLayout handlers can add entries next to
        ' Width.
        RaiseEvent BeforeLayout(Me, Args)
        If Not Args.Cancel Then

            Value.IntegerValue("Width") = SplitPosition

            RaiseEvent AfterLayout(Me, Args)

        End If
        Return Value
    End Function

    ''' <summary>
    ''' Unless BeforeLayout cancels, SplitPosition is read from the Width key. If the Bag is Nothing
    ''' or empty, the current position is kept. AfterLayout fires in both cases.
    ''' </summary>
    Public Sub SetLayout(Value As Bag) Implements ILayoutControl.SetLayout
        Dim Args As LayoutBeforeEventArgs = New LayoutBeforeEventArgs(Value, False)

        RaiseEvent BeforeLayout(Me, Args)
        If Not Args.Cancel Then

            If Not Value Is Nothing AndAlso Not Value.IsEmpty Then
                SplitPosition = Value.IntegerValue("Width")
            End If

            RaiseEvent AfterLayout(Me, Args)

        End If
    End Sub

    Private mLayoutName As String

    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Property LayoutName As String Implements ILayoutControl.LayoutName
        Get
            ' A name that is Nothing or empty falls back to the control name plus "Layout", so a
            ' splitter named Split1 uses Split1Layout.
            If mLayoutName = "" Then
                Return Name & "Layout"
            Else
                Return mLayoutName
            End If
        End Get
        Set(Value As String)
            mLayoutName = Value
        End Set
    End Property
    ''' <summary>
    ''' Turns layout on, stores the name, then loads and applies the Bag saved under it. Because a
    ''' non-empty name is now in the backing field, later splitter moves save the layout on their
    ''' own.
    ''' </summary>
    Public Sub SetLayout(LayoutName As String) Implements ILayoutControl.SetLayout
        IsEnableLayout = True
        Me.LayoutName = LayoutName

        SetLayout(cc.My.LayoutMaster.RegistrySettingBag(LayoutName))

    End Sub
    Public Sub SaveLayout() Implements ILayoutControl.SaveLayout
        ' Saves under the resolved LayoutName, so with no explicit name the key built from Name is
        ' used.
        cc.My.LayoutMaster.RegistrySettingBag(LayoutName) = GetLayout()
    End Sub
    Protected Overrides Sub OnSplitterMoved(ByVal sevent As SplitterEventArgs)
        MyBase.OnSplitterMoved(sevent)
        ' This tests the backing field, not LayoutName, so saving on move happens only after a
        ' name has been set. The default based on Name never triggers it.
        If mLayoutName <> "" Then
            cc.My.LayoutMaster.RegistrySettingBag(LayoutName) = GetLayout()
        End If
    End Sub

    Private mIsEnableLayout As Boolean
    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Property IsEnableLayout As Boolean Implements ILayoutControl.IsEnableLayout
        Get
            Return mIsEnableLayout
        End Get
        Set(Value As Boolean)
            mIsEnableLayout = Value
        End Set
    End Property

    Private mPaddingLeft As Integer
    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Property PaddingLeft As Integer
        Get
            Return mPaddingLeft
        End Get
        Set(Value As Integer)
            mPaddingLeft = Value
            ' UserPaint is on exactly while at least one margin is positive, which is the only
            ' case OnPaint draws anything.
            SetStyle(ControlStyles.UserPaint, PaddingRight > 0 OrElse PaddingLeft > 0)
        End Set
    End Property


    Private mPaddingRight As Integer
    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Property PaddingRight As Integer
        Get
            Return mPaddingRight
        End Get
        Set(Value As Integer)
            mPaddingRight = Value
            SetStyle(ControlStyles.UserPaint, PaddingRight > 0 OrElse PaddingLeft > 0)
        End Set
    End Property


    Private mPaddingColor As Color
    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Property PaddingColor As Color
        Get

            ' An unset colour is replaced by the system control colour and kept, so afterwards it
            ' no longer reports as empty.
            If mPaddingColor.IsEmpty Then mPaddingColor = SystemColors.Control
            Return mPaddingColor
        End Get
        Set(Value As Color)
            mPaddingColor = Value
        End Set
    End Property
    Public Event AfterLayout(ByVal sender As Object, e As LayoutEventArgs) Implements ILayoutControl.AfterLayout
    Public Event BeforeLayout(ByVal sender As Object, e As LayoutBeforeEventArgs) Implements ILayoutControl.BeforeLayout

End Class
End Namespace
