' Groups an IBAN, a BIC and a Bag of extra values, and re-raises each part's Changed event as its
' own. While the constructors fill the parts, the OnSet flag stops that forwarding, so building a
' Banca raises no Changed. Abi and Cab read and write through the IBAN object. The property
' getters create the parts lazily, and because the backing fields are WithEvents, creating a part
' connects it to Part_Changed.
Namespace Country.Italy
''' <summary>
''' Rappresentazione di una eventuale coordinata bancaria
''' </summary>
Public Class Banca

    Private OnSet As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal IBAN As String, ByVal BIC As String)
        ' Reading BIC and IBAN here creates the parts through their lazy getters. The Changed
        ' events that FromString then raises are not forwarded, because OnSet is true.
        OnSet = True
        Me.BIC.FromString(BIC)
        Me.IBAN.FromString(IBAN)
        OnSet = False
    End Sub

    Public Sub New(ByVal Box As cc.NorlaRix.Data.DataBox)
        OnSet = True

        ' Assigning the WithEvents fields connects their Changed events to Part_Changed.
        mIBAN = New IBAN(Box, "IBAN")
        mBIC = New BIC(Box, "BIC")

        OnSet = False
    End Sub

    Private Sub Clear()
        BIC.Clear()
        IBAN.Clear()
    End Sub

    Private WithEvents mIBAN As IBAN
    ''' <summary>
    ''' Codice IBAN del conto
    ''' </summary>
    Public ReadOnly Property IBAN() As IBAN
    Get
            If mIBAN Is Nothing Then
                mIBAN = New IBAN
            End If
            Return mIBAN
        End Get
    End Property

    Private WithEvents mBIC As BIC
    ''' <summary>
    ''' Individual identifier (Business Identifier Code) of the bank
    ''' </summary>
    Public ReadOnly Property BIC() As BIC
        Get
            If mBIC Is Nothing Then
                mBIC = New BIC
            End If
            Return mBIC
        End Get
    End Property


    ''' <summary>
    ''' Identificatore della banca.
    ''' </summary>
    Public Property Abi() As String
        Get
            Return IBAN.ABI
        End Get
        Set(ByVal Value As String)
            IBAN.ABI = Value
        End Set
    End Property

    ''' <summary>
    ''' Identificatore della filiale.
    ''' </summary>
    Public Property Cab() As String
        Get
            Return Me.IBAN.CAB
        End Get
        Set(ByVal Value As String)
            Me.IBAN.CAB = Value
        End Set
    End Property

    Private WithEvents mValues As cc.NorlaRix.Data.Bag
    Public ReadOnly Property Values() As cc.NorlaRix.Data.Bag
    Get
            If mValues Is Nothing Then
                mValues = New cc.NorlaRix.Data.Bag
        End If
        Return mValues
        End Get
    End Property

    Private Sub Part_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mIBAN.Changed, mBIC.Changed, mValues.Changed
        ' Part events are dropped while a constructor is populating the parts. Otherwise the
        ' original EventArgs is passed on with this Banca as the sender.
        If Not OnSet Then
            RaiseEvent Changed(Me, e)
        End If
    End Sub

    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)
End Class
End Namespace
