' Event argument types report file and directory transfers, authentication steps and overall
' progression to their handlers. Counters live in Friend fields, so code in the same assembly
' fills them in while handlers see only read-only properties. Each type builds a readable status
' line in Text from its current state. The Before variants add a Cancel flag, and for files they
' also mark the instance as preceding the transfer, which changes how transferred bytes and the
' status text are reported.
Imports cc.NorlaRix.Data

Namespace cc.NorlaRix.Remoting.Web

#Region "progress events"

#Region "transfer events"

    ''' <summary>
    ''' Describes one file transfer. IsBefore decides whether a missing byte count falls back to the
    ''' file length and whether Text reports success.
    ''' </summary>
    Public Class FileTransferEventArgs

#Region "interims"
        ''' <summary>
        ''' Part counters stay 0 when the file is not split. Text mentions parts only when mFilePart
        ''' is above 0.
        ''' </summary>
        Friend mFilePart As Integer
        Friend mFileParts As Integer
        Friend mPartLength As Integer
        Private mRetry As Integer
        Private mWebFileId As WebFileId
        Private mSending As Boolean
        ''' <summary>
        ''' Zero means no count was recorded, and BytesTransfered then substitutes TotalBytes for
        ''' after-transfer instances.
        ''' </summary>
        Friend mBytesTransfered As Integer
        Friend mNumberOfFiles As Integer
        Friend mNumberOfFile As Integer
        ''' <summary>
        ''' Only FileTransferBeforeEventArgs sets this, in its constructor, so plain instances count
        ''' as after-transfer reports.
        ''' </summary>
        Protected IsBefore As Boolean
#End Region

        Public Sub New(ByVal WebFileId As WebFileId, ByVal Sending As Boolean)
            mWebFileId = WebFileId
            mSending = Sending
        End Sub

        Public ReadOnly Property FilePart() As Integer
            Get
                Return mFilePart
            End Get
        End Property
        Public ReadOnly Property FileParts() As Integer
            Get
                Return mFileParts
            End Get
        End Property
        Public ReadOnly Property PartLength() As Integer
            Get
                Return mPartLength
            End Get
        End Property
        ''' <summary>
        ''' The retry count is changed through this Friend method rather than a setter, so handlers
        ''' cannot alter it.
        ''' </summary>
        Friend Sub SetRetry(ByVal Retry As Integer)
            mRetry = Retry
        End Sub
        Public ReadOnly Property Retry() As Integer
            Get
                Return mRetry
            End Get
        End Property
        Public ReadOnly Property WebFileId() As WebFileId
            Get
                Return mWebFileId
            End Get
        End Property
        Public ReadOnly Property Sending() As Boolean
            Get
                Return mSending
            End Get
        End Property
        ''' <summary>
        ''' A recorded count wins. Otherwise an after-transfer instance reports the whole file, so a
        ''' 4096-byte file with no count gives 4096. A Before instance with no count gets the
        ''' Integer default, 0.
        ''' </summary>
        Public ReadOnly Property BytesTransfered() As Integer
            Get
                Dim BT As Integer
                If mBytesTransfered > 0 Then
                    BT = mBytesTransfered
                ElseIf Not IsBefore Then
                    BT = TotalBytes
                End If
                Return BT
            End Get
        End Property

        ''' <summary>
        ''' Unset or non-positive values read as 1, so a single-file transfer reports file 1 of 1.
        ''' </summary>
        Public ReadOnly Property NumberOfFiles() As Integer
            Get
                If mNumberOfFiles > 0 Then
                    Return mNumberOfFiles
                Else
                    Return 1
                End If
            End Get
        End Property
        Public ReadOnly Property NumberOfFile() As Integer
            Get
                If mNumberOfFile > 0 Then
                    Return mNumberOfFile
                Else
                    Return 1
                End If
            End Get
        End Property
        ''' <summary>
        ''' TB keeps its default of 0 when no WebFileId was supplied.
        ''' </summary>
        Public ReadOnly Property TotalBytes() As Integer
            Get
                Dim TB As Integer
                If WebFileId IsNot Nothing Then
                    TB = WebFileId.Length
                Else
                End If
                Return TB
            End Get
        End Property

        ''' <summary>
        ''' For example, a send of part 2 of 3 on retry 1 after the transfer reads "Sending file
        ''' 'x', length 1.50 KB, part 2 of 3, retry 1, successful" followed by the byte count.
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Dim T As String = String.Empty
                ' A missing WebFileId throws at the Id access. The exception is caught, so the
                ' getter returns the text built up to that point instead of failing.
                Try
                    If Sending Then T = "Sending" Else T = "Receiving"
                    T &= " file '" & WebFileId.Id & "'"
                    ' Bytes are divided by 1024 and formatted with two decimals, so 1536 becomes
                    ' "1.50 KB".
                    T &= ", length " & (WebFileId.Length / 1024).ToString("#,0.00 KB")
                    If FilePart > 0 Then T &= ", part " & FilePart & " of " & FileParts
                    If Retry > 0 Then T &= ", retry " & Retry
                    If Not IsBefore Then
                        T &= ", successful"
                        If FilePart > 0 Then T &= " " & (BytesTransfered / 1024).ToString("#,0.00 KB")
                    End If
                Catch ex As Exception : [Do].Msg("FileTransferEventArgs.Text", ex) : End Try
                Return T
            End Get
        End Property
        ''' <summary>
        ''' This is a public field so that a failure can be attached to the event.
        ''' </summary>
        Public Ex As Exception

    End Class

    ''' <summary>
    ''' Handlers can set Cancel before the transfer starts. IsBefore = True makes Text omit
    ''' "successful" and makes BytesTransfered report 0 until a count is recorded.
    ''' </summary>
    Public Class FileTransferBeforeEventArgs : Inherits FileTransferEventArgs
        Public Cancel As Boolean
        Public Sub New(ByVal WebFileId As WebFileId, ByVal Sending As Boolean)
            MyBase.New(WebFileId, Sending)
            IsBefore = True
        End Sub
    End Class

    Public Class DirTransferEventArgs
        Public Sub New(ByVal DirName As String, ByVal Sending As Boolean)
            mDirName = DirName : mSending = Sending
        End Sub
        Public ReadOnly Property DirName() As String
            Get
                Return mDirName
            End Get
        End Property
        Private mDirName As String
        Public ReadOnly Property Sending() As Boolean
            Get
                Return mSending
            End Get
        End Property
        Private mSending As Boolean
        ''' <summary>
        ''' Only assembly code sets completion. Text appends ", successful" only when it is True.
        ''' </summary>
        Friend mCompleted As Boolean
        Public ReadOnly Property Completed() As Boolean
            Get
                Return mCompleted
            End Get
        End Property
        Public Ex As Exception
        Public Cancel As Boolean
        Public Property TotalBytes() As Integer
        Public Property NumberOfFiles() As Integer
        ''' <summary>
        ''' For example, a finished receive of "docs" reads "Receiving directory docs, successful".
        ''' </summary>
        Public ReadOnly Property Text() As String
            Get
                Dim T As String = String.Empty
                If Sending Then T = "Sending" Else T = "Receiving"
                T &= " directory " & DirName
                If Completed Then T &= ", successful"
                Return T
            End Get
        End Property
    End Class

#End Region


#Region "authentication"

    ''' <summary>
    ''' Reports the stages of contacting and authenticating against a server for one user. mAction
    ''' and mCompleted are filled in by assembly code as the stage advances.
    ''' </summary>
    Public Class AuthenticationEventArgs

        Public Enum Actions
            Knocking
            Knocked
            Authenticating
            Authenticated
        End Enum

        Public Sub New(ByVal UserId As String)
            mUserId = UserId
        End Sub
        Friend mCompleted As Boolean
        Public ReadOnly Property UserId() As String
            Get
                Return mUserId
            End Get
        End Property
        Private mUserId As String
        Friend mAction As Actions
        Friend Sub SetRetry(ByVal Retry As Integer)
            mRetry = Retry
        End Sub
        Public ReadOnly Property Retry() As Integer
            Get
                Return mRetry
            End Get
        End Property
        Private mRetry As Integer
        Public ReadOnly Property Completed() As Boolean
            Get
                Return mCompleted
            End Get
        End Property
        Public ReadOnly Property Action() As Actions
            Get
                Return mAction
            End Get
        End Property
        Public ReadOnly Property Text() As String
            Get
                Dim A As String = String.Empty
                ' An Action outside the four cases leaves A empty.
                Select Case Action
                    Case Actions.Knocking : A = "Asking Server"
                    Case Actions.Knocked : A = "Server asked"
                    Case Actions.Authenticating : A = "Authenticating"
                    Case Actions.Authenticated : A = "Authentication "
                End Select
                ' A retry is mentioned only from 2 upward, unlike file transfers, which show it
                ' from 1.
                If Retry > 1 Then A &= ", Retry " & Retry
                ' When a step is not completed, only the result stages Knocked and Authenticated
                ' say "failed". For example, Knocked on retry 2 without completion reads "Server
                ' asked, Retry 2, failed", while an incomplete Knocking stays "Asking Server".
                If Completed Then A &= ", successful" Else If Action = Actions.Knocked Or Action = Actions.Authenticated Then A &= ", failed"
                Return A
            End Get
        End Property
        Public Ex As Exception
        Public Cancel As Boolean

    End Class

#End Region

#Region "progression"

    ''' <summary>
    ''' Adds a Cancel flag for handlers that run before a progression step.
    ''' </summary>
    Public Class ProgressionBeforeEventArgs : Inherits ProgressionEventArgs
        Public Cancel As Boolean
    End Class

    ''' <summary>
    ''' Aggregate progress over possibly many files. All values come from Friend fields set by
    ''' assembly code, and non-positive values read as 0.
    ''' </summary>
    Public Class ProgressionEventArgs

        Friend mText As String
        Friend mPartialFilePart As Integer
        Friend mBytesCompleted As Integer
        Friend mNumberOfFiles As Integer
        Friend mNumberOfFile As Integer
        Friend mTotalBytes As Integer

        Public ReadOnly Property Text() As String
            Get
                Return mText
            End Get
        End Property
        ''' <summary>
        ''' iStep records the last step reached, so a caught exception is reported with the step
        ''' where it failed.
        ''' </summary>
        Public ReadOnly Property PercentCompleted() As Decimal
            Get
                Dim Percent As Decimal, iStep As Integer
                Try
                    iStep = 1 : Dim oTotalBytes As Integer = mTotalBytes : iStep = 2
                    ' A zero total returns 0 (Nothing for Decimal) instead of dividing by zero.
                    If oTotalBytes = 0 Then iStep = 3 : Percent = Nothing : Return Percent
                    ' Overshoot is capped, so 3000 completed of 2048 gives 100.
                    iStep = 4 : If mBytesCompleted > oTotalBytes Then Percent = 100 : Return Percent
                    ' For example, 512 of 2048 gives 0.25, times 100 is 25, rounded to two
                    ' decimals is 25.
                    iStep = 5 : If oTotalBytes <> 0 Then iStep = 6 : Dim P As Decimal = (BytesCompleted / oTotalBytes) : iStep = 7 : P = P * 100 : iStep = 8 : P = Math.Round(P, 2) : iStep = 9 : Percent = P : Return Percent
                Catch ex As Exception : [Do].Msg("PercentCompleted.Step" & iStep, ex) : End Try
                Return Percent
            End Get
        End Property
        ''' <summary>
        ''' When the field is not positive the getter reaches End Get without a Return and yields
        ''' the Integer default, 0. The same holds for the getters below.
        ''' </summary>
        Public ReadOnly Property PartialFilePart() As Integer
            Get
                If mPartialFilePart > 0 Then
                    Return mPartialFilePart
                Else
                End If
            End Get
        End Property
        Public ReadOnly Property BytesCompleted() As Integer
            Get
                If mBytesCompleted > 0 Then
                    Return mBytesCompleted
                Else
                End If
            End Get
        End Property
        Public ReadOnly Property NumberOfFiles() As Integer
            Get
                If mNumberOfFiles > 0 Then
                    Return mNumberOfFiles
                Else
                End If
            End Get
        End Property
        Public ReadOnly Property NumberOfFile() As Integer
            Get
                If mNumberOfFile > 0 Then
                    Return mNumberOfFile
                Else
                End If
            End Get
        End Property
        Public ReadOnly Property TotalBytes() As Integer
            Get
                If mTotalBytes > 0 Then
                    Return mTotalBytes
                Else
                End If
            End Get
        End Property

    End Class


#End Region

#End Region

End Namespace
