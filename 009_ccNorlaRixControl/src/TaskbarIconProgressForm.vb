' Extend a Windows Forms form so its taskbar button shows a progress bar through the shell's
' ITaskbarList3 COM interface. Setting the state, value or maximum stores it in a field and pushes
' it to the shell through SetProgressState or SetProgressValue. WndProc re-applies the state when
' the shell announces that the button was created. One shell object is created lazily and shared
' by all instances, and shell failures are swallowed so the form still works where the interface
' is unavailable.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<ToolboxBitmap(GetType(Form))> _
Public Class TaskbarIconProgressForm
    Inherits Form

    Dim m_State As IconProgressStates = IconProgressStates.NoProgress
    Dim m_Maximum As Integer = 100

    Dim m_Value As Integer = 0

#Region "Declare"
    Friend Declare Function RegisterWindowMessage Lib "user32.dll" (ByVal message As String) As Integer
    ''' <summary>
    ''' Shared message id that stays -1 until the first SetProgressState call registers it; until
    ''' then WndProc cannot react to the button-created notification.
    ''' </summary>
    Shared WM_TaskbarButtonCreated As Integer = -1
#End Region

#Region "Methods"

    <Browsable(True)>
    <DefaultValue(0)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    Public Property IconProgressState As IconProgressStates
        Get
            Return m_State
        End Get
        Set(ByVal value As IconProgressStates)
            ' Only the five listed states are accepted; any other integer cast to the enum throws
            ' before the field changes.
            Select Case value
                Case IconProgressStates.NoProgress, IconProgressStates.Indeterminate, IconProgressStates.Normal, IconProgressStates.[Error], IconProgressStates.Paused
                    m_State = value
                    OnStateChanged(New EventArgs())
                Case Else
                    Throw New InvalidEnumArgumentException("Invalid value")
            End Select
        End Set
    End Property

    <Browsable(True)>
    <DefaultValue(0)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    Public Property IconProgressValue As Integer
        Get
            Return m_Value
        End Get
        Set(ByVal value As Integer)
            ' Values outside 0 to Maximum are ignored without error: with Maximum 100, setting 150
            ' keeps the old value and pushes nothing.
            If value >= 0 AndAlso value <= Me.m_Maximum Then
                m_Value = value
                OnValueChanged(New EventArgs())
            End If
        End Set
    End Property

    <Browsable(True)>
    <DefaultValue(100)>
    <EditorBrowsable(EditorBrowsableState.Always)>
    Public Property IconProgressMaximum As Integer
        Get
            Return m_Maximum
        End Get
        Set(ByVal value As Integer)
            If value >= 0 Then
                m_Maximum = value
                ' Keeps Value within the new range: Value 80 with Maximum lowered to 50 becomes
                ' 50, and OnMaximumChanged then pushes both.
                If value < Me.m_Value Then
                    Me.m_Value = value
                End If
                OnMaximumChanged(New EventArgs())
            End If
        End Set
    End Property

    Protected Overridable Sub OnStateChanged(ByVal e As EventArgs)
        SetProgressState()
    End Sub

    Protected Overridable Sub OnValueChanged(ByVal e As EventArgs)
        SetProgressValue()
    End Sub

    Protected Overridable Sub OnMaximumChanged(ByVal e As EventArgs)
        SetProgressValue()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The shell sends this once the taskbar button exists; re-sending the stored state and
        ' value makes the new button show them.
        If m.Msg = WM_TaskbarButtonCreated Then
            SetProgressState()
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub SetProgressState()
        Try
            ' The same string always registers to the same id, so registering once and caching the
            ' id in the shared field is enough.
            If WM_TaskbarButtonCreated = -1 Then WM_TaskbarButtonCreated = RegisterWindowMessage("TaskbarButtonCreated")
            ' Reading Handle creates the window if it does not exist yet.
            TaskbarList.SetProgressState(Me.Handle, m_State)
            ' Follows the state with the value, so a switch into Normal, Paused or Error shows the
            ' stored position.
            SetProgressValue()
        Catch ex As Exception
            'do nothing.
        End Try
    End Sub

    Private Sub SetProgressValue()
        Select Case m_State
            ' NoProgress and Indeterminate show no position, so no value is sent for them; the
            ' stored value is kept for later.
            Case IconProgressStates.Paused, IconProgressStates.Error, IconProgressStates.Normal
                Try
                    TaskbarList.SetProgressValue(Me.Handle, CULng(m_Value), CULng(m_Maximum))
                Catch ex As Exception
                    'do nothing.
                End Try
        End Select
    End Sub

    Private Shared _winVersion As Integer = -1
    Private Shared _taskbarList As ITaskbarList3 = Nothing
    Friend Shared ReadOnly Property TaskbarList() As ITaskbarList3
        Get
            ' The outer test avoids taking the lock after creation; the inner test stops two
            ' threads from both creating and initialising the object.
            If _taskbarList Is Nothing Then
                SyncLock GetType(TaskbarIconProgressForm)
                    If _taskbarList Is Nothing Then
                        _taskbarList = New CTaskbarList()
                        _taskbarList.HrInit()
                    End If
                End SyncLock
            End If
            Return _taskbarList
        End Get
    End Property

#End Region

#Region "COM Interop"
    ''' <summary>
    ''' Members must stay in this order because COM calls go by slot position. The ITaskbarList and
    ''' ITaskbarList2 methods are repeated here because an imported COM interface carries no
    ''' inherited slots. SetProgressValue and SetProgressState lack PreserveSig, so a failing
    ''' HRESULT is raised as an exception, which the callers catch.
    ''' </summary>
    <ComImport(), Guid("ea1afb91-9e28-4b86-90e9-9e9f8a5eefaf"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
    Friend Interface ITaskbarList3
        ' ITaskbarList
        <PreserveSig()> _
        Sub HrInit()

        <PreserveSig()> _
        Sub AddTab(ByVal hwnd As IntPtr)

        <PreserveSig()> _
        Sub DeleteTab(ByVal hwnd As IntPtr)

        <PreserveSig()> _
        Sub ActivateTab(ByVal hwnd As IntPtr)

        <PreserveSig()> _
        Sub SetActiveAlt(ByVal hwnd As IntPtr)

        ' ITaskbarList2 
        <PreserveSig()> _
        Sub MarkFullscreenWindow(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.Bool)> ByVal fFullscreen As Boolean)

        ' ITaskbarList3 
        Sub SetProgressValue(ByVal hwnd As IntPtr, ByVal ullCompleted As ULong, ByVal ullTotal As ULong)

        Sub SetProgressState(ByVal hwnd As IntPtr, ByVal tbpFlags As IconProgressStates)

    End Interface

    ''' <summary>
    ''' The shell's TaskbarList coclass, which hands out ITaskbarList3.
    ''' </summary>
    <ComImport(), Guid("56FDF344-FD6D-11d0-958A-006097C9A090"), ClassInterface(ClassInterfaceType.None)> _
    Friend Class CTaskbarList
    End Class
#End Region

End Class
