Imports TXTextControl

Namespace Control
''' <summary>
''' What the word editors share: the TextControl with its status bar, the value in each format,
''' loading and saving (WordData, a file), the change state and the save button. A format that the
''' TextControl refuses throws from the value properties; loading or saving a file shows the
''' refusal to the user.
''' </summary>
Public MustInherit Class WordEditorBase
    Inherits UserControl

    Protected WithEvents mTextControl As New TXTextControl.TextControl
    Protected ReadOnly mStatusBar As New TXTextControl.StatusBar
    Protected WithEvents bSave As New DevComponents.DotNetBar.ButtonX
    Private mIsStatusBar As Boolean = True, mIsShowSaveButton As Boolean = True
    ' The file the text came from (SetData) or was saved to; the save button writes it again.
    Private mFile As Data.File, mStreamType As StreamType
    Private IsLoading As Boolean

    Public Event AfterSaveClick(sender As Object, e As EventArgs)
    Public Event AfterValueChange(sender As Object, e As EventArgs)
    Public Event AfterChange(sender As Object, e As ChangeEventArgs)

    Public Sub New()
        mTextControl.Dock = DockStyle.Fill
        mStatusBar.Dock = DockStyle.Bottom
        mTextControl.StatusBar = mStatusBar
        bSave.Name = "bSave"
        bSave.Image = Global.cc.NorlaRix.My.Resources.Resources.floppy_disk24i
        bSave.Tooltip = cc.My.Texts.Save
        bSave.Size = New Size(30, 26)
    End Sub

    Public ReadOnly Property TextControl As TXTextControl.TextControl
        Get
            Return mTextControl
        End Get
    End Property
    Public ReadOnly Property StatusBar As TXTextControl.StatusBar
        Get
            Return mStatusBar
        End Get
    End Property

    Public Property IsStatusBar As Boolean
        Get
            Return mIsStatusBar
        End Get
        Set(value As Boolean)
            mIsStatusBar = value
            mStatusBar.Visible = value
        End Set
    End Property
    Public Property IsShowSaveButton As Boolean
        Get
            Return mIsShowSaveButton
        End Get
        Set(value As Boolean)
            mIsShowSaveButton = value
            bSave.Visible = value
        End Set
    End Property
    Public Property IsReadOnly As Boolean
        Get
            Return mTextControl.ReadOnly
        End Get
        Set(value As Boolean)
            mTextControl.ReadOnly = value
        End Set
    End Property
    Public Property ViewMode As ViewMode
        Get
            Return mTextControl.ViewMode
        End Get
        Set(value As ViewMode)
            mTextControl.ViewMode = value
        End Set
    End Property
    ''' <summary>Only stored.</summary>
    Public Property LoadSettings As LoadSettings
    ''' <summary>Only stored.</summary>
    Public Property SaveSettings As SaveSettings
    ''' <summary>Only stored: the button bar has no font choice.</summary>
    Public Property IsShowFontSettingButtons As Boolean
    ''' <summary>Only stored.</summary>
    Public Property IsExtendedFontSetting As Boolean

    Public Overridable Sub Quit()
        Dispose()
    End Sub

#Region "Values"
    Public Property WordValue As String
        Get
            Return GetValue(StreamType.WordprocessingML)
        End Get
        Set(value As String)
            SetValue(value, StreamType.WordprocessingML)
        End Set
    End Property
    Public Property PdfValue As String
        Get
            Return GetValue(StreamType.AdobePDF)
        End Get
        Set(value As String)
            SetValue(value, StreamType.AdobePDF)
        End Set
    End Property
    Public Property RtfValue As String
        Get
            Return GetValue(StreamType.RichTextFormat)
        End Get
        Set(value As String)
            SetValue(value, StreamType.RichTextFormat)
        End Set
    End Property
    Public Property TxtValue As String
        Get
            Return GetValue(StreamType.PlainText)
        End Get
        Set(value As String)
            SetValue(value, StreamType.PlainText)
        End Set
    End Property
    Public Property HtmlValue As String
        Get
            Return GetValue(StreamType.HTMLFormat)
        End Get
        Set(value As String)
            SetValue(value, StreamType.HTMLFormat)
        End Set
    End Property
    ''' <summary>The whole document with its formatting, to hand to another editor.</summary>
    Public Property TXTextValue As String
        Get
            Return mTextControl.Rtf
        End Get
        Set(value As String)
            SetValue(value, StreamType.RichTextFormat)
        End Set
    End Property
    Public Property TextInputPosition As InputPosition
        Get
            Return mTextControl.InputPosition
        End Get
        Set(value As InputPosition)
            mTextControl.InputPosition = value
        End Set
    End Property

    ''' <summary>
    ''' RTF and text are strings; another format travels as a string of its bytes (one character a
    ''' byte).
    ''' </summary>
    Private Function GetValue(StreamType As StreamType) As String
        Select Case StreamType
            Case StreamType.RichTextFormat : Return mTextControl.Rtf
            Case StreamType.PlainText, StreamType.PlainAnsiText : Return mTextControl.Text
        End Select
        Dim Data As Byte() = Nothing
        mTextControl.Save(Data, StreamType)
        Return ByteText.GetString(Data)
    End Function
    Private Sub SetValue(Value As String, StreamType As StreamType)
        IsLoading = True
        Try
            Select Case StreamType
                Case StreamType.RichTextFormat
                    If Value = String.Empty Then mTextControl.Clear() Else mTextControl.Rtf = Value
                Case StreamType.PlainText, StreamType.PlainAnsiText
                    mTextControl.Text = Value
                Case Else
                    mTextControl.Load(ByteText.GetBytes(Value), StreamType)
            End Select
            mTextControl.Modified = False
        Finally
            IsLoading = False
        End Try
        DoAfterValueChange()
    End Sub
    Private Shared ReadOnly ByteText As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)
#End Region

#Region "SetData/GetData"
    Public Sub SetData(WordData As cc.NorlaRix.Text.WordData)
        Select Case WordData.ContentType
            Case cc.NorlaRix.Text.WordDataContentTypes.File
                SetData(WordData.File, CType(WordData.Format, StreamType))
            Case cc.NorlaRix.Text.WordDataContentTypes.Stream
                Dim Data As New IO.MemoryStream
                WordData.Stream.CopyTo(Data)
                IsLoading = True
                Try
                    mTextControl.Load(Data.ToArray, CType(WordData.Format, StreamType))
                Finally
                    IsLoading = False
                End Try
                DoAfterValueChange()
            Case Else
                SetValue(WordData.Value, CType(WordData.Format, StreamType))
        End Select
    End Sub

    ''' <summary>
    ''' Writes the text in WordData.Format (RTF where none is set) into its content.
    ''' </summary>
    Public Sub GetData(WordData As cc.NorlaRix.Text.WordData)
        If WordData.Format = cc.NorlaRix.Text.WordDataFormats.Empty Then WordData.Format = cc.NorlaRix.Text.WordDataFormats.Rtf
        Select Case WordData.ContentType
            Case cc.NorlaRix.Text.WordDataContentTypes.File
                GetData(WordData.File, CType(WordData.Format, StreamType))
            Case cc.NorlaRix.Text.WordDataContentTypes.Stream
                Dim Data As Byte() = Nothing
                mTextControl.Save(Data, CType(WordData.Format, StreamType))
                WordData.Stream.Write(Data, 0, Data.Length)
            Case Else
                WordData.Value = GetValue(CType(WordData.Format, StreamType))
        End Select
    End Sub

    ''' <summary>
    ''' Loads File; the save button then writes it back in the same format.
    ''' </summary>
    Public Overridable Sub SetData(File As Data.File, StreamFormat As StreamType)
        IsLoading = True
        Try
            mTextControl.Load(File.LongName, StreamFormat)
            mFile = File
            mStreamType = StreamFormat
        Catch ex As Exception
            [Do].Msg(File.LongName, ex)
        Finally
            IsLoading = False
        End Try
        DoAfterValueChange()
    End Sub

    Public Overridable Function GetData(File As Data.File, StreamFormat As StreamType) As Boolean
        Try
            mTextControl.Save(File.LongName, StreamFormat)
            mFile = File
            mStreamType = StreamFormat
            Return True
        Catch ex As Exception
            [Do].Msg(File.LongName, ex)
            Return False
        End Try
    End Function
#End Region

#Region "Change"
    Public ReadOnly Property IsChanged As Boolean
        Get
            Return mTextControl.Modified
        End Get
    End Property
    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return mTextControl.TextLength = 0
        End Get
    End Property
    Public Sub SetSaved()
        mTextControl.Modified = False
        DoAfterChange()
    End Sub
    Public Sub Clear()
        IsLoading = True
        Try
            mTextControl.Clear()
            mTextControl.Modified = True
        Finally
            IsLoading = False
        End Try
        DoAfterValueChange()
    End Sub
    Public Sub DoAfterValueChange()
        RaiseEvent AfterValueChange(Me, EventArgs.Empty)
        DoAfterChange()
    End Sub
    Public Sub DoAfterChange()
        RaiseEvent AfterChange(Me, New ChangeEventArgs(IsChanged))
    End Sub
    Private Sub mTextControl_TextChanged(sender As Object, e As EventArgs) Handles mTextControl.TextChanged
        If Not IsLoading Then DoAfterValueChange()
    End Sub
#End Region

    ''' <summary>
    ''' Writes the text back into the file it came from, if any; a value is taken by the host,
    ''' which still sees it as changed.
    ''' </summary>
    Private Sub bSave_Click(sender As Object, e As EventArgs) Handles bSave.Click
        If mFile IsNot Nothing Then
            If Not GetData(mFile, mStreamType) Then Exit Sub
            SetSaved()
        End If
        RaiseEvent AfterSaveClick(Me, EventArgs.Empty)
    End Sub
End Class
End Namespace
