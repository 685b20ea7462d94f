' Holds the settings for a typed-code confirmation dialog and runs it, and keeps a list of
' name/password credentials that can be written to and read from DataBox trees.
' ConfirmationFormArgs.Confirm fills a ConfirmationForm, which flips mIsConfirmed when the user
' presses OK. Each Credential maps to one child box named by its Guid, and Credentials maps the
' whole list to a box named "Credentials", reusing the box it was loaded from when one exists.
Option Compare Text
Imports cc.NorlaRix.Data
Namespace NorlaRix.Security

    Public Class ConfirmationFormArgs

        Public Enum ImageTypes
            Empty
            Question
            Warning
        End Enum

        Public FormText As String = [To].Language("Bestätigung", "Conferma", "Confirmation")
        Public Description As String = [To].Language("Bitte geben Sie zur Bestätigung den unten angezeigten Code ein", "Si prega di inserire il codice mostrato sotto per confermare", "Please enter the code shown below to confirm")
        Public ConfirmationText As String = [To].Language("Bestätigungs Code (siehe oben) eingeben", "Immetere il Codice di conferma (vedi sopra)", "Enter Confirmation code here (view above)")
        Private mConfirmationCode As String

        Public Property ConfirmationCode As String
            Get
                ' Made lazily on first read when unset or empty (Nothing equals String.Empty in
                ' VB): four characters of [Get].NewId, uppercased, with the letter O turned into X
                ' and the digit 0 into Y so the code holds neither.
                If mConfirmationCode = String.Empty Then mConfirmationCode = [Get].NewId.Substring(0, 4).ToUpper.Replace("O", "X").Replace("0", "Y")
                Return mConfirmationCode
            End Get
            Set(value As String)
                mConfirmationCode = value
            End Set
        End Property
        Public ImageType As ImageTypes
        Friend mIsConfirmed As Boolean

        Public ReadOnly Property IsConfirmed As Boolean
            Get
                Return mIsConfirmed
            End Get
        End Property

        ''' <summary>
        ''' Resets the flag first so a result from an earlier run cannot leak through, then blocks
        ''' in ShowDialog until the form closes.
        ''' </summary>
        Public Function Confirm() As Boolean
            Dim f As New ConfirmationForm
            mIsConfirmed = False
            f.Fill(Me)
            f.ShowDialog()
            f.Dispose()
            Return IsConfirmed
        End Function
    End Class

    Public NotInheritable Class Credential

        Private mId As Guid
        Private mName As String
        Private mPassword As String
        Private Box As DataBox

        Public Sub New(Name As String)
            mName = Name
        End Sub

        Public Sub New(Name As String, Password As String)
            mName = Name
            mPassword = Password
        End Sub

        Public Sub New(Box As DataBox)
            FromBox(Box)
        End Sub

        Public ReadOnly Property Id As Guid
            Get
                ' A Guid is generated on first read and kept after that, so repeated reads and
                ' ToBox all see the same Id.
                If mId = Guid.Empty Then mId = Guid.NewGuid
                Return mId
            End Get
        End Property

        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                mName = value
            End Set
        End Property

        Public Property Password As String
            Get
                Return mPassword
            End Get
            Set(value As String)
                mPassword = value
            End Set
        End Property

        Public Sub FromBox(Box As DataBox)
            Me.Box = Box
            ' mId has to be set from the box name before Password is read, or Me.Id would generate
            ' a fresh Guid; a box name that is not in Guid format makes New Guid throw.
            mId = New Guid(Box.Name)
            mName = Me.Box.TextValue("Name")
            mPassword = Me.Box.CryptedValue("Password", Me.Id.ToString)
        End Sub

        Public Function ToBox() As DataBox
            ' A credential loaded by FromBox writes back into its own box; otherwise the new box
            ' is named by Id, so loading it again restores the same Id.
            If Box Is Nothing Then Box = New DataBox(Me.Id.ToString)
            Box.TextValue("Name") = Name
            Box.CryptedValue("Password", Me.Id.ToString) = mPassword
            Return Box
        End Function


    End Class

    Public Class Credentials
        Inherits List(Of Credential)
        Private Box As DataBox
        Public Sub New()

        End Sub
        Public Sub New(Box As DataBox)
            FromBox(Box)
        End Sub

        Public Sub FromBox(Box As DataBox)
            Me.Box = Box
            ' Clear first so repeated loads replace the list instead of appending, then build one
            ' Credential per child box in order.
            Clear()
            For Each b As DataBox In Box.Boxes
                Dim c As New Credential(b)
                Add(c)
            Next
        End Sub

        Public Function ToBox() As DataBox
            If Box Is Nothing Then Box = New DataBox("Credentials")
            ' Existing children are cleared before each credential's box is added back, so removed
            ' credentials do not stay in the saved box.
            Box.Boxes.Clear()
            For Each c As Credential In Me
                Box.Add(c.ToBox)
            Next
            Return Box
        End Function
    End Class
End Namespace
