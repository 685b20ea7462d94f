' Wraps the application clipboard through My.Computer.Clipboard. It reads and writes file and
' directory drop lists together with a four-byte "Preferred DropEffect" stream, images, and named
' formats that hold a DataBox stored as XML text. A nested ClipboardWatcher, shared as one
' singleton, raises Changed either from the Windows clipboard viewer chain or from a one-second
' poll elsewhere. Each ClipBoard instance handles that event, raises AfterClipboardChange and then
' the per-kind and per-format events through DoFormatEvents. Formats written through SetData are
' remembered so that Quit can blank them out.
Imports System.IO

Namespace NorlaRix.Data

  Public Class ClipBoard
    Public Delegate Sub FileDataChangedEventHandler(ByVal sender As Object, ByVal e As ClipBoardEventArgs)
    Public Delegate Sub ImageDataChangedEventHandler(ByVal sender As Object, ByVal e As ClipBoardEventArgs)
    Public Delegate Sub AfterClipboardChangeEventHandler(ByVal sender As Object, ByVal e As ClipBoardEventArgs)
    Public Delegate Sub AfterDataContentEventHandler(ByVal sender As Object, ByVal e As ClipboardDataEventArgs)

    ''' <summary>
    ''' Shared by all instances and overwritten on every DoFormatEvents run; it ends holding the
    ''' last listed format whose data is present, or empty when there is none.
    ''' </summary>
    Public Shared DataFormat As String

    Public Event FileDataChanged As FileDataChangedEventHandler
    Public Event ImageDataChanged As ImageDataChangedEventHandler
    Public Event AfterClipboardChange As AfterClipboardChangeEventHandler
    Public Event AfterDataContent As AfterDataContentEventHandler

    ''' <summary>
    ''' Formats this instance wrote through SetData; created lazily in AddOwnFormat, so it stays
    ''' Nothing until the first write.
    ''' </summary>
    Private OwnFormats As cc.NorlaRix.Text.StringCollection

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Raises at most one of FileDataChanged or ImageDataChanged, with a file drop list taking
    ''' precedence over an image. It then raises one AfterDataContent for each format the data
    ''' object lists natively (GetFormats(False) leaves out converted formats) and actually holds.
    ''' Any exception ends the run silently, so events later in the sequence may not fire.
    ''' </summary>
    Private Sub DoFormatEvents()
      Try

        If (My.Computer.Clipboard.ContainsFileDropList) Then
          Dim e As New ClipBoardEventArgs(Me)
          RaiseEvent FileDataChanged(Me, e)
        ElseIf (My.Computer.Clipboard.ContainsImage) Then
          Dim e As New ClipBoardEventArgs(Me)
          RaiseEvent ImageDataChanged(Me, e)
        End If

        ' Reset before the loop so that a clipboard with no formats leaves DataFormat empty
        ' instead of the previous value.
        DataFormat = String.Empty
        For Each format As String In My.Computer.Clipboard.GetDataObject.GetFormats(False)
          If My.Computer.Clipboard.ContainsData(format) Then
            DataFormat = format
            Dim e As New ClipboardDataEventArgs(format)
            RaiseEvent AfterDataContent(Me, e)
          End If
        Next
      Catch ex As Exception
      End Try
    End Sub

    Public Sub Clear()
      My.Computer.Clipboard.Clear()
    End Sub

    ''' <summary>
    ''' Disposes the shared watcher singleton, so every ClipBoard instance stops receiving changes
    ''' until RefreshWatcher is called. Each own format still present is then set to Nothing and the
    ''' list is emptied.
    ''' </summary>
    Public Sub Quit()
      Me._Watcher.Dispose()
      If (Not OwnFormats Is Nothing) Then
        For Each format As String In OwnFormats
          If My.Computer.Clipboard.ContainsData(format) Then
            My.Computer.Clipboard.SetData(format, Nothing)
          End If
        Next
        OwnFormats.Clear()
      End If
    End Sub


    ''' <summary>
    ''' Returns the first byte of the "Preferred DropEffect" data when files are on the clipboard,
    ''' otherwise -1. ms is typed Object, so Read is bound late against whatever GetData returns.
    ''' Example: after SetFiles with Copy, the first byte is 5 and 5 is returned.
    ''' </summary>
    Public ReadOnly Property DropEffect() As Integer
      Get
        If (Me.CanPasteFiles AndAlso My.Computer.Clipboard.ContainsData("Preferred DropEffect")) Then
          Dim ms As Object = My.Computer.Clipboard.GetData("Preferred DropEffect")
          Dim effectBytes(3) As Byte
          ms.Read(effectBytes, 0, effectBytes.Length)
          Return effectBytes(0)
        Else
          Return -1
        End If
      End Get
    End Property

    ''' <summary>
    ''' DragDropEffects.Move has the value 2, the same as FilesSetDropDownEffects.Move, so files set
    ''' with Move read back True; a DropEffect of -1 gives False.
    ''' </summary>
    Public ReadOnly Property IsMoveFilesEffect() As Boolean
      Get
        Return Me.DropEffect = DragDropEffects.Move
      End Get
    End Property

    ''' <summary>
    ''' Evaluates exactly like IsMoveFilesEffect.
    ''' </summary>
    Public ReadOnly Property IsCutEffect() As Boolean
      Get
        Return Me.DropEffect = DragDropEffects.Move
      End Get
    End Property

    ''' <summary>
    ''' True only when the first effect byte is 5, the enum's Copy value as written by SetFiles,
    ''' SetDirs and SetImage.
    ''' </summary>
    Public ReadOnly Property IsCopyEffect() As Boolean
      Get
        Return Me.DropEffect = FilesSetDropDownEffects.Copy
      End Get
    End Property

    ''' <summary>
    ''' Builds a new Files list from the drop list, keeping only paths that exist as files at this
    ''' moment. When no drop list is present an empty list comes back, not Nothing.
    ''' </summary>
    Public Function GetFiles() As Files
      Dim res As New Files
      If My.Computer.Clipboard.ContainsFileDropList Then
        For Each item As String In My.Computer.Clipboard.GetFileDropList()
          If IO.File.Exists(item) Then
            Dim f As New File(item)
            res.Add(f)
          End If
        Next
      End If
      Return res
    End Function

    ''' <summary>
    ''' Directory counterpart of GetFiles, keeping only the entries for which Directory.Exists is
    ''' true; a mixed drop list is split between the two methods.
    ''' </summary>
    Public Function GetDirs() As Dirs
      Dim res As New Dirs
      If My.Computer.Clipboard.ContainsFileDropList Then
        For Each item As String In My.Computer.Clipboard.GetFileDropList()
          If IO.Directory.Exists(item) Then
            Dim d As New Dir(item)
            res.Add(d)
          End If
        Next
      End If
      Return res
    End Function

    Public ReadOnly Property CanPasteText() As Boolean
      Get
        Return My.Computer.Clipboard.ContainsText
      End Get
    End Property

    Public ReadOnly Property CanPasteFiles() As Boolean
      Get
        Return My.Computer.Clipboard.ContainsFileDropList
      End Get
    End Property

    ''' <summary>
    ''' Default property, so clip("SomeFormat") tests whether data is present in that format.
    ''' </summary>
    Default Public ReadOnly Property CanPaste(ByVal Format As String) As Boolean
      Get
        Return My.Computer.Clipboard.ContainsData(Format)
      End Get
    End Property

    ''' <summary>
    ''' Values written into the first byte of the "Preferred DropEffect" stream and read back by
    ''' DropEffect and the Is...Effect properties.
    ''' </summary>
    Enum FilesSetDropDownEffects
      Copy = 5
      Move = 2
    End Enum

    Public Function GetImage() As Image
      If (My.Computer.Clipboard.ContainsImage) Then
        Return My.Computer.Clipboard.GetImage
      Else
        Return Nothing
      End If
    End Function

    Public ReadOnly Property CanPasteImage() As Boolean
      Get
        Return My.Computer.Clipboard.ContainsImage
      End Get
    End Property

    ''' <summary>
    ''' Clears the clipboard first, so an empty Files leaves the clipboard empty rather than
    ''' unchanged. Otherwise each file's LongName goes into a string array stored as "FileDrop" with
    ''' autoconvert, next to a four-byte stream holding the effect followed by zeros. Example: two
    ''' files with Move give two paths and the bytes 2,0,0,0.
    ''' </summary>
    Public Sub SetFiles(ByVal Value As Files, ByVal Effect As FilesSetDropDownEffects)
      My.Computer.Clipboard.Clear()
      If Value.Count = 0 Then
        Exit Sub
      End If

      Dim sc(Value.Count - 1) As String
      Dim i As Integer
      For Each f As File In Value
        sc(i) = f.LongName
        i += 1
      Next

      Dim effectBytes(3) As Byte
      effectBytes(0) = Effect
      effectBytes(1) = Nothing
      effectBytes(2) = Nothing
      effectBytes(3) = Nothing
      Dim ms As IO.Stream = New IO.MemoryStream(4)
      ms.Write(effectBytes, 0, effectBytes.Length)

      Dim dob As New DataObject
      dob.SetData("FileDrop", True, sc)
      dob.SetData("Preferred DropEffect", ms)
      My.Computer.Clipboard.SetDataObject(dob)
    End Sub

    ''' <summary>
    ''' Same steps as SetFiles but built from Dir.LongName; because both methods clear first, only
    ''' the last call's entries remain.
    ''' </summary>
    Public Sub SetDirs(ByVal Value As Dirs, ByVal Effect As FilesSetDropDownEffects)
      My.Computer.Clipboard.Clear()
      If Value.Count = 0 Then
        Exit Sub
      End If

      Dim sc(Value.Count - 1) As String
      Dim i As Integer
      For Each d As Dir In Value
        sc(i) = d.LongName
        i += 1
      Next

      Dim effectBytes(3) As Byte
      effectBytes(0) = Effect
      effectBytes(1) = Nothing
      effectBytes(2) = Nothing
      effectBytes(3) = Nothing
      Dim ms As IO.Stream = New IO.MemoryStream(4)
      ms.Write(effectBytes, 0, effectBytes.Length)

      Dim dob As New DataObject
      dob.SetData("FileDrop", True, sc)
      dob.SetData("Preferred DropEffect", ms)
      My.Computer.Clipboard.SetDataObject(dob)
    End Sub

    ''' <summary>
    ''' Stores the image as Bitmap with autoconversion plus the same effect stream; a Nothing image
    ''' only clears the clipboard.
    ''' </summary>
    Public Sub SetImage(ByVal Value As Image, ByVal Effect As FilesSetDropDownEffects)
      My.Computer.Clipboard.Clear()
      If (Value Is Nothing) Then
        Exit Sub
      End If

      Dim effectBytes(3) As Byte
      effectBytes(0) = Effect
      effectBytes(1) = Nothing
      effectBytes(2) = Nothing
      effectBytes(3) = Nothing
      Dim ms As IO.Stream = New IO.MemoryStream(4)
      ms.Write(effectBytes, 0, effectBytes.Length)

      Dim dob As New DataObject
      dob.SetData(DataFormats.Bitmap, True, Value)
      dob.SetData("Preferred DropEffect", ms)
      My.Computer.Clipboard.SetDataObject(dob)
    End Sub

    ''' <summary>
    ''' Records each format once, ignoring duplicates, but raises AfterDataContent on every write,
    ''' repeated ones included.
    ''' </summary>
    Private Sub AddOwnFormat(ByVal Format As String)
      If OwnFormats Is Nothing Then
        OwnFormats = New cc.NorlaRix.Text.StringCollection
      End If
      If Not OwnFormats.Contains(Format) Then
        OwnFormats.Add(Format)
      End If
      Dim e As New ClipboardDataEventArgs(Format)
      RaiseEvent AfterDataContent(Me, e)
    End Sub

    ''' <summary>
    ''' Writes the object's box under its own ClipboardFormat, then records that format for Quit.
    ''' </summary>
    Public Overloads Sub SetData(ByVal Value As IClipboardData)
      SetClipBoard(Value)
      Me.AddOwnFormat(Value.ClipboardFormat)
    End Sub

    Public Overloads Sub SetData(ByVal Format As String, ByVal Data As DataBox)
      SetClipBoard(Format, Data)
      Me.AddOwnFormat(Format)
    End Sub

    Public Overloads Function GetData(ByVal Value As IClipboardData) As Boolean
      Return GetClipBoard(Value)
    End Function

    Public Overloads Function GetData(ByVal Format As String) As DataBox
      Return GetClipBoard(Format)
    End Function

    ''' <summary>
    ''' Both writers end in the overload below, which turns the box into XML text and replaces the
    ''' whole clipboard content, so any other formats are lost.
    ''' </summary>
    Public Shared Sub SetClipBoard(ByVal Value As IClipboardData)
      cc.NorlaRix.Data.ClipBoard.SetClipBoard(Value.ClipboardFormat, Value.ToBox())
    End Sub

    Public Shared Sub SetClipBoard(ByVal Format As String, ByVal Data As DataBox)
      My.Computer.Clipboard.Clear()
      My.Computer.Clipboard.SetData(Format, Data.ToXml)
    End Sub

    ''' <summary>
    ''' Fills Value from the box read under its ClipboardFormat and returns True. When no readable
    ''' box is found, the function ends without a Return, yielding False and leaving Value
    ''' untouched.
    ''' </summary>
    Public Shared Function GetClipBoard(ByVal Value As IClipboardData) As Boolean
      Dim db As DataBox = cc.NorlaRix.Data.ClipBoard.GetClipBoard(Value.ClipboardFormat)
      If Not db Is Nothing Then
        Value.FromBox(db)
        Return True
      End If
    End Function

    ''' <summary>
    ''' Only string data counts, because TryCast yields Nothing for other types and for absent
    ''' formats. A parse exception returns Nothing instead of a partly filled box.
    ''' </summary>
    Public Shared Function GetClipBoard(ByVal Format As String) As DataBox
      Dim d As String = TryCast(My.Computer.Clipboard.GetData(Format), String)
      If Not d Is Nothing Then
        Dim box As New DataBox(Format)
        Try
          box.FromXml(d)
        Catch ex As Exception
          Return Nothing
        End Try
        Return box
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Bound to the current singleton at construction; RefreshWatcher reassigns it, and WithEvents
    ''' moves the Changed handler to the new instance.
    ''' </summary>
    Private WithEvents _Watcher As ClipboardWatcher = ClipboardWatcher.Singleton

    ''' <summary>
    ''' Raised with the watcher as sender and this ClipBoard in the args, before the
    ''' content-specific events.
    ''' </summary>
    Private Sub _Watcher_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles _Watcher.Changed
      Dim args As New ClipBoardEventArgs(Me)
      RaiseEvent AfterClipboardChange(sender, args)
      DoFormatEvents()
    End Sub

    ''' <summary>
    ''' A NativeWindow that joins the clipboard viewer chain on Windows NT: it registers its handle
    ''' with SetClipboardViewer, keeps the next viewer's handle in _hview and forwards chain
    ''' messages to it.
    ''' </summary>
    Public Class ClipboardWatcher
      Inherits NativeWindow
      Implements IDisposable

      ''' <summary>
      ''' Created when the class is first used and shared by all ClipBoard instances.
      ''' </summary>
      Public Shared Singleton As ClipboardWatcher = New ClipboardWatcher

      Public Event Changed As EventHandler

      ''' <summary>
      ''' Replaces the shared instance; ClipBoard.RefreshWatcher then rebinds its field to the new
      ''' one.
      ''' </summary>
      Friend Shared Sub RefreshWatcher()
        Singleton = New ClipboardWatcher()
      End Sub

      <Runtime.InteropServices.DllImport("user32")> _
         Private Shared Function SetClipboardViewer(ByVal hWnd As IntPtr) As IntPtr
      End Function

      <Runtime.InteropServices.DllImport("user32")> _
         Private Shared Function ChangeClipboardChain(ByVal hWndRemove As IntPtr, ByVal hWndNewNext As IntPtr) As Boolean
      End Function

      <Runtime.InteropServices.DllImport("user32")> _
         Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
      End Function

      Private Sub New()
        ' Outside Windows there is no viewer chain (user32): a timer looks at the clipboard once a
        ' second and reports a change of its formats or text, as WM_DRAWCLIPBOARD does.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
          Poll = New System.Windows.Forms.Timer With {.Interval = 1000, .Enabled = True}
          Exit Sub
        End If
        MyBase.CreateHandle(New CreateParams())
        _hview = SetClipboardViewer(Handle)
      End Sub

      ''' <summary>
      ''' On WM_DRAWCLIPBOARD it raises Changed, then passes the message on so the next viewer is
      ''' notified too. On WM_CHANGECBCHAIN, if the window being removed is our next one, its
      ''' successor in LParam becomes _hview; otherwise the message is forwarded. Both messages then
      ''' reach the base handler.
      ''' </summary>
      Protected Overrides Sub WndProc(ByRef m As Message)
        Select Case m.Msg
          Case &H308 'WM_DRAWCLIPBOARD
            RaiseEvent Changed(Me, EventArgs.Empty)
            If Not _hview.Equals(IntPtr.Zero) Then
              SendMessage(_hview, m.Msg, m.WParam, m.LParam)
            End If
          Case &H30D 'WM_CHANGECBCHAIN
            If m.WParam.Equals(_hview) Then
              _hview = m.LParam
            ElseIf Not _hview.Equals(IntPtr.Zero) Then
              SendMessage(_hview, m.Msg, m.WParam, m.LParam)
            End If
        End Select
        MyBase.WndProc(m)
      End Sub

      ''' <summary>
      ''' Next window in the viewer chain; Zero means this watcher is last and nothing is forwarded.
      ''' </summary>
      Private _hview As IntPtr
      Private disposedValue As Boolean = False
      Private WithEvents Poll As System.Windows.Forms.Timer
      ''' <summary>
      ''' Last seen signature: the native format names joined by "|", followed by the text. It
      ''' starts as Nothing, and VB's = treats Nothing as equal to "", so an empty clipboard on the
      ''' first tick raises nothing.
      ''' </summary>
      Private PollContent As String

      Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Poll.Tick
        Dim Data As IDataObject = My.Computer.Clipboard.GetDataObject
        ' Example: copying the same text twice yields the same signature, so the second copy
        ' raises no event.
        Dim Content As String = If(Data Is Nothing, "", String.Join("|", Data.GetFormats(False)) & My.Computer.Clipboard.GetText)
        If Content = PollContent Then Exit Sub
        PollContent = Content
        RaiseEvent Changed(Me, EventArgs.Empty)
      End Sub

      'IDisposable
      Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' A polling watcher only stops its timer. A Windows watcher leaves the viewer chain,
        ' handing over _hview as the next window, and destroys its handle. disposedValue makes
        ' repeated calls do nothing.
        If Not Me.disposedValue AndAlso Poll IsNot Nothing Then
          Poll.Dispose()
        ElseIf Not Me.disposedValue Then

          ChangeClipboardChain(Handle, _hview)
          MyBase.DestroyHandle()
        End If
        Me.disposedValue = True
      End Sub

      Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
      End Sub

    End Class

    ''' <summary>
    ''' Needed after Quit has disposed the shared watcher: it creates a new one and rebinds this
    ''' instance's handler to it.
    ''' </summary>
    Public Sub RefreshWatcher()
      ClipboardWatcher.RefreshWatcher()
      _Watcher = ClipboardWatcher.Singleton
    End Sub

  End Class

  ''' <summary>
  ''' Holds no snapshot: each property queries the live clipboard through the referenced ClipBoard
  ''' when read, so a handler sees the current content.
  ''' </summary>
  Public Class ClipBoardEventArgs

    Public ReadOnly ClipBoard As cc.NorlaRix.Data.ClipBoard

    Public Sub New(ByVal ClipBoard As cc.NorlaRix.Data.ClipBoard)
      Me.ClipBoard = ClipBoard
    End Sub

    Public ReadOnly Property CanPasteText() As Boolean
      Get
        Return Me.ClipBoard.CanPasteText
      End Get
    End Property

    Public ReadOnly Property CanPasteFiles() As Boolean
      Get
        Return Me.ClipBoard.CanPasteFiles
      End Get
    End Property

    Public ReadOnly Property CanPasteImage() As Boolean
      Get
        Return Me.ClipBoard.CanPasteImage
      End Get
    End Property

    Default Public ReadOnly Property CanPaste(ByVal Format As String) As Boolean
      Get
        Return Me.ClipBoard.CanPaste(Format)
      End Get
    End Property

    Public ReadOnly Property IsMoveFilesEffect() As Boolean
      Get
        Return Me.ClipBoard.IsMoveFilesEffect
      End Get
    End Property

    Public ReadOnly Property IsCutEffect() As Boolean
      Get
        Return Me.ClipBoard.IsCutEffect
      End Get
    End Property

    Public ReadOnly Property IsCopyEffect() As Boolean
      Get
        Return Me.ClipBoard.IsCopyEffect
      End Get
    End Property

  End Class

  ''' <summary>
  ''' Carries only the format name; GetData reads the clipboard at the moment it is called.
  ''' </summary>
  Public Class ClipboardDataEventArgs

    Public ReadOnly Format As String

    Public Sub New(ByVal Format As String)
      Me.Format = Format
    End Sub

    Public Overloads Function GetData() As DataBox
      Return ClipBoard.GetClipBoard(Me.Format)
    End Function

    Public Overloads Function GetData(ByVal Value As IClipboardData) As Boolean
      Return cc.NorlaRix.Data.ClipBoard.GetClipBoard(Value)
    End Function

  End Class

  ''' <summary>
  ''' Name is fixed at construction, while Instance is a writable field that starts as Nothing.
  ''' </summary>
  Public Class ClipboardInstanceEventArgs
    Public ReadOnly Name As String
    Public Instance As IClipboardData

    Public Sub New(ByVal Name As String)
      Me.Name = Name
    End Sub

  End Class

End Namespace
