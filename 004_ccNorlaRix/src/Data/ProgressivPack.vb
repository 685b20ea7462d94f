' Names packs as directory + prefix + zero-padded number + suffix. Each part's setter stores the
' new value and calls SetNewName, which rebuilds Name through ProgressivNameOf. The shared methods
' search a directory with a wildcard pattern for the highest number in use. From that number they
' derive the next free name or open the pack that already exists.
Namespace Data
    Public Class ProgressivPack : Inherits Pack

#Region " Constructors "
        ''' <summary>
        ''' Private so that callers can only use the five-part constructor, which fills the fields
        ''' the name setters rely on.
        ''' </summary>
        Private Sub New(ByVal File As File)
            MyBase.New(File)
        End Sub
        Private Sub New(ByVal FileName As String)
            MyBase.New(FileName)
        End Sub
        Private Sub New(ByVal FileId As FileId)
            MyBase.New(FileId)
        End Sub

        ''' <summary>
        ''' Example: prefix "Log", number 7, length 3 and suffix ".zip" give the path FileDir +
        ''' "Log007.zip". The base class gets this path before the fields are stored.
        ''' </summary>
        Public Sub New(ByVal Dir As Dir, ByVal NamePartBeforeProgr As String, ByVal ProgressivNumber As Integer, ByVal ProgressivLenght As Integer, ByVal NamePartAfterProgr As String)
            MyBase.New(ProgressivNameOf(Dir, NamePartBeforeProgr, ProgressivNumber, ProgressivLenght, NamePartAfterProgr))
            mNamePartBeforeProgr = NamePartBeforeProgr
            mProgressivNumber = ProgressivNumber
            mProgressivLenght = ProgressivLenght
            mNamePartAfterProgr = NamePartAfterProgr
        End Sub
#End Region

#Region " Properities "
        Private mNamePartBeforeProgr As String
        Public Property NamePartBeforeProgr() As String
            Get
                Return mNamePartBeforeProgr
            End Get
            Set(ByVal value As String)
                ' Renames immediately, so changing several parts one after another renames once
                ' per change.
                mNamePartBeforeProgr = value
                SetNewName()
            End Set
        End Property

        Private mProgressivLenght As Integer
        Public Property ProgressivLenght() As Integer
            Get
                Return mProgressivLenght
            End Get
            Set(ByVal value As Integer)
                mProgressivLenght = value
                SetNewName()
            End Set
        End Property

        Private mProgressivNumber As Integer
        Public Property ProgressivNumber() As Integer
            Get
                Return mProgressivNumber
            End Get
            Set(ByVal value As Integer)
                mProgressivNumber = value
                SetNewName()
            End Set
        End Property

        Private mNamePartAfterProgr As String
        Public Property NamePartAfterProgr() As String
            Get
                Return mNamePartAfterProgr
            End Get
            Set(ByVal value As String)
                mNamePartAfterProgr = value
                SetNewName()
            End Set
        End Property

        Private Sub SetNewName()
            Name = ProgressivNameOf(Me.Dir, NamePartBeforeProgr, ProgressivNumber, mProgressivLenght, NamePartAfterProgr)
        End Sub
#End Region

#Region " Shared Methoden "

        ''' <summary>
        ''' With no matching files the last number is 0, so the next name uses 1, e.g. Log001.zip.
        ''' </summary>
        Public Shared Function GetNextProgressivName(ByVal Dir As Dir, ByVal NamePartBeforeProgr As String, ByVal ProgressivLenght As Integer, ByVal NamePartAfterProgr As String) As String
            Dim l = GetLastProgressivNumber(Dir, NamePartBeforeProgr, ProgressivLenght, NamePartAfterProgr)
            Return ProgressivNameOf(Dir, NamePartBeforeProgr, l + 1, ProgressivLenght, NamePartAfterProgr)
        End Function

        Public Shared Function GetLastProgressivNumber(ByVal Dir As Dir, ByVal NamePartBeforeProgr As String, ByVal ProgressivLenght As Integer, ByVal NamePartAfterProgr As String) As Integer
            ' Missing parts become empty strings so the pattern and the length arithmetic below
            ' still work.
            If IsNothing(NamePartBeforeProgr) Then NamePartBeforeProgr = String.Empty
            If IsNothing(NamePartAfterProgr) Then NamePartAfterProgr = String.Empty
            Dim Progressiv As String
            ' One "?" per digit plus "*" for longer numbers, so length 3 searches "Log???*.zip". A
            ' length of 0 or less searches the name without any number.
            If ProgressivLenght > 0 Then Progressiv = New String("?"c, ProgressivLenght) & "*" Else Progressiv = String.Empty
            Dim FileName As String = NamePartBeforeProgr & Progressiv & NamePartAfterProgr
            Dim PartsBeforeLenght As Integer = NamePartBeforeProgr.Length
            Dim Files As Files = Dir.Files(FileName)
            ' Starts at 0, which is returned when no file matches or none has a purely numeric
            ' middle.
            Dim HighestProgressivNumber As Integer
            For Each File As File In Files
                Dim sProgr As String = File.Name
                If ProgressivLenght > 0 Then
                    ' Digits between prefix and suffix, e.g. "Log012.zip": 10 - 3 - 4 = 3
                    ' characters, "012".
                    Dim DigitsLenght As Integer = sProgr.Length - PartsBeforeLenght - NamePartAfterProgr.Length
                    ' The trailing "*" in the pattern also matches letters, so names such as
                    ' "Log01a.zip" are skipped here.
                    If DigitsLenght <= 0 OrElse sProgr.Substring(PartsBeforeLenght, DigitsLenght) Like "*[!0-9]*" Then Continue For
                End If
                ' Val starts reading at the end of the prefix and stops at the first character
                ' that cannot belong to a number, so "012.zip" gives 12.
                Dim ThisProgressivNumber As Integer = Val(sProgr.Substring(PartsBeforeLenght))
                If ThisProgressivNumber > HighestProgressivNumber Then HighestProgressivNumber = ThisProgressivNumber
            Next
            Return HighestProgressivNumber
        End Function
        ''' <summary>
        ''' Returns Nothing when the pack with the highest number does not exist. With no numbered
        ''' files this checks number 0, e.g. Log000.zip.
        ''' </summary>
        Public Shared Function GetLastProgressivPack(ByVal Dir As Dir, ByVal NamePartBeforeProgr As String, ByVal ProgressivLenght As Integer, ByVal NamePartAfterProgr As String) As Pack
            Dim l = GetLastProgressivNumber(Dir, NamePartBeforeProgr, ProgressivLenght, NamePartAfterProgr)
            Dim LastPack As New Pack(ProgressivNameOf(Dir, NamePartBeforeProgr, l, ProgressivLenght, NamePartAfterProgr))
            If LastPack.Exists() Then Return LastPack Else Return Nothing
        End Function

        Public Shared Function ProgressivNameOf(ByVal Dir As Dir, _
                ByVal NamePartBeforeProgr As String, ByVal ProgressivNumber As Integer, ByVal ProgressivLenght As Integer, ByVal NamePartAfterProgr As String) As String
            ' The format string has one "0" per digit, so 7 with length 3 becomes "007". Longer
            ' numbers keep all their digits, so 1234 stays "1234".
            Return Dir.FileDir & NamePartBeforeProgr & Format(ProgressivNumber, New String("0"c, ProgressivLenght)) & NamePartAfterProgr
        End Function

#End Region

#Region " Private Shared Methoden "

        ''' <summary>
        ''' Reads the number back out of Name: ProgressivLenght characters right after the prefix. A
        ''' length of 0 or less gives 0.
        ''' </summary>
        Private Shadows ReadOnly Property ProgressivOf(ByVal NamePartBeforeProgr As String, ByVal ProgressivLenght As Integer) As Integer
            Get
                If ProgressivLenght <= 0 Then Return 0
                If IsNothing(NamePartBeforeProgr) Then NamePartBeforeProgr = String.Empty
                Return Val(Name.Substring(NamePartBeforeProgr.Length, ProgressivLenght))
            End Get
        End Property

#End Region

    End Class
End Namespace
