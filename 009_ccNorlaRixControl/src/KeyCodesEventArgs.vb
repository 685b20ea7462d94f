''' <summary>
''' Snapshot a key event's code, full key data, modifier flags and Shift state for handlers; the
''' Before variant adds a writable Cancel flag.
''' </summary>
Public Class KeyCodesEventArgs : Inherits System.EventArgs
    Public ReadOnly KeyCode As Windows.Forms.Keys
    Public ReadOnly KeyData As Windows.Forms.Keys
    Public ReadOnly Modifiers As Windows.Forms.Keys
    Public ReadOnly Shift As Boolean
    Public ReadOnly Handled As Boolean

    ''' <summary>
    ''' Values are stored as given; Modifiers and Shift are not derived from KeyData, so callers
    ''' must pass matching values.
    ''' </summary>
    Public Sub New(ByVal KeyCode As Windows.Forms.Keys, ByVal KeyData As Windows.Forms.Keys, ByVal Modifiers As Windows.Forms.Keys, ByVal Shift As Boolean)
        MyBase.new()

        Me.KeyCode = KeyCode
        Me.KeyData = KeyData
        Me.Modifiers = Modifiers
        Me.Shift = Shift
    End Sub
End Class

Public Class KeyCodesBeforeEventArgs : Inherits KeyCodesEventArgs
    Public Cancel As Boolean

    Public Sub New(ByVal KeyCode As Windows.Forms.Keys, ByVal KeyData As Windows.Forms.Keys, ByVal Modifiers As Windows.Forms.Keys, ByVal Shift As Boolean)
        MyBase.New(KeyCode, KeyData, Modifiers, Shift)

    End Sub
End Class
