' Stores layout and user settings as strings under one registry path, keyed by id. Typed accessors
' convert numbers, booleans, dates, colours, guids, folders, files, lists and encrypted texts to
' and from that text. Most typed setters write zero, False or empty values as an empty string.
' Bags are cached per id and write themselves back whenever they raise Changed. GetFile and its
' wrappers combine the folder and integer accessors to remember the last folder and filter index
' of a file dialog, and Option Compare Text makes the string comparisons case-insensitive.
Option Compare Text

Imports cc.NorlaRix.Data

Namespace NorlaRix.Control
Public Class LayoutMaster
    Implements ILayoutMaster

    ''' <summary>
    ''' Bags handed out so far, keyed by setting id. Each has its Tag set to that id and a Changed
    ''' handler attached, and the same instance is returned on every later read.
    ''' </summary>
    Private mBags As Dictionary(Of String, Bag)

    Private mRegistryPath As String
    ''' <summary>
    ''' Key used by the one-argument CryptedValue overloads.
    ''' </summary>
    Private CryptoKey As String = "<crypto-key>"

    Public Sub New(ByVal RegistryPath As String)
        Me.RegistryPath = RegistryPath
    End Sub

    Public Property RegistrySetting(ByVal Id As String) As String
        Get
            Return RegistrySetting(Id, String.Empty)
        End Get
        Set(ByVal value As String)
            Registry.Set(RegistryPath, Id, value)
        End Set
    End Property

    Public ReadOnly Property RegistrySetting(ByVal Id As String, ByVal DefaultValue As String) As String
        Get
            Return Registry.Get(RegistryPath, Id, DefaultValue)
        End Get
    End Property

    ' Properties mittels Bags 

    Private ReadOnly Property Bags() As Dictionary(Of String, Bag)
        Get
            If mBags Is Nothing Then
                mBags = New Dictionary(Of String, Bag)
            End If
            Return mBags
        End Get
    End Property

    Public Property RegistrySettingBag(ByVal Id As String) As Bag Implements ILayoutMaster.RegistrySettingBag
        Get
            If Bags.ContainsKey(Id) Then
                Return Bags.Item(Id)
            Else
                ' On first access the bag is built from the stored string, tagged with its id and
                ' wired to Bag_Changed, so later edits to it are saved without an explicit set.
                Dim Result As New Bag(RegistrySetting(Id))
                Result.Tag = Id
                Bags.Add(Id, Result)
                AddHandler Result.Changed, AddressOf Bag_Changed
                Return Result
            End If
        End Get
        Set(ByVal value As Bag)
            ' The string is saved at once. A new id caches the passed bag itself; for a cached id
            ' only the content is copied into the existing bag, so the passed instance is not
            ' watched and the cached one remains the one to edit.
            RegistrySetting(Id) = value.ToString
            If Not Bags.ContainsKey(Id) Then
                value.Tag = Id
                Bags.Add(Id, value)
                AddHandler value.Changed, AddressOf Bag_Changed
            Else
                Bags.Item(Id).FromString(value.ToString)
            End If
        End Set
    End Property

    Public Property RegistryPath() As String Implements ILayoutMaster.RegistryPath
        Get
            Return mRegistryPath
        End Get
        Set(ByVal value As String)
            mRegistryPath = value
        End Set
    End Property

    Private Sub Bag_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Sndr As Bag = sender
        ' Only bags still in the cache write back, under the id stored in their Tag when they were
        ' cached.
        If Bags.ContainsValue(Sndr) Then
            RegistrySetting(Sndr.Tag) = Sndr.ToString
        End If
    End Sub

    ' 0. Generisch

    Default Public Property Value(ByVal Id As String) As String
        Get
            Return Value(Id, String.Empty)
        End Get
        Set(ByVal value As String)
            RegistrySetting(Id) = value
        End Set
    End Property

    Default Public ReadOnly Property Value(ByVal Id As String, ByVal DefaultValue As String) As String
        Get
            Return RegistrySetting(Id, DefaultValue)
        End Get
    End Property

    ' 1. Text-Werte

    Public Property TextValue(ByVal Id As String) As String
        Get
            Return Value(Id, String.Empty)
        End Get
        Set(ByVal value As String)
            Me(Id) = value
        End Set
    End Property
    Public ReadOnly Property TextValue(ByVal Id As String, ByVal DefaultValue As String) As String
        Get
            Return Value(Id, DefaultValue)
        End Get
    End Property

    ' 2. Komplexe Werte

    Public Property BagValue(ByVal Id As String) As Bag
        Get
            Return RegistrySettingBag(Id)
        End Get
        Set(ByVal value As Bag)
            RegistrySettingBag(Id) = value
        End Set
    End Property

    ' 3. Zahlen

    ' 3.1 Integer

    Public Property IntegerValue(ByVal Id As String) As Integer
        Get
            Return IntegerValue(Id, 0)
        End Get
        Set(ByVal value As Integer)
            If value = 0 Then
                Me(Id) = ""
            Else
                Me(Id) = value.ToString
            End If
        End Set
    End Property
    Public ReadOnly Property IntegerValue(ByVal Id As String, ByVal DefaultValue As Integer) As Integer
        Get
            ' DefaultValue goes to the string overload as its text. Val reads the leading number,
            ' so "12abc" gives 12 and a non-numeric text gives 0.
            Return Val(Me(Id, DefaultValue))
        End Get
    End Property

    Public Property LongValue(ByVal Id As String) As Long
        Get
            Return LongValue(Id, 0)
        End Get
        Set(ByVal value As Long)
            If value = 0 Then
                Me(Id) = ""
            Else
                Me(Id) = value.ToString
            End If
        End Set
    End Property
    Public ReadOnly Property LongValue(ByVal Id As String, ByVal DefaultValue As Long) As Long
        Get
            Dim Raw As String = Me(Id, DefaultValue)
            Dim Parsed As Long
            ' The invariant parse keeps every Long digit exact, which Val's Double result cannot
            ' do beyond 2^53. Texts such as "12abc" or "1.5" fail the parse and fall back to Val.
            If Long.TryParse(Raw, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, Parsed) Then Return Parsed
            Return Val(Raw)
        End Get
    End Property

    ' 3.2. Decimal (Fließkommazahl)

    Public Property DecimalValue(ByVal Id As String) As Double
        Get
            Return DecimalValue(Id, 0)
        End Get
        Set(ByVal value As Double)
            If value = 0 Then
                Me(Id) = ""
            Else
                ' ToString follows the current culture, so a comma separator as in 1,5 is turned
                ' into 1.5, the only form Val reads.
                Me(Id) = value.ToString.Replace(",", ".")
            End If
        End Set
    End Property
    Public ReadOnly Property DecimalValue(ByVal Id As String, ByVal DefaultValue As Decimal) As Double
        Get
            ' Commas are also replaced on read so that values written with a comma still parse;
            ' Val stops at the first other non-numeric character.
            Return Val(Value(Id, DefaultValue).Replace(",", "."))
        End Get
    End Property

    ' 4. Boolean (-1 oder 0)

    Public Property BooleanValue(ByVal Id As String) As Boolean
        Get
            Return BooleanValue(Id, False)
        End Get
        Set(ByVal value As Boolean)
            If value = False Then
                Me(Id) = ""
            Else
                ' CInt(True) is -1, so True is stored as "-1".
                Me(Id) = CInt(value).ToString
            End If
        End Set
    End Property
    Public ReadOnly Property BooleanValue(ByVal Id As String, ByVal DefaultValue As Boolean) As Boolean
        Get
            ' A Boolean default arrives here as "True" or "False", so a missing value with default
            ' True matches "true" below.
            Dim Txt As String = Me(Id, DefaultValue)
            Dim TL As String = Txt.ToLower
            Select Case TL
                Case "-1", "1", "true", "yes", "ja", "si", "wahr", "vero"
                    Return True
                Case Else
                    ' Any other text counts as True when its leading number is non-zero, such as
                    ' "2"; "nein" or an empty text gives False.
                    Return Val(Txt) <> 0
            End Select

        End Get
    End Property

    ' 5. Zeitangaben

    ' 5.1. Datum 
    '      Bestehend aus (decimal):
    '         Tage seit 1899

    Public Property DateValue(ByVal Id As String) As Date
        Get
            Return DateValue(Id, Nothing)
        End Get
        Set(ByVal value As Date)
            ' Comparing with Nothing tests for Date.MinValue, which is stored as empty.
            If value <> Nothing Then
                Me(Id) = cc.NorlaRix.Text.Time.ToField(value)
            Else
                Me(Id) = String.Empty
            End If
        End Set
    End Property
    Public ReadOnly Property DateValue(ByVal Id As String, ByVal DefaultValue As Date) As Date
        Get
            ' Read back as an OLE Automation date, where the whole part counts days and the
            ' fraction is the time of day, so .5 means noon. A value of 0 or empty returns
            ' DefaultValue.
            Dim Raw As Decimal = DecimalValue(Id)
            If Raw = 0 Then
                Return DefaultValue
            Else
                Return Date.FromOADate(Raw)
            End If
        End Get
    End Property

    ' 5.2. Tag

    Public Property DayValue(ByVal Id As String) As Time.Day
        Get
            Return DayValue(Id, Nothing)
        End Get
        Set(ByVal value As Time.Day)
            If value.IsEmpty Then
                Me(Id) = ""
            Else
                Me(Id) = value.ToOAField
            End If
        End Set
    End Property
    Public ReadOnly Property DayValue(ByVal Id As String, ByVal DefaultValue As Time.Day) As Time.Day
        Get
            Dim Result As New cc.NorlaRix.Time.Day
            Dim Raw As String = Me(Id, "")
            ' Val stops at the second separator, so a day-first date text starting "5.3." reads as
            ' 5.3 and is parsed as a date text. An OA day number is 32 or more and goes to
            ' FromOAField. Zero, negative or unparsable text leaves Result empty.
            If Val(Raw) > 0 Then
                If Val(Raw) < 32 Then ' Tatsächlich ein Tag --> Date ableiten
                    Raw = cc.NorlaRix.Time.Dates.ReplaceDateSeparator(Raw)
                    If IsDate(Raw) Then
                        Result.Value = DateAndTime.DateValue(Raw)
                    End If
                Else
                    Result.FromOAField(Raw)
                End If
            End If
            ' DayValue(Id) passes Nothing, so without a default an empty Day is returned rather
            ' than Nothing.
            If Result.IsEmpty AndAlso DefaultValue IsNot Nothing Then Result = DefaultValue
            Return Result
        End Get
    End Property

    ' 6. Sonstiges

    ' 6.1. Listen

    ' AutoComplete-Listen

    Public Sub GetAutoCompleteList(ByVal TextBox As System.Windows.Forms.TextBox)
        TextBox.AutoCompleteCustomSource = AutoCompleteList(TextBox.Name)
    End Sub

    Public Sub SetAutoCompleteList(ByVal TextBox As System.Windows.Forms.TextBox)
        ' The current text joins the list before it is saved under the text box's Name. An empty
        ' text is added here but dropped by the AutoCompleteList setter.
        If Not TextBox.AutoCompleteCustomSource.Contains(TextBox.Text) Then
            TextBox.AutoCompleteCustomSource.Add(TextBox.Text)
        End If
        AutoCompleteList(TextBox.Name) = TextBox.AutoCompleteCustomSource
    End Sub

    Public Property AutoCompleteList(ByVal Name As String) As AutoCompleteStringCollection
        Get
            Dim Ar() As String = TextList(Name)
            Dim Result As New AutoCompleteStringCollection
            Result.AddRange(Ar)
            Return Result
        End Get
        Set(ByVal value As AutoCompleteStringCollection)
            If value IsNot Nothing Then
                ' The array is sized for all entries, filled with the non-empty ones and cut to
                ' their count. With none, ReDim to -1 yields an empty array, which is stored as an
                ' empty string.
                Dim Ar(value.Count - 1) As String
                Dim Item As String
                Dim Idx As Integer
                For Each Item In value
                    If Item > "" Then
                        Ar(Idx) = Item
                        Idx += 1
                    End If
                Next
                ReDim Preserve Ar(Idx - 1)
                TextList(Name) = Ar
            Else
                TextList(Name) = Nothing
            End If
        End Set
    End Property

    ' Listen von beliebigen Texten


    Public Property TextList(ByVal Name As String) As String()
        Get
            ' Chr(13) is the default separator, so list entries must not contain a carriage
            ' return.
            Return TextList(Name, Chr(13))
        End Get
        Set(ByVal value As String())
            TextList(Name, Chr(13)) = value
        End Set
    End Property
    Public Property TextList(ByVal Name As String, ByVal Separator As String) As String()
        Get
            Dim Raw As String = Me(Name)
            ' An empty stored value gives an empty array, not an array with one empty entry.
            If Raw > "" Then
                Return Raw.Split(Separator)
            Else
                Return New String() {}
            End If
        End Get
        Set(ByVal value As String())
            If value Is Nothing Then
                Me(Name) = String.Empty
            Else
                Dim Raw As String = String.Empty
                For Each Item As String In value
                    ' The Raw = "" start test also drops empty entries before the first non-empty
                    ' one, so {"", "a", "b"} is stored as "a", CR, "b".
                    If Raw = "" Then
                        Raw = Item
                    Else
                        Raw = Raw & Separator & Item
                    End If
                Next
                Me(Name) = Raw
            End If

        End Set
    End Property

    ' 6.2. Verschlüsselte Texte

    Public Property CryptedValue(ByVal Name As String) As String
        Get
            Return CryptedValue(Name, CryptoKey)
        End Get
        Set(ByVal value As String)
            CryptedValue(Name, CryptoKey) = value
        End Set
    End Property
    Public Property CryptedValue(ByVal Name As String, ByVal CryptKey As String) As String
        Get
            Dim Raw As String = Me(Name)
            ' Only non-empty values are decrypted, and they must have been written by the setter
            ' with the same key.
            If Raw > "" Then
                Dim Crt As New Security.Crypt(CryptKey)
                Raw = Crt.DecryptFromBytesText(Raw)
            End If
            Return Raw
        End Get
        Set(ByVal value As String)
            ' Nothing is passed through unencrypted, while every other value, including an empty
            ' string, is encrypted before saving.
            If value IsNot Nothing Then
                Dim Crt As New Security.Crypt(CryptKey)
                value = Crt.EncryptToBytesText(value)
            End If
            Me(Name) = value
        End Set
    End Property

    ' 6.3. Datum/Zeit - s.o.

    ' 6.4. Typisierte Werte

    ' Drawing.Color

    Public Property ColorValue(ByVal Name As String) As System.Drawing.Color
        Get
            Dim Raw As String = Me(Name)
            If Raw = "" Then
                Return Drawing.Color.Empty
            Else
                ' The colour is kept as its ARGB integer. An ARGB of 0, fully transparent black,
                ' is written as empty by IntegerValue and so reads back as Color.Empty.
                Return Drawing.Color.FromArgb(IntegerValue(Name))
            End If
        End Get
        Set(ByVal value As System.Drawing.Color)
            If value.Equals(Drawing.Color.Empty) Then
                TextValue(Name) = ""
            Else
                IntegerValue(Name) = value.ToArgb
            End If
        End Set
    End Property
    Public ReadOnly Property ColorValue(ByVal Name As String, ByVal DefaultValue As System.Drawing.Color) As System.Drawing.Color
        Get
            Dim C As Drawing.Color = ColorValue(Name)
            If C.Equals(Drawing.Color.Empty) Then C = DefaultValue
            Return C
        End Get
    End Property

    ' Guid

    Public Property GuidValue(ByVal Name As String) As System.Guid
        Get
            Dim G As Guid
            Dim Raw As String = TextValue(Name)
            ' Text that is not a valid Guid is ignored, and Guid.Empty is returned.
            If Raw > "" Then
                Try
                    G = New Guid(Raw)
                Catch ex As Exception
                End Try
            End If
            Return G
        End Get
        Set(ByVal value As System.Guid)
            If value = Guid.Empty Then
                Me(Name) = ""
            Else
                TextValue(Name) = value.ToString
            End If
        End Set
    End Property

    ' IO-Faced Objects

    ' Dir 
    Public Property DirValue(ByVal Name As String) As Data.Dir
        Get
            Dim Path As String = Me.Value(Name)
            If Path > "" Then
                Return New Data.Dir(Path)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Data.Dir)
            If value Is Nothing Then
                Me(Name) = ""
            Else
                Me(Name) = value.LongName
            End If
        End Set
    End Property

    ''' <summary>
    ''' The stored folder while it exists, else the desktop; never Nothing.
    ''' </summary>
    Public Property DefaultDirValue(ByVal Name As String) As Data.Dir
        Get
            Dim D As Data.Dir = DirValue(Name)
            If D Is Nothing OrElse Not D.Exists Then D = Data.Dir.SpecialDirs.DesktopDirectory
            Return D
        End Get
        Set(ByVal value As Data.Dir)
            DirValue(Name) = value
        End Set
    End Property

    ' File (IO) 
    Public Property FileValue(ByVal Name As String) As Data.File
        Get
            Dim Path As String = Me.Value(Name)
            If Path > "" Then
                Return New Data.File(Path)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As Data.File)
            If value Is Nothing Then
                Me(Name) = ""
            Else
                Me(Name) = value.LongName
            End If
        End Set
    End Property

    ''' <summary>
    ''' Asks for a file to open, starting in the folder last chosen under LayoutKey; the folder of the
    ''' chosen file and the filter index ("ix") are kept again. Nothing on cancel.
    ''' </summary>
    Public Function GetOpenFile(ByVal LayoutKey As String, ByVal DefaultName As String, ByVal Filter As FileFilter, ByVal Title As String) As Data.File
        Return GetFile(False, LayoutKey, DefaultName, Filter, Title)
    End Function

    ''' <summary>
    ''' Asks for a file to save, like GetOpenFile; only the save dialog shows Title.
    ''' </summary>
    Public Function GetFile(ByVal LayoutKey As String, ByVal DefaultName As String, ByVal Filter As FileFilter, ByVal Title As String) As Data.File
        Return GetFile(True, LayoutKey, DefaultName, Filter, Title)
    End Function

    Private Function GetFile(ByVal IsForSave As Boolean, ByVal LayoutKey As String, ByVal DefaultName As String, ByVal Filter As FileFilter, ByVal Title As String) As Data.File
        If Filter Is Nothing Then
            Filter = New FileFilter
            Filter.AddAllFilesItem()
        End If
        ' The index and the folder are kept under keys built from LayoutKey. For example, "Export"
        ' stores the folder under "Export" and the index under "Exportix"; a missing index reads
        ' as 0.
        Filter.FilterIndex = IntegerValue(LayoutKey & "ix")
        Dim File As Data.File
        If IsForSave Then
            File = Data.File.SaveAs(DefaultDirValue(LayoutKey), DefaultName, String.Empty, Filter, Title)
        Else
            File = Data.File.OpenFile(DefaultDirValue(LayoutKey), DefaultName, String.Empty, Filter)
        End If
        ' Only a confirmed choice updates the remembered folder and index; a cancel leaves both as
        ' they were.
        If File IsNot Nothing Then
            DirValue(LayoutKey) = File.Dir
            IntegerValue(LayoutKey & "ix") = Filter.FilterIndex
        End If
        Return File
    End Function

    ''' <summary>
    ''' The layout bag of a control, kept under its layout name.
    ''' </summary>
    Public Function Layout(ByVal LayoutName As String) As Bag
        Return RegistrySettingBag(LayoutName)
    End Function

    ' Enums
    ' EnumType kann auch unmittelbar durch Type erfolgen

    Public Function EnumFromValue(Of Type)(ByVal Name As String) As Type
        ' Any conversion error is swallowed. An empty or unreadable value returns the default of
        ' Type, which for an enum is the member with value 0.
        Try
            Dim Raw As String = Me(Name)
            If Raw > "" Then
                Return NorlaRix.Cln.Enum.From(Of Type)(Raw)
            End If
        Catch ex As Exception
        End Try
    End Function

End Class
End Namespace
