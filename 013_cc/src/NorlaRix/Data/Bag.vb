' Keeps a set of named values in one string. Each entry is written as Id=value, then an optional
' tag, then the Chr(255) separator C. Each typed property (integer, date, font, nested bag and so
' on) converts its value to and from text and goes through Value(Id, Tag). That getter scans the
' string, and its setter replaces, removes or appends one entry. Writes pass through Properties,
' which mirrors the text into a DataBox field when the bag was built from one. The Value setter
' then calls DoChanged, which copies the text to a DataRow bound by BindTo and raises Changed;
' nested bags and XML use their own Id as tag, so their inner separators stay inside the entry.
Option Compare Text

Namespace NorlaRix.Data
''' <summary>
''' Represents a group of variables that can be stored in a string.
''' </summary>
<Serializable>
Public Class Bag
    Implements IDisposable

#Region "Private Properties"

#Region "Declarations"

    ''' <summary>
    ''' CryptedValue writes this fixed run of characters in place of each C found in encrypted text,
    ''' so ciphertext never contains the entry separator. The getter turns it back into C before
    ''' decrypting.
    ''' </summary>
    Private Shared c5sequence As String = Chr(254) & Chr(253) & Chr(252) & Chr(250) & Chr(251) & Chr(253)
    ''' <summary>
    ''' Same character as C; CryptedValue searches encrypted text for it.
    ''' </summary>
    Private Shared c5 As Char = Chr(255)
    Private Shared UTFseq As String = "Utf" & Chr(160)

#End Region

    ''' <summary>
    ''' Only the Friend constructor sets this. While it is set, each write to Properties is mirrored
    ''' into Box.TextValue(FieldName), and Dispose disposes it.
    ''' </summary>
    Friend Box As DataBox
    Friend FieldName As String
    ''' <summary>
    ''' Raw serialized text, which may be Nothing until something assigns it. The Value getter,
    ''' IsEmpty and ToLineText read it directly; IsEmpty treats Nothing as empty.
    ''' </summary>
    Private mProperties As String
    ''' <summary>
    ''' This value is a constant, so a deserialized bag holds the same value here.
    ''' </summary>
    Private Const CryptoKey As String = "cc.NorlaRix.Data.Bag.Value"

    ''' <summary>
    ''' Entry terminator: every stored entry ends with C, optionally preceded by a tag.
    ''' </summary>
    Private ReadOnly C As Char = Chr(255)

#Region "Binding"

    Friend KeyObject As Object
    Public Tag As Object
    ''' <summary>
    ''' BindTo sets Row and BoundFieldName, and neither is serialized. A deserialized bag is
    ''' therefore unbound, BoundFieldName is Nothing, and DoChanged writes to no row.
    ''' </summary>
    <NonSerialized> Private Row As DataRow
    <NonSerialized> Private BoundFieldName As String
    ''' <summary>
    ''' True while Refresh reloads from the row; DoChanged skips the write-back while it is set.
    ''' </summary>
    Private OnBind As Boolean

#End Region

#End Region

#Region "New procedures"

    ''' <summary>
    ''' Class constructor.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Class constructor.
    ''' </summary>
    Public Sub New(ByVal Properties As String)
        ' The text is taken as is, with no parsing or validation; a Nothing argument reads back as
        ' an empty bag.
        mProperties = Properties
    End Sub
    ''' <summary>
    ''' Class constructor.
    ''' </summary>
    Friend Sub New(ByVal Box As DataBox, ByVal FieldName As String)
        Me.Box = Box
        Me.FieldName = FieldName
        ' The initial text comes from the DataBox field, and later writes through Properties go
        ' back to the same field.
        mProperties = Box.TextValue(FieldName)
    End Sub

#End Region

    ''' <summary>
    ''' The getter turns Nothing into an empty string, so callers can use string methods without a
    ''' null check. The setter is the single write path that keeps a DataBox-backed bag in step.
    ''' </summary>
    Private Property Properties As String
        Get
            If mProperties Is Nothing Then
                mProperties = String.Empty
            End If
            Return mProperties
        End Get
        Set(value As String)
            mProperties = value
            If Box IsNot Nothing Then
                Box.TextValue(FieldName) = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Removes all the properties.
    ''' </summary>
    Public Sub Clear()
        ' Goes through Properties, so a DataBox field is cleared too. DoChanged is not called, so
        ' no Changed event is raised and a bound DataRow is not updated.
        Properties = String.Empty
    End Sub

    ''' <summary>
    ''' Fills the Bag with the Values contained in a String.
    ''' </summary>
    Public Sub FromString(ByVal Value As String)
        ' Replaces the whole content without checking its format; like Clear, it does not call
        ' DoChanged.
        Properties = Value
    End Sub
    ''' <summary>
    ''' Fills the Bag with the Values contained in a Bag.
    ''' </summary>
    Public Sub FromBag(ByVal Value As Bag)
        ' A Nothing bag empties this one instead of throwing.
        If Value Is Nothing Then
            Properties = String.Empty
        Else
            Properties = Value.ToString
        End If
    End Sub
    ''' <summary>
    ''' Returns the character used to separate the properties inside the bag. Default to Chr(255)
    ''' </summary>
    Public ReadOnly Property Divisor As Char
        Get
            Return C
        End Get
    End Property

    ''' <summary>
    ''' Matches the Like pattern against the whole serialized text, keys and separators included, so
    ''' a pattern such as *B=x* is needed to find one entry. Option Compare Text makes the match
    ''' case-insensitive. An empty bag falls through and returns False.
    ''' </summary>
    Public Function ContainsLike(ByVal Value As String) As Boolean
        If Properties > String.Empty Then
            Return Properties Like Value
        End If
    End Function

    ''' <summary>
    ''' Substring search over the raw text, so it can also match key names or parts of nested
    ''' entries; an empty bag returns False.
    ''' </summary>
    Public Function Contains(ByVal Value As String, Optional ByVal IsIgnoreCase As Boolean = False) As Boolean
        If Properties > String.Empty Then
            If IsIgnoreCase Then
                Return Properties.IndexOf(Value, StringComparison.InvariantCultureIgnoreCase) >= 0
            Else
                Return Properties.IndexOf(Value, StringComparison.InvariantCulture) >= 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the Bag as a String.
    ''' </summary>
    ''' <returns>Bag's content.</returns>
    Public Overrides Function ToString() As String
        ' Returns the raw serialized text, never Nothing. This is the form that FromString,
        ' BagValue and DoChanged exchange.
        Return Properties
    End Function
    ''' <summary>
    ''' Returns a copy of the Bag.
    ''' </summary>
    ''' <returns>A copy of the Bag.</returns>
    Public Function ToBag() As Bag
        ' The new bag is built from the text only. It has no DataBox, no bound row and no Changed
        ' handlers, so edits to the copy do not reach this bag.
        Return New Bag(Properties)
    End Function

    ''' <summary>
    ''' Gets or sets the value for the specified variable. 
    ''' </summary>
    ''' <param name="Id">Name of the variable.</param>
    ''' <value>Value of the variable.</value>
    ''' <returns>Value of the variable.</returns>
    ''' <remarks>To get value use the syntax Value = object.Value(Id) or Value = object(Id)
    ''' To set value use the syntax object.Value(Id[, Tag]) = Value</remarks>
    Default Public Overloads Property Value(ByVal Id As String) As String
        Get
            ' Untagged entry: the value ends at the next C.
            Return Value(Id, String.Empty)
        End Get
        Set(value As String)
            Me.Value(Id, String.Empty) = value
        End Set
    End Property
    ''' <summary>
    ''' Same as the default Value(Id); the typed properties below use this name for plain text.
    ''' </summary>
    Public Overloads Property TextValue(ByVal Id As String) As String
        Get
            Return Value(Id, String.Empty)
        End Get
        Set(value As String)
            Me.Value(Id, String.Empty) = value
        End Set
    End Property

#Region "Textual values"


    Public Overloads Property TextList(ByVal Name As String) As String()
        Get
            ' Carriage return is the default item separator.
            Return TextList(Name, vbCr)
        End Get
        Set(value As String())
            TextList(Name, vbCr) = value
        End Set
    End Property

    ''' <summary>
    ''' The list is stored as one untagged entry, so items must not contain C, because the getter
    ''' would cut the entry there. Separator is a string and may be several characters long.
    ''' </summary>
    Public Overloads Property TextList(ByVal Name As String, ByVal Separator As String) As String()
        Get
            Dim Text As String = Value(Name)
            ' An empty or missing entry gives an empty array, where Split would have returned one
            ' empty item.
            If Text > "" Then
                Return Text.Split(New String() {Separator}, StringSplitOptions.None)
            Else
                Return New String() {}
            End If
        End Get
        Set(value As String())
            If value Is Nothing Then
                Me.Value(Name) = String.Empty
            Else
                Dim s As String = String.Empty
                ' While s is still empty, the next item is taken as is, so leading empty items are
                ' dropped: {"", "a"} stores "a", while {"a", "", "b"} keeps both separators. An
                ' all-empty array leaves s empty and removes the entry.
                For Each Item As String In value
                    If s = "" Then
                        s = Item
                    Else
                        s = s & Separator & Item
                    End If
                Next

                Me.Value(Name) = s
            End If
        End Set
    End Property

    ''' <summary>
    ''' The text form is left to the StringCollection's own FromString and ToString; an empty or
    ''' Nothing collection removes the entry.
    ''' </summary>
    Public Overloads Property StringCollection(ByVal Name As String) As cc.NorlaRix.Text.StringCollection
        Get
            Dim mStrings As New Text.StringCollection
            mStrings.FromString(Value(Name))
            Return mStrings
        End Get
        Set(value As cc.NorlaRix.Text.StringCollection)
            If value Is Nothing OrElse value.Count = 0 Then
                Me.Value(Name) = String.Empty
            Else
                Me.Value(Name) = value.ToString
            End If
        End Set
    End Property


    ''' <summary>
    ''' Stored as a nested bag that holds Count plus one sub-bag per item, named Name followed by
    ''' its zero-based index, each with Name and Text entries. For example, Name "L" with two items
    ''' gives Count=2, L0 and L1 inside the bag stored under L.
    ''' </summary>
    Public Overloads Property TextValues(ByVal Name As String) As Text.TextValues
        Get
            Dim mTextValues As New Text.TextValues
            Dim Box As Bag = BagValue(Name)
            If Not Box.IsEmpty Then
                ' Reads exactly Count sub-bags. A missing sub-bag yields a TextValue with empty
                ' Name and Text.
                For Count As Integer = 0 To Box.IntegerValue("Count") - 1
                    Dim ValueName As String = Name & Count
                    Dim CBox As Bag = Box.BagValue(ValueName)
                    Dim cTextValue As New Text.TextValue
                    cTextValue.Name = CBox.TextValue("Name")
                    cTextValue.Text = CBox.TextValue("Text")
                    mTextValues.Add(cTextValue)
                Next
            End If
            Return mTextValues
        End Get
        Set(value As Text.TextValues)
            If value Is Nothing Then
                Me.BagValue(Name) = Nothing
            Else
                Dim Box As New Bag
                ' IntegerValue does not write a zero Count, so an empty list builds an empty inner
                ' bag, which BagValue then removes.
                Box.IntegerValue("Count") = value.Count
                Dim Count As Integer
                For Each cItem As Text.TextValue In value
                    Dim mBox As New Bag
                    mBox.TextValue("Name") = cItem.Name
                    mBox.TextValue("Text") = cItem.Text
                    ' Count starts at 0, matching the getter's zero-based loop.
                    Dim ValueName As String = Name & Count
                    Box.BagValue(ValueName) = mBox
                    Count = Count + 1
                Next
                Me.BagValue(Name) = Box
            End If
        End Set
    End Property

#End Region

#Region "StringCollection values"

    Public Overloads Property Strings(ByVal Name As String) As cc.NorlaRix.Text.StringCollection
        Get
            Return Strings(Name, vbCr)
        End Get
        Set(value As cc.NorlaRix.Text.StringCollection)
            Strings(Name, vbCr) = value
        End Set
    End Property

    Public Overloads Property Strings(ByVal Name As String, ByVal Separator As String) As cc.NorlaRix.Text.StringCollection
        Get
            Dim mStrings As New Text.StringCollection
            Dim Text As String = Value(Name)
            If Text > "" Then
                mStrings.FromString(Text)
            End If
            Return mStrings
        End Get
        Set(value As cc.NorlaRix.Text.StringCollection)
            If value Is Nothing Then
                Me.Value(Name) = String.Empty
            Else
                Me.Value(Name) = value.ToString(Separator, True)
            End If
        End Set
    End Property

#End Region

#Region "Bag values"
    ''' <summary>
    ''' Nested bags are stored with their own Id as tag, so the entry ends at Id followed by C, not
    ''' at the first C inside the nested text. Example: storing a bag that holds a=1 under X writes
    ''' X=a=1, C, X, C. The getter finds C X C and returns a=1 with its C.
    ''' </summary>
    Public Property BagValue(ByVal Id As String) As Bag
        Get
            Dim var As String = Value(Id, Id)
            ' Returns a detached copy; changes to it are kept only after assigning it back through
            ' this setter.
            Return New Bag(var)
        End Get
        Set(value As Bag)
            ' Nothing, or an empty bag, removes the entry, because an empty value is never
            ' appended.
            If value Is Nothing Then
                Me.Value(Id, Id) = ""
            Else
                Me.Value(Id, Id) = value.Properties
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same as BagValue(Id) but with a caller-chosen terminator tag; reads and writes must use the
    ''' same Tag.
    ''' </summary>
    Public Property BagValue(ByVal Id As String, ByVal Tag As String) As Bag
        Get
            Dim var As String = Value(Id, Tag)
            Return New Bag(var)
        End Get
        Set(value As Bag)
            If value Is Nothing Then
                Me.Value(Id, Tag) = ""
            Else
                Me.Value(Id, Tag) = value.Properties
            End If
        End Set
    End Property

#End Region

#Region "Xml values"
    ''' <summary>
    ''' XML is stored under Id with Id as tag, like a nested bag. An empty entry gives a fresh
    ''' DataBox built from Id, with nothing loaded.
    ''' </summary>
    Public Property BoxValue(ByVal Id As String) As DataBox
        Get
            Dim mBox As New DataBox(Id)
            Dim xml As String = Value(Id, Id)
            If xml > "" Then
                mBox.FromXml(xml)
            End If
            Return mBox
        End Get
        Set(value As DataBox)
            If value Is Nothing Then
                Me.Value(Id, Id) = ""
            Else
                Me.Value(Id, Id) = value.ToXml
            End If
        End Set
    End Property

#End Region

#Region "Integer values"
    Public Overloads Property IntegerValue(ByVal Id As String) As Integer
        Get
            Return IntegerValue(Id, String.Empty)
        End Get
        Set(value As Integer)
            IntegerValue(Id, String.Empty) = value
        End Set
    End Property

    Public Overloads Property IntegerValue(ByVal Id As String, ByVal Tag As String) As Integer
        Get
            ' Val reads the leading number and ignores the rest, returning 0 for empty or
            ' non-numeric text. The Double result is converted to Integer on return, so a stored
            ' fraction is rounded, and an out-of-range number throws OverflowException.
            Return (Val(Me.Value(Id, Tag)))
        End Get
        Set(value As Integer)
            ' Zero is stored as no entry at all, so a missing key and 0 read back the same.
            If value = 0 Then
                Me.Value(Id, Tag) = ""
            Else
                Me.Value(Id, Tag) = value.ToString
            End If
        End Set
    End Property
#End Region

#Region "Long values"

    ''' <summary>
    ''' <param name="Id">Nome della variabile da leggere</param>
    ''' Retrieves the Long Integer value for a variable.
    ''' </summary>
    Public Overloads Property LongValue(ByVal Id As String) As Long
        Get
            Return LongValue(Id, String.Empty)
        End Get
        Set(value As Long)
            LongValue(Id, String.Empty) = value
        End Set
    End Property

    Public Overloads Property LongValue(ByVal Id As String, ByVal Tag As String) As Long
        Get
            Dim result As Long
            ' Text that IsNumeric rejects, including an empty entry, gives 0 instead of throwing.
            ' Accepted text is converted implicitly and can still overflow outside Long range.
            If IsNumeric(Me.Value(Id, Tag)) Then
                result = Me.Value(Id, Tag)
            End If
            Return result
        End Get
        Set(value As Long)
            ' As with integers, 0 removes the entry.
            If value = 0 Then
                Me.Value(Id, Tag) = ""
            Else
                Me.Value(Id, Tag) = value.ToString
            End If
        End Set
    End Property

#End Region

#Region "Decimal values"

    Public Overloads Property DecimalValue(ByVal Id As String) As Decimal
        Get
            Return DecimalValue(Id, String.Empty)
        End Get
        Set(value As Decimal)
            DecimalValue(Id, String.Empty) = value
        End Set
    End Property

    Public Overloads Property DecimalValue(ByVal Id As String, ByVal Tag As String) As Decimal
        Get
            Return [To].Decimal(Me.Value(Id, Tag))
        End Get
        Set(value As Decimal)
            ' Zero removes the entry, so a missing key reads back as 0.
            If value = 0 Then
                Me.Value(Id, Tag) = ""
            Else
                Me.Value(Id, Tag) = [To].NumberField(value)
            End If
        End Set
    End Property
#End Region

#Region "Boolean values"
    Public Overloads Property BooleanValue(ByVal Id As String) As Boolean
        Get
            Return BooleanValue(Id, String.Empty)
        End Get
        Set(value As Boolean)
            BooleanValue(Id, String.Empty) = value
        End Set
    End Property
    Public Overloads Property BooleanValue(ByVal Id As String, ByVal Tag As String) As Boolean
        Get
            Dim Text As String = Me.Value(Id, Tag)
            ' ToLower and Option Compare Text make the listed words case-insensitive. Any other
            ' text is True when Val finds a non-zero leading number, e.g. "2" or "5kg", and False
            ' for empty or non-numeric text.
            Select Case Text.ToLower
                Case "-1", "1", "true", "yes", "ja", "si", "wahr", "vero"
                    Return True
                Case Else
                    Return Val(Text) <> 0
            End Select
        End Get
        Set(value As Boolean)
            ' False removes the entry and True stores -1, matching the Value setter's mapping of
            ' "True" to -1.
            If value = False Then
                Me.Value(Id, Tag) = ""
            ElseIf value = True Then
                Me.Value(Id, Tag) = -1
            Else
                Me.Value(Id, Tag) = 0
            End If
        End Set
    End Property
#End Region

#Region "Date values"
    Public Overloads Property DateValue(ByVal Id As String) As Date
        Get
            Return DateValue(Id, String.Empty)
        End Get
        Set(value As Date)
            DateValue(Id, String.Empty) = value
        End Set
    End Property
    Public Overloads Property DateValue(ByVal Id As String, ByVal Tag As String) As Date
        Get
            ' Parsing and formatting are left to Text.Time, and Date.MinValue is written as no
            ' entry.
            Return Text.Time.FromField(Me.Value(Id, Tag))
        End Get
        Set(value As Date)
            If Not value.Equals(Date.MinValue) Then
                Me.Value(Id, Tag) = Text.Time.ToField(value, Text.Time.DateComponents.All)
            Else
                Me.Value(Id, Tag) = String.Empty
            End If
        End Set
    End Property
#End Region

#Region "Font values"

    ''' <summary>
    ''' Returns the Font object containing informations stored in this variable.
    ''' </summary>
    Public Overloads Property FontValue(ByVal Name As String) As Drawing.Font
        Get
            Dim mFont As Drawing.Font
            Dim Box As Bag = BagValue(Name)
            Dim FontName As String = Box.TextValue("Family")
            ' A missing entry or a blank family name gives Nothing instead of a Font.
            If Box.IsEmpty OrElse FontName = "" Then
                mFont = Nothing
            Else
                ' The FontFamily constructor throws ArgumentException when the family is not
                ' installed, so a font stored on another machine can make this getter throw.
                Dim Family As New Drawing.FontFamily(FontName)
                ' Size goes through DecimalValue and narrows to Single. Unit and Style are stored
                ' as their integer enum values and convert back implicitly.
                Dim fontSize As Single = Box.DecimalValue("Size")
                Dim mUnit As Drawing.GraphicsUnit = Box.IntegerValue("Unit")
                mFont = New Drawing.Font(Family, fontSize, Box.IntegerValue("Style"), mUnit)
            End If
            Return mFont
        End Get
        Set(value As Drawing.Font)
            If Not IsNothing(value) Then
                Dim Box As New Bag
                ' Only family name, size, unit and style are kept. A zero Unit or a Regular (0)
                ' Style is omitted by IntegerValue and reads back as 0.
                Box.TextValue("Family") = value.FontFamily.Name
                Box.DecimalValue("Size") = value.Size
                Box.IntegerValue("Unit") = value.Unit
                Box.IntegerValue("Style") = value.Style
                BagValue(Name) = Box
            Else
                BagValue(Name) = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Return the Color object contained in this variable.
    ''' </summary>
    Public Overloads Property ColorValue(ByVal Name As String) As Drawing.Color
        Get
            Dim mColor As Drawing.Color
            ' An empty entry means Color.Empty; otherwise the entry holds the 32-bit ARGB value.
            If Me.Value(Name) = "" Then
                mColor = Drawing.Color.Empty
            Else
                mColor = Drawing.Color.FromArgb(Me.IntegerValue(Name))
            End If
            Return mColor
        End Get
        Set(value As Drawing.Color)
            ' Color.Empty removes the entry. A color whose ToArgb is 0 is not written either,
            ' because IntegerValue drops zeros, so it reads back as Color.Empty.
            If value.Equals(Drawing.Color.Empty) Then
                Me.TextValue(Name) = ""
            Else
                Me.IntegerValue(Name) = value.ToArgb
            End If
        End Set
    End Property
#End Region

#Region "Guid values"

    Public Overloads Property GuidValue(ByVal Name As String) As Guid
        Get
            Dim mGuid As Guid
            Dim Text As String = TextValue(Name)
            If Text > "" Then
                ' Text the Guid constructor cannot parse is ignored, leaving Guid.Empty.
                Try
                    mGuid = New Guid(Text)
                Catch ex As Exception
                End Try
            End If
            Return mGuid
        End Get
        Set(value As Guid)
            ' Guid.Empty removes the entry.
            If value = Guid.Empty Then
                Me.Value(Name) = ""
            Else
                Me.TextValue(Name) = value.ToString
            End If
        End Set
    End Property

#End Region

#Region "Sensitive values"
    ''' <summary>
    ''' Uses the class's fixed key, so any Bag instance, including a deserialized one, can read
    ''' values written through this overload.
    ''' </summary>
    Public Overloads Property CryptedValue(ByVal Name As String) As String
        Get
            Return CryptedValue(Name, CryptoKey)
        End Get
        Set(value As String)
            CryptedValue(Name, CryptoKey) = value
        End Set
    End Property
    Public Overloads Property CryptedValue(ByVal Name As String, ByVal CryptKey As String) As String
        Get
            Dim Text As String = Me.Value(Name)
            If Text > String.Empty Then
                ' Undoes the setter's replacement of C before decrypting.
                If Text.IndexOf(c5sequence) >= 0 Then
                    Text = Text.Replace(c5sequence, c5)
                End If
                Dim mCrypt As New Security.Crypt(CryptKey)
                Text = mCrypt.DecryptString(Text)
            End If
            Return Text
        End Get
        Set(value As String)
            ' Nothing or empty input skips encryption, and the empty value then removes the entry.
            If Not value Is Nothing AndAlso value > String.Empty Then
                Dim mCrypt As New Security.Crypt(CryptKey)
                value = mCrypt.EncryptString(value)
                ' Ciphertext may contain C. Replacing it keeps the Value getter, which ends this
                ' untagged entry at the first C, from cutting the encrypted text short.
                If value.IndexOf(c5) >= 0 Then
                    value = value.Replace(c5, c5sequence)
                End If
            End If

            Me.Value(Name) = value
        End Set
    End Property
#End Region

#Region "File system values"
    ''' <summary>
    ''' Gets or sets a Dir object correspondig to the directory name stored in this variable.
    ''' </summary>
    Public Overloads Property DirValue(ByVal Name As String) As Dir
        Get
            ' A missing entry returns Nothing, because the function ends without a Return. The
            ' stored path is trimmed before the Dir is built.
            Dim Path As String = Me.Value(Name)
            If Path > String.Empty Then
                Return New Dir(Path.Trim)
            End If
        End Get
        Set(value As Dir)
            ' Stores LongName, which the getter later turns back into a Dir.
            If value Is Nothing Then
                Me.Value(Name) = ""
            Else
                Me.Value(Name) = value.LongName
            End If
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets a File object correspondig to the file name stored in this variable.
    ''' </summary>
    Public Overloads Property FileValue(ByVal Name As String) As File
        Get
            ' As in DirValue, a missing entry returns Nothing and the path is trimmed.
            Dim Path As String = Me.Value(Name)
            If Path > String.Empty Then
                Return New File(Path.Trim)
            End If
        End Get
        Set(value As File)
            If value Is Nothing Then
                Me.Value(Name) = ""
            Else
                Me.Value(Name) = value.LongName
            End If
        End Set
    End Property
#End Region

#Region "Enum values"
    ''' <summary>
    ''' Restituisce un elemento dell’enumeratore generico specificato corrispondente al valore specificato per una variabile. Nell’enumerazione specificata deve essere presente una corrispondenza fra il valore da cercare e i nomi di costanti definiti nell’enumerazione.
    ''' </summary>
    ''' <typeparam name="Type">Enumeratore contenente le costanti ricercabili con il nome della variabile.</typeparam>
    ''' <param name="Name">Nome della variabile.</param>
    Public Function EnumFromValue(Of Type)(ByVal Name As String) As Type
        ' Exceptions from reading or converting are swallowed, and empty text falls through.
        ' Either way the result is the default value of Type.
        Try
            Dim Text As String = Me.Value(Name)
            If Text > "" Then
                Return [Cln].Enum.From(Of Type)(Text)
            End If
        Catch ex As Exception
        End Try
    End Function
#End Region

#Region "Get and Set accessing any DataType"

    ''' <summary>
    ''' Reads the value of the variable corresponding to the specified type.
    ''' </summary>
    ''' <param name="DataType">Type that the varible is returned as.</param>
    ''' <param name="Name">Name of the variable.</param>
    ''' <returns>Returns the value of the variable corresponding to the DataType.</returns>
    ''' <remarks>Generates an exception if DataType is not supported.</remarks>
    Public Function GetValueOf(ByVal DataType As Type, ByVal Name As String) As Object
        Dim IsSupported As Boolean
        GetValueOf = GetValueOf(DataType, Name, IsSupported)
        ' Throws when the type is not handled by the dispatching overload.
        If Not IsSupported Then
            Throw New Exception("Type not supported in GetValueOf(Type)")
        End If
    End Function

    Public Function GetValueOf(ByVal DataType As Type, ByVal Name As String, ByRef IsSupported As Boolean) As Object
        ' Non-throwing form: for other types, IsSupported becomes False and Nothing is returned.
        Return GetValueOf(DataType, Name, String.Empty, IsSupported)
    End Function

    ''' <summary>
    ''' Types are compared by identity, so a derived class or a nullable form of a listed type
    ''' counts as unsupported. Each branch reads through the matching single-argument typed
    ''' property.
    ''' </summary>
    Private Function GetValueOf(ByVal DataType As Type, ByVal Name As String, ByVal Tag As String, ByRef IsSupported As Boolean) As Object
        IsSupported = True
        If DataType Is GetType(String) Then
            Return TextValue(Name)
        ElseIf DataType Is GetType(Decimal) Then
            Return DecimalValue(Name)
        ElseIf DataType Is GetType(Integer) Then
            Return IntegerValue(Name)
        ElseIf DataType Is GetType(Long) Then
            Return LongValue(Name)
        ElseIf DataType Is GetType(Date) Then
            Return DateValue(Name)
        ElseIf DataType Is GetType(Boolean) Then
            Return BooleanValue(Name)
        ElseIf DataType Is GetType(String()) Then
            Return TextList(Name)
        ElseIf DataType Is GetType(Text.TextValues) Then
            Return TextValues(Name)
        ElseIf DataType Is GetType(Text.StringCollection) Then
            Return Strings(Name)
        ElseIf DataType Is GetType(Bag) Then
            Return BagValue(Name)
        ElseIf DataType Is GetType(Dir) Then
            Return DirValue(Name)
        ElseIf DataType Is GetType(File) Then
            Return FileValue(Name)
        ElseIf DataType Is GetType(Drawing.Font) Then
            Return FontValue(Name)
        ElseIf DataType Is GetType(Drawing.Color) Then
            Return ColorValue(Name)
        ElseIf DataType Is GetType(Guid) Then
            Return GuidValue(Name)
        End If
        IsSupported = False
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes a variable corresponding to the specified type. Input parameter Value must be of DataType.
    ''' </summary>
    ''' <param name="DataType">Identifies the type of the variable to write.</param>
    ''' <param name="Name">Name of the variable.</param>
    ''' <param name="Value">Value to write to the variable.</param>
    Public Sub SetValueOf(ByVal DataType As Type, ByVal Name As String, ByVal Value As Object)
        Dim IsSupported As Boolean
        SetValueOf(DataType, Name, Value, IsSupported)
        ' Throws when the type is not handled by the dispatching overload.
        If Not IsSupported Then
            Throw New Exception("Type not supported in SetValueOf(Type)")
        End If
    End Sub

    Public Sub SetValueOf(ByVal DataType As Type, ByVal Name As String, ByVal Value As Object, ByRef IsSupported As Boolean)
        SetValueOf(DataType, Name, String.Empty, Value, IsSupported)
    End Sub

    ''' <summary>
    ''' Handles the same types as GetValueOf. Value is converted with CDec, CInt, CLng, CDate, CBool
    ''' or CType, which throw InvalidCastException when it cannot be converted.
    ''' </summary>
    Private Sub SetValueOf(ByVal DataType As Type, ByVal Name As String, ByVal Tag As String, ByVal Value As Object, ByRef IsSupported As Boolean)
        IsSupported = True
        If DataType Is GetType(String) Then
            TextValue(Name) = Value
        ElseIf DataType Is GetType(Decimal) Then
            DecimalValue(Name) = CDec(Value)
        ElseIf DataType Is GetType(Integer) Then
            IntegerValue(Name) = CInt(Value)
        ElseIf DataType Is GetType(Long) Then
            LongValue(Name) = CLng(Value)
        ElseIf DataType Is GetType(Date) Then
            DateValue(Name) = CDate(Value)
        ElseIf DataType Is GetType(Boolean) Then
            BooleanValue(Name) = CBool(Value)
        ElseIf DataType Is GetType(String()) Then
            TextList(Name) = CType(Value, String())
        ElseIf DataType Is GetType(Text.TextValues) Then
            TextValues(Name) = CType(Value, Text.TextValues)
        ElseIf DataType Is GetType(Text.StringCollection) Then
            Strings(Name) = CType(Value, Text.StringCollection)
        ElseIf DataType Is GetType(Bag) Then
            BagValue(Name) = CType(Value, Bag)
        ElseIf DataType Is GetType(Dir) Then
            DirValue(Name) = CType(Value, Dir)
        ElseIf DataType Is GetType(File) Then
            FileValue(Name) = CType(Value, File)
        ElseIf DataType Is GetType(Drawing.Font) Then
            FontValue(Name) = CType(Value, Drawing.Font)
        ElseIf DataType Is GetType(Drawing.Color) Then
            ColorValue(Name) = CType(Value, Drawing.Color)
        ElseIf DataType Is GetType(Guid) Then
            GuidValue(Name) = CType(Value, Guid)
        Else
            IsSupported = False
        End If
    End Sub

#End Region

#Region "Standard Variables"


    Default Public Overloads Property Value(ByVal Id As String, ByVal Tag As String) As String
        Get
            If Not IsEmpty() Then
                Dim Props As String = mProperties
                Dim p, p1 As Integer
                Dim idn As String = Id & "="
                ' Finds where the key starts. A match at 0 is the first entry. A later match may
                ' be the tail of a longer key (searching B= also hits AB=), so the key is searched
                ' again preceded by C, and failing that preceded by =. The +1 moves past that
                ' prefix character onto the key.
                p = Props.IndexOf(idn)
                If p > 0 Then
                    p = Props.IndexOf(C & idn)
                    If p < 0 Then p = Props.IndexOf("=" & idn)
                    If p >= 0 Then p = p + 1
                End If

                If p >= 0 Then
                    ' With no tag, the value ends at the next C. With a tag, the code first looks
                    ' for C, Tag, C (the end of a nested entry whose own content ends in C) and
                    ' points p1 at the tag; otherwise it takes the first Tag followed by C.
                    If Tag = String.Empty Then
                        p1 = Props.IndexOf(Tag & C, p + 1)
                    Else
                        p1 = Props.IndexOf(C & [Tag] & C, p + 1)
                        ' IndexOf from p + 1 returns either -1 or a position past p, so p1 < p
                        ' only when nothing was found.
                        If p1 < p Then
                            p1 = Props.IndexOf([Tag] & C, p + 1)
                        Else
                            p1 = p1 + 1
                        End If

                    End If

                    If p1 >= 0 Then

                        ' Skips the key and "=". For "A=1" C "B=x" C and Id B: p = 4 and p1 = 7,
                        ' so the value starts at 6 and the result is "x".
                        p = p + (Len(Id) + 1)
                        Return Props.Substring(p, p1 - p)
                    End If
                End If
            End If
            ' A missing key, a key with no terminator and an empty bag all return an empty string.
            Return String.Empty
        End Get
        Set(value As String)
            Dim InProperty As String = mProperties
            '
            If value = False.ToString Then value = CStr(0)
            If value = True.ToString Then value = CStr(-1)
            '
            Dim IdValue As String = Id & "="
            ' An empty value is never wrapped, so the code below deletes any existing entry and
            ' appends nothing; assigning "" removes the key.
            If value > "" Then
                value = IdValue & value & Tag & C
            End If
            If Not IsEmpty() Then
                ' Same key search as the getter.
                Dim p As Integer = InProperty.IndexOf(IdValue)
                If p > 0 Then
                    p = InProperty.IndexOf(C & IdValue)
                    If p < 0 Then p = InProperty.IndexOf("=" & IdValue)
                    If p >= 0 Then p = p + 1
                End If
                If p >= 0 Then
                    ' The old entry ends at the first Tag followed by C after the key; with an
                    ' empty tag, that is the next C. Example: setting B to yy in "A=1" C "B=x" C
                    ' gives p = 4 and p1 = 7, producing "A=1" C "B=yy" C.
                    Dim p1 As Integer = InProperty.IndexOf([Tag] & C, p + 1)
                    '
                    If p1 >= 0 Then
                        Properties = InProperty.Substring(0, p) & value & InProperty.Substring(p1 + 1 + Len([Tag]))
                        ' Clears value so the append below does not add a second copy.
                        value = ""
                    End If
                End If
            End If

            ' A key that was not found is appended at the end, so new keys keep insertion order.
            If value > "" Then
                Properties = InProperty & value
            End If
            ' Called after every assignment, even when nothing changed, such as removing a missing
            ' key.
            DoChanged(New EventArgs)
        End Set
    End Property
#End Region


    Public Function ToLineText() As String
        If IsEmpty() Then
            Return String.Empty
        Else
            ' One entry per line. Separators inside nested bags also become line breaks, and any
            ' tag stays at the end of its line.
            Return mProperties.Replace(C, vbCrLf)
        End If
    End Function

    Public Function IsEmpty() As Boolean
        ' Visual Basic treats Nothing = "" as True, so a bag that was never assigned also counts
        ' as empty.
        Return mProperties = ""
    End Function


    Public Sub BindTo(ByVal Row As DataRow, ByVal FieldName As String)
        ' Writes mProperties directly, bypassing Properties, so a DataBox field is not updated;
        ' DBNull becomes an empty bag. Later Value writes return to this row through DoChanged.
        If Not IsDBNull(Row(FieldName)) Then mProperties = CStr(Row(FieldName)) Else mProperties = ""
        BoundFieldName = FieldName
        Me.Row = Row
    End Sub

    ''' <summary>
    ''' Re-reads the bound field, discarding text not yet written to the row; does nothing when the
    ''' bag is unbound.
    ''' </summary>
    Public Sub Refresh()
        If Not Row Is Nothing Then
            OnBind = True
            If Not IsDBNull(Row(BoundFieldName)) Then mProperties = CStr(Row(BoundFieldName)) Else mProperties = ""
            OnBind = False
        End If
    End Sub

    Public Function Clone() As Bag
        ' Same as ToBag.
        Return New Bag(Properties)
    End Function

    Public Sub DoChanged(ByVal e As EventArgs)
        ' BindTo sets Row and BoundFieldName together, so a non-empty field name means a row is
        ' present. The whole text is copied into that field unless OnBind is set. Changed is
        ' raised in both cases.
        If Not OnBind AndAlso BoundFieldName <> "" Then
            Row(BoundFieldName) = ToString()
        End If
        RaiseEvent Changed(Me, e)
    End Sub
    ''' <summary>
    ''' Host notifies that a text value has been changed.
    ''' </summary>
    Public Event Changed(ByVal sender As Object, ByVal e As EventArgs)
#Region "IDisposable Support"

    Public Sub Quit()
        ' Same as Dispose.
        Dispose()
    End Sub

    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Fields are cleared only on the first managed dispose. The DataBox given to the Friend
        ' constructor is disposed with this bag, so it must not be used afterward.
        If Not Me.disposedValue Then
            If disposing Then
                KeyObject = Nothing
                Tag = Nothing
                mProperties = Nothing
                If Not Box Is Nothing Then
                    Box.Dispose()
                    Box = Nothing
                End If
            End If
        End If
        ' Set even when disposing is False, so a later Dispose(True) does nothing.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
