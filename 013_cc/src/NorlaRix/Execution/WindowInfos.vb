' Collects this program's visible top-level forms into a list of WindowInfo entries, each holding
' a handle, title and class name, and can hand out an IWin32Window for a handle. GetWindows walks
' the open forms with the active one first and the rest newest first. GetWindowInfo reads each
' form's parent, owner, visibility, style and text, and the walk keeps forms that are visible,
' unowned, parentless and titled. GetWindows fills the list. GetTopLevelWindowInfo and
' GetTopLevelWin32Window stop at the first match and leave the list unchanged.
Option Compare Text
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Windows.Forms

Namespace NorlaRix.Execution
''' <summary>
''' A fixed snapshot of one window, with its handle stored as a 32-bit Integer.
''' </summary>
Public Class WindowInfo
    Public ReadOnly AppClass As String
    Public ReadOnly Hwnd As Integer
    Public ReadOnly Text As String
    Public Sub New(ByVal Hwnd As Integer, ByVal Text As String, ByVal AppClass As String)
        Me.Hwnd = Hwnd
        Me.Text = Text
        Me.AppClass = AppClass
    End Sub

    Private mWin32Window As System.Windows.Forms.IWin32Window
    Public ReadOnly Property Win32Window As System.Windows.Forms.IWin32Window
        Get
            ' The wrapper is built on first access and reused afterwards.
            If mWin32Window Is Nothing Then mWin32Window = New WindowHandleWrapper(Hwnd)
            Return mWin32Window
        End Get
    End Property

    ''' <summary>
    ''' Exposes a raw handle as IWin32Window. It only carries the value and does nothing to the
    ''' window itself.
    ''' </summary>
    Private Class WindowHandleWrapper
        Implements System.Windows.Forms.IWin32Window

        Public Sub New(ByVal handle As IntPtr)
            Me.Handle = handle
        End Sub
        Public Sub New(Hwnd As Integer)
            Me.New(New IntPtr(Hwnd))
        End Sub

        Public Property Handle() As IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return m_Handle
            End Get
            Private Set(ByVal value As IntPtr)
                m_Handle = value
            End Set
        End Property
        Private m_Handle As IntPtr
    End Class
End Class
Public Class WindowInfos
    Inherits List(Of WindowInfo)
    Private Const GW_HWNDFIRST As Integer = 0
    Private Const GW_HWNDNEXT As Integer = 2
    Private Const GWL_STYLE As Integer = -16
    Private Const GWL_HWNDPARENT As Integer = -8

    Private Const WS_OVERLAPPED As Integer = &H0%
    Private Const WS_BORDER As Integer = &H800000
    Private Const WS_DLGFRAME As Integer = &H400000
    Private Const WS_CAPTION As Integer = WS_BORDER Or WS_DLGFRAME
    Private Const WS_SYSMENU As Integer = &H80000

    Private Const WS_THICKFRAME As Integer = &H40000
    Private Const WS_MINIMIZEBOX As Integer = &H20000
    Private Const WS_MAXIMIZEBOX As Integer = &H10000

    ''' <summary>
    ''' GetWindowInfo reports this combination for any bordered form and WS_OVERLAPPED, which is
    ''' zero, for a borderless one. The style test in GetWindows is therefore nonzero exactly for
    ''' bordered forms.
    ''' </summary>
    Private Const WS_OVERLAPPEDWINDOW As Integer = (WS_OVERLAPPED Or WS_CAPTION Or WS_SYSMENU Or WS_THICKFRAME Or WS_MINIMIZEBOX Or WS_MAXIMIZEBOX)

    ''' <summary>
    ''' user32 is not here: the top-level windows are this program's own forms, the active one first,
    ''' then the others from the last opened on.
    ''' </summary>
    Private Shared Function TopDownForms() As List(Of Form)
        ' OpenForms lists forms in opening order, and Reverse puts the newest first. With A, B and
        ' C opened in that order and B active, the result is B, C, A.
        Dim Forms As List(Of Form) = System.Windows.Forms.Application.OpenForms.Cast(Of Form).Reverse.ToList
        ' ActiveForm is Nothing while the application is not in the foreground, and the order then
        ' stays newest first.
        If Form.ActiveForm IsNot Nothing AndAlso Forms.Remove(Form.ActiveForm) Then Forms.Insert(0, Form.ActiveForm)
        Return Forms
    End Function
    ''' <summary>
    ''' The hwnd argument is ignored. The result is the first form's handle, or 0 when no form is
    ''' open.
    ''' </summary>
    Private Function GetTopWindow(ByVal hwnd As Integer) As Integer
        Dim Forms As List(Of Form) = TopDownForms()
        If Forms.Count = 0 Then Return 0
        Return Forms(0).Handle.ToInt32
    End Function
    ''' <summary>
    ''' The list is rebuilt on every call, so the walk follows the forms open at that moment. An
    ''' unknown handle or the last form yields 0, which ends the loop in GetWindows.
    ''' </summary>
    Private Function GetNextWindow(ByVal hwnd As Integer, ByVal wFlag As Integer) As Integer
        Dim Forms As List(Of Form) = TopDownForms()
        Dim Index As Integer = Forms.FindIndex(Function(F) F.Handle.ToInt32 = hwnd)
        If Index < 0 OrElse Index + 1 >= Forms.Count Then Return 0
        Return Forms(Index + 1).Handle.ToInt32
    End Function
    Private Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer

    Public Sub New()

    End Sub
    ''' <summary>
    ''' The list is not cleared first, so a second call appends the same windows again.
    ''' </summary>
    Public Function GetWindows() As Boolean
        GetWindows(False)
        Return Me.Count > 0
    End Function
    ''' <summary>
    ''' Gibt das windowinfo des ersten vor allen anderen sichtbaren Windows
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTopLevelWindowInfo() As WindowInfo
        ' Returns Nothing when no form passes the filter.
        Return GetWindows(True)
    End Function
    Public Function GetTopLevelWin32Window() As System.Windows.Forms.IWin32Window
        Dim Window As WindowInfo = GetTopLevelWindowInfo()
        If Not Window Is Nothing Then
            Return Window.Win32Window
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Walks handles from GetTopWindow through GetNextWindow until 0 is returned. The first
    ''' GetWindowInfo call, made while hwnd is still 0, finds no form and leaves the defaults.
    ''' </summary>
    Private Function GetWindows(OnlyFirst As Boolean) As WindowInfo
        Dim hwnd As Integer
        Dim app_parent As Integer
        Dim app_owner As Integer
        Dim app_visible As Boolean
        Dim app_style As Integer
        Dim app_text As String = ""
        Dim app_class As String = ""

        ' Get info about the window.
        GetWindowInfo(hwnd, app_parent, app_owner, app_visible, _
            app_style, app_text, app_class)

        ' Get the app's hwnd.
        hwnd = GetTopWindow(0)

        ' Loop across all of the top-level windows.
        Do While hwnd <> 0
            ' Get info about the window.
            GetWindowInfo(hwnd, app_parent, app_owner, app_visible, _
                app_style, app_text, app_class)

            ' If the window is visible, has no owner or parent,
            ' and has text, then it's a top-level window.
            If app_visible And (app_owner = 0) And (app_parent = 0) And _
                (Len(app_text) > 0) _
                And ((Left(app_class, 7) <> "Pro_gman") Or (app_style And WS_OVERLAPPEDWINDOW) <> 0) Then

                Dim WindowInfo = New WindowInfo(hwnd, app_text, app_class)
                ' In first-only mode the match is returned before Add, so the list stays as it
                ' was.
                If OnlyFirst Then Return WindowInfo

                Me.Add(WindowInfo)
            End If

            ' Get the app's next window.
            hwnd = GetNextWindow(hwnd, GW_HWNDNEXT)
        Loop
        ' Reached both when nothing matched and after a full walk, so in full mode the result is
        ' always Nothing.
        Return Nothing
    End Function

    ' Get window information.
    Private Sub GetWindowInfo( _
ByVal app_hwnd As Integer, _
ByRef app_parent As Integer, _
ByRef app_owner As Integer, _
ByRef app_visible As Boolean, _
ByRef app_style As Integer, _
ByRef app_text As String, _
ByRef app_class As String)

        ' Longer titles are cut at 1024 characters, the buffer size of the Windows call.
        ' user32 is not here: the same facts come from the form of that handle; no form, no window.
        Dim Window As Form = TryCast(System.Windows.Forms.Control.FromHandle(New IntPtr(app_hwnd)), Form)
        ' A handle that belongs to no form in this process gives Nothing, and the ByRef outputs
        ' then keep whatever values they held before.
        If Window Is Nothing Then Exit Sub
        ' Parent is set for forms placed inside another control, such as MDI children, and the
        ' filter in GetWindows drops those.
        app_parent = If(Window.Parent Is Nothing, 0, Window.Parent.Handle.ToInt32)
        ' 0 means unowned.
        app_owner = If(Window.Owner Is Nothing, 0, Window.Owner.Handle.ToInt32)
        app_visible = Window.Visible
        app_style = If(Window.FormBorderStyle = FormBorderStyle.None, WS_OVERLAPPED, WS_OVERLAPPEDWINDOW)

        app_text = Left(Window.Text, 1024)

        ' The form's .NET type name is reported as the class.
        app_class = Window.GetType.Name
    End Sub

End Class
End Namespace
