' A text box that adds a focus background colour, an option to refuse focus, an Enter-key event,
' autocomplete from a list, and undo tracking. When an UnDoMaster is attached, gaining focus
' passes the current text to SetBefore and losing focus passes it to SetAfter, so each visit to
' the box can become one undo step. UnDo later restores the text from the recorded item. The focus
' colour logic saves the previous BackColor on entry and puts it back on exit.
Imports cc.NorlaRix
Namespace Standard
Public Class TextBox
    Inherits System.Windows.Forms.TextBox
    Implements cc.NorlaRix.Control.UnDo.IUndoableObject

    Private mCanFocus As Boolean

    Public Sub New()
        MyBase.New()
        ' Boxes accept focus unless CanFocus is cleared.
        mCanFocus = True
    End Sub
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub
    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Property CanFocus() As Boolean
        Get
            Return mCanFocus
        End Get
        Set(ByVal Value As Boolean)
            mCanFocus = Value
        End Set
    End Property
    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property
    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Overloads Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            MyBase.ReadOnly = Value
        End Set
    End Property
    Private mFocusBackColor As Color
    <System.ComponentModel.Category("Advanced")> <System.ComponentModel.Browsable(True)> Public Property FocusBackColor() As Color
        Get
            Return mFocusBackColor
        End Get
        Set(ByVal Value As Color)
        End Set
    End Property
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            ' Text made only of whitespace counts as empty.
            Return Text.Trim = ""
        End Get
    End Property

    Public WriteOnly Property AutoCompleteList() As System.Collections.ArrayList
        Set(ByVal Value As System.Collections.ArrayList)
            ' A non-empty list becomes the custom source with suggest-and-append mode, while
            ' Nothing or an empty list clears both. ToArray(GetType(String)) throws if any element
            ' is not a String.
            If Not Value Is Nothing AndAlso Value.Count <> 0 Then
                Dim Suggestions As New AutoCompleteStringCollection
                Suggestions.AddRange(Value.ToArray(GetType(String)))
                AutoCompleteCustomSource = Suggestions
                AutoCompleteMode = AutoCompleteMode.SuggestAppend
            Else
                AutoCompleteCustomSource = Nothing
                AutoCompleteMode = AutoCompleteMode.None

            End If
        End Set
    End Property
    Private mBackColor As Color

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' When CanFocus is False, the box disables itself instead of running base focus handling,
        ' so it cannot keep focus. OnLostFocus then enables it again.
        If CanFocus Then

            MyBase.OnGotFocus(e)
            If Not mFocusBackColor.IsEmpty Then
                ' If the box already shows the focus colour, Window is saved instead, so leaving
                ' focus does not keep that colour.
                If BackColor <> mFocusBackColor Then
                    mBackColor = BackColor
                Else
                    mBackColor = SystemColors.Window
                End If
                BackColor = mFocusBackColor

            End If
        Else
            Enabled = False
        End If
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        If CanFocus Then
            MyBase.OnLostFocus(e)
            If Not mFocusBackColor.IsEmpty Then
                BackColor = mBackColor
            End If
        Else
            Enabled = True
        End If
    End Sub
    Public Overrides ReadOnly Property Focused As Boolean
        Get
            Return MyBase.Focused
        End Get
    End Property
    Public Delegate Sub EnterKeyDownEventHandler(sender As Object, e As System.Windows.Forms.KeyEventArgs)
    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' EnterKeyDown handlers run before the base raises KeyDown, and both use the same
            ' KeyEventArgs instance.
            RaiseEvent EnterKeyDown(Me, e)
        End If
        MyBase.OnKeyDown(e)
    End Sub
    Public Event EnterKeyDown As EnterKeyDownEventHandler

    Private mUnDoText As String
    Public Sub UnDo(ByVal Item As cc.NorlaRix.Control.UnDo.IUnDoInfo) Implements cc.NorlaRix.Control.UnDo.IUndoableObject.UnDo
        ' The text stored in the undo item is assigned straight back to Text.
        Text = Item.Value
    End Sub

    Public Property UnDoText() As String Implements cc.NorlaRix.Control.UnDo.IUndoableObject.UnDoText
        Get
            Return mUnDoText
        End Get
        Set(ByVal Value As String)
            mUnDoText = Value
        End Set
    End Property

    Private HasUnDo As Boolean
    Private mUnDoMaster As cc.NorlaRix.Control.UnDo.UnDoMaster
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> Public Property UnDoMaster() As cc.NorlaRix.Control.UnDo.UnDoMaster Implements cc.NorlaRix.Control.UnDo.IUndoableObject.UnDoMaster
        Get
            Return mUnDoMaster
        End Get
        Set(ByVal Value As cc.NorlaRix.Control.UnDo.UnDoMaster)
            mUnDoMaster = Value
            ' HasUnDo records whether a master is attached, so the focus handlers skip undo work
            ' when none is.
            HasUnDo = Not Value Is Nothing
        End Set
    End Property

    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        If HasUnDo Then
            ' This handler runs only when base OnGotFocus raises GotFocus, so a box with CanFocus
            ' False records no before-state. SetAfter on exit pairs this text with the text at the
            ' time focus leaves.
            UnDoMaster.SetBefore(Me, Text)
        End If

    End Sub

    Private Sub TextBox_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        If HasUnDo Then
            UnDoMaster.SetAfter(Me, Text)
        End If

    End Sub

End Class
End Namespace
