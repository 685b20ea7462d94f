' Opens the shell properties sheet for a file or folder by calling ShellExecuteEx with the
' Properties verb. Set the path through the constructor or the Path property before calling
' ShowDirFilePropertiesDialog. That method returns 0 on success or a Win32 error code, and
' GetErrMsg turns such a code into the system message text.
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Namespace NorlaRix.Data
Friend Class DirFilePropertiesDialog
    ''' <summary>
    ''' This structure is passed by reference to shell32, so the field order and types must match
    ''' the native layout, and cbSize tells the shell which layout it receives.
    ''' </summary>
    Private Structure SHELLEXECUTEINFO
        Friend cbSize As Integer
        Friend fMask As Integer
        Friend hWnd As IntPtr
        Friend lpVerb As String
        Friend lpFile As String
        Friend lpParameters As String
        Friend lpDirectory As String
        Friend nShow As Integer
        Friend hInstApp As IntPtr
        Friend lpIDList As IntPtr
        Friend lpClass As String
        Friend hkeyClass As IntPtr
        Friend dwHotKey As Integer
        Friend hIcon As IntPtr
        Friend hProcess As IntPtr
    End Structure

    Private Declare Function ShellExecuteEx Lib "shell32.dll" (ByRef s As SHELLEXECUTEINFO) As Integer
    Private Const SW_SHOW As Integer = 5
    Private Const SEE_MASK_INVOKEIDLIST As Integer = 12
    Private Const SEE_MASK_FLAG_NO_UI As Integer = &H400

    Private mPath As String

    Public Sub New()

    End Sub

    Public Sub New(Path As String)
        mPath = Path
    End Sub

    Public Property Path() As String
        Get
            Path = mPath
        End Get
        Set(p As String)
            mPath = p
        End Set
    End Property

    Public Function GetErrMsg(ErrNumber As Integer) As String
        Return New Win32Exception(ErrNumber).Message
    End Function

    Public Function ShowDirFilePropertiesDialog(Optional SuppressErrMsg As Boolean = False) As Integer
        Dim t As New SHELLEXECUTEINFO
        With t
            .cbSize = Marshal.SizeOf(GetType(SHELLEXECUTEINFO))
            .lpFile = mPath
            .nShow = SW_SHOW
            ' This mask lets the shell resolve the verb through the item's context menu handlers,
            ' which the Properties verb depends on.
            .fMask = SEE_MASK_INVOKEIDLIST
            ' Or keeps the verb-list bit and adds the flag that stops the shell from showing its
            ' own error dialogs.
            If SuppressErrMsg Then .fMask = .fMask Or SEE_MASK_FLAG_NO_UI
            .lpVerb = "Properties"
        End With
        ' ShellExecuteEx returns nonzero on success. Because a Declare function records the last
        ' Win32 error, LastDllError then holds the code of the failed call.
        If ShellExecuteEx(t) Then Return 0
        Return Err.LastDllError
    End Function

End Class
End Namespace
