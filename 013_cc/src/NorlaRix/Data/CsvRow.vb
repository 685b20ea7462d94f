' Holds one line of a delimited file as raw text in Data and presents it as fields. TextFields
' splits Data lazily and caches the array, and Fields keeps CsvField objects; assigning Data drops
' both caches. Typed getters read through GetCsv, which strips the quoting that AddQuoted and
' SetCsv add. Setters go through SetCsv, which rebuilds Data from the cached array. Option Compare
' Text makes the string comparisons and InStr calls here ignore case.
Option Compare Text

Imports cc.NorlaRix

Namespace NorlaRix.Data
Public Class CsvRow

  ' ----------------------------------------------------------------------------------------------
  ' New CsvRow:
  Public ReadOnly CsvFile As CsvFile
  Public ReadOnly IsXLTarget As Boolean
  ' ----------------------------------------------------------------------------------------------
  Sub New(CsvFile As CsvFile)
    Me.CsvFile = CsvFile
    Me.IsXLTarget = CsvFile.IsXLTarget
  End Sub
  ''' <summary>
  ''' Found by a linear search of the owning file's Rows, which loads the file if it is not loaded
  ''' yet; -1 when the row is not in that list.
  ''' </summary>
  ReadOnly Property Index As Integer
    Get
      Return CsvFile.Rows.IndexOf(Me) ' As Integer
    End Get
  End Property
  ' ----------------------------------------------------------------------------------------------
  Dim mData As String
  ''' <summary>
  ''' Setting Data also discards the CsvField objects, so fields fetched earlier no longer belong to
  ''' the row.
  ''' </summary>
  Property Data As String
    Get
      Return mData
    End Get
    Set(value As String)
      mData = value
      mTextFields = Nothing
      mCsvFields = Nothing
    End Set
  End Property
  ReadOnly Property IsEmpty As Boolean
    Get
      Return Data = ""
    End Get
  End Property
  Sub Clear()
    Data = ""
    WasEmpty = False
    mTextFields = Nothing
    mCsvFields = Nothing
  End Sub

  ' ----------------------------------------------------------------------------------------------
  ReadOnly Property TextFields As String()
    Get
      ' For an empty row the array is either empty or, when fields were added, holds one Nothing
      ' slot per field, so SetCsv can fill slots by index. Otherwise CorrectedFields splits Data.
      If mTextFields Is Nothing Then
        If IsEmpty Then
          If mCsvFields Is Nothing OrElse mCsvFields.Count = 0 Then
            mTextFields = {}
          Else
            mTextFields = New String(mCsvFields.Count - 1) {}
          End If
        Else
          mTextFields = CorrectedFields()
        End If
      End If
      Return mTextFields
    End Get
  End Property
  Private mTextFields As String()

  ''' <summary>
  ''' Separators inside double-quoted spans are swapped for Chr(255) before the split and restored
  ''' afterwards. a;"b;c";d gives a, "b;c", d, with the quotes kept for GetCsv to strip. A line
  ''' already containing Chr(255) is split plainly.
  ''' </summary>
  Private Function CorrectedFields() As String()
    Dim Line As String = Data
    Dim crCsvSeparator As Char = CChar(CsvFile.Separator)
    Dim crApices As Char = Chr(34)    '  "
    Dim DoCorrect As Boolean
    Dim crPlaceholder As Char = Chr(255) '' CorrectChar
    If Line.IndexOf(crPlaceholder) < 0 Then
      Dim p As Integer = Line.IndexOf(crApices)
      Do While p >= 0 AndAlso Line.IndexOf(crApices, p + 1) > 0
        Dim pp As Integer = Line.IndexOf(crApices, p + 1)
        Dim F As String = Line.Substring(p, pp - p)
        If F.IndexOf(crCsvSeparator) >= 0 Then
          F = F.Replace(crCsvSeparator, crPlaceholder)
          ' -----------------------------------------------------------------------
          Mid(Line, p + 1, F.Length) = F
          DoCorrect = True
        End If
        p = Line.IndexOf(crApices, pp + 1)
      Loop
    End If
    ' --------------------------------------------------------------------------------
    Dim mFields() As String = Line.Split(crCsvSeparator)
    If DoCorrect Then
      For n As Integer = 0 To mFields.Length - 1
        Dim F As String = mFields(n)
        If F <> "" Then
          If F.IndexOf(crPlaceholder) >= 0 Then
            mFields(n) = F.Replace(crPlaceholder, crCsvSeparator)
          End If
        End If
      Next
    End If
    Return mFields
  End Function

  ' ----------------------------------------------------------------------------------------------
  ' Fields:
  ReadOnly Property Fields As CsvFields
    Get
      If mCsvFields Is Nothing Then mCsvFields = New CsvFields(Me)
      Return mCsvFields
    End Get
  End Property
  ''' <summary>
  ''' Adds fields only until Fields.Count reaches Count, e.g. going from 2 to 5 adds three. Nothing
  ''' is added when Count is already reached, and the text cache is dropped afterwards.
  ''' </summary>
  Sub AddFields(Count As Integer)
    For n As Integer = Fields.Count + 1 To Count
      Call AddNewField()
    Next
    mTextFields = Nothing
  End Sub
  Private mCsvFields As CsvFields
  Function AddNewField() As CsvField
    Dim lctNewCsvField As CsvField = New CsvField(Me, Fields.Count)
    Fields.Add(lctNewCsvField)
    If mTextFields IsNot Nothing Then
      ' A cached text array exactly one short of the new field count grows by one slot: 3 entries
      ' plus a fourth field gives 4.
      If mTextFields.Length = Fields.Count - 1 Then
        ReDim Preserve mTextFields(Fields.Count - 1)
      End If
    End If
    Return lctNewCsvField
  End Function

  Default ReadOnly Property Field(Index As Integer) As CsvField
    Get
      If Fields.Count > Index Then
        Return Fields.Item(Index)
      Else
        Return Nothing
      End If
    End Get
  End Property

  ' ----------------------------------------------------------------------------------------------
  ' Values :
  ' ----------------------------------------------------------------------------------------------
  Private Property FieldValue(FieldIndex As Integer) As String
    Get
      Return Me.FieldValue(FieldIndex, "") ' As String
    End Get
    Set(value As String)
      SetCsv(FieldIndex, value)
    End Set
  End Property
  ' ----------------------------------------------------------------------------------------------
  Private ReadOnly Property FieldValue(FieldIndex As Integer, DefaultValue As String) As String
    Get
      If Not IsEmpty Then
        Return GetCsv(FieldIndex, DefaultValue) ' As String
      Else
        Return String.Empty
      End If
    End Get
  End Property
  ' ----------------------------------------------------------------------------------------------
  Public Property TextValue(FieldIndex As Integer) As String
    Get
      Return FieldValue(FieldIndex, "") ' As String
    End Get
    Set(value As String)
      SetCsv(FieldIndex, value)
    End Set
  End Property
  ' ----------------------------------------------------------------------------------------------
  Public ReadOnly Property TextValue(FieldIndex As Integer, DefaultValue As String) As String
    Get
      If Not IsEmpty Then
        Return GetCsv(FieldIndex, DefaultValue) ' As String
      Else
        Return String.Empty
      End If
    End Get
  End Property
  ' ----------------------------------------------------------------------------------------------
  Public Property DateValue(FieldIndex As Integer) As Date
    Get
      ' Val reads a leading number with a dot as decimal point, so the invariant text the setter
      ' writes reads back. Zero, negative or non-numeric text returns Nothing, the default Date.
      Dim crTextFieldValue As String = FieldValue(FieldIndex)
      If Val(crTextFieldValue) > 0 Then
        Return Date.FromOADate(Val(crTextFieldValue))
      Else
        Return Nothing
      End If
    End Get
    Set(value As Date)
      FieldValue(FieldIndex) = value.ToOADate().ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Set
  End Property
  ' ----------------------------------------------------------------------------------------------
  Public Property IntegerValue(FieldIndex As Integer) As Integer
    Get
      ' Val stops at the first non-numeric character and CInt rounds halves to even: "2.5" gives
      ' 2, "3.5" gives 4, "7kg" gives 7.
      Return CInt(Val(FieldValue(FieldIndex)))
    End Get
    Set(value As Integer)
      FieldValue(FieldIndex) = value.ToString
    End Set
  End Property
  ' ----------------------------------------------------------------------------------------------
  Public Property LongValue(FieldIndex As Long) As Long
    Get
      If IsNumeric(FieldValue(FieldIndex)) Then
        Return CLng(FieldValue(CInt(FieldIndex)))
      End If
    End Get
    Set(value As Long)
      FieldValue(CInt(FieldIndex)) = value.ToString
    End Set
  End Property
  ' ----------------------------------------------------------------------------------------------
  Public Property DecimalValue(FieldIndex As Integer) As Decimal
    Get
      If FieldValue(FieldIndex) = "" Then
        Return CDec(0)
      Else
        ' The current culture's decimal separator is swapped for a dot so that Val can parse it.
        ' In a comma culture "12,5" becomes "12.5", giving 12.5, which is also how the setter's
        ' culture-dependent ToString reads back.
        Return CDec(Val(FieldValue(FieldIndex).Replace(System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator, ".")))
      End If
    End Get
    Set(value As Decimal)
      If value = 0 Then
        FieldValue(FieldIndex) = "0"
      Else
        FieldValue(FieldIndex) = value.ToString
      End If
    End Set
  End Property
  ' ----------------------------------------------------------------------------------------------
  Public Property BooleanValue(FieldIndex As Integer) As Boolean
    Get
      Dim crCsvFieldValue As String = FieldValue(FieldIndex)
      If Val(crCsvFieldValue) <> 0 Then
        Return True
      ElseIf crCsvFieldValue.ToLower = "true" OrElse
          crCsvFieldValue.ToLower = "yes" OrElse
          crCsvFieldValue.ToLower = "ja" OrElse
          crCsvFieldValue.ToLower = "wahr" OrElse
          crCsvFieldValue.ToLower = "vero" Then
        Return True
      End If
    End Get
    Set(value As Boolean)
      ' CInt(True) is -1, so True is stored as "-1" and False as "0". The getter treats any
      ' nonzero Val or one of the listed words as True and anything else as False.
      FieldValue(FieldIndex) = CStr(CInt(value))
    End Set
  End Property
  ' ----------------------------------------------------------------------------------------------
  Sub Add(Value As String)
    Add(Value, False)
  End Sub
  Sub Add(Value As String, IsAddApixIfNeeded As Boolean)
    ' A separator goes first when Data has text or an earlier Add got an empty value. Add("") then
    ' Add("x") gives ;x and keeps the leading empty field. Only Clear resets WasEmpty.
    If Data > String.Empty OrElse WasEmpty Then
      Data &= CsvFile.Separator
    End If
    If Value > String.Empty Then
      ' Values containing the separator or a line break are wrapped in double quotes. Otherwise an
      ' apostrophe is prefixed to values that start with 0 and that [Get].DigitsOf leaves
      ' unchanged (007 becomes '007), or to any value starting with a digit when IsAddApixIfNeeded
      ' is set.
      If InStr(Value, CsvFile.Separator) > 0 _
      Or InStr(Value, vbLf) > 0 _
      Or InStr(Value, vbCr) > 0 Then
        Value = """" & Value & """"
      ElseIf Value.StartsWith("0") AndAlso [Get].DigitsOf(Value) = Value Then
        Value = "'" & Value
      ElseIf IsAddApixIfNeeded AndAlso Digits.IndexOf(Value.Substring(0, 1)) >= 0 Then
        Value = "'" & Value
      End If
      Data &= Value
    Else
      WasEmpty = True
    End If
  End Sub

  Private Shared Digits As String = "0123456789"

  Dim WasEmpty As Boolean
  Sub AddWithApix(Value As String)
    If Data > String.Empty Then
      Data &= CsvFile.Separator
    End If
    Value = Value.Replace("""", "'")
    If Value > String.Empty Then Value = "'" & Value
    Data &= Value

  End Sub
  Sub AddQuoted(Value As String)
    If Data > String.Empty Then
      Data &= CsvFile.Separator
    End If
    Value = Value.Replace("""", "'")
    ' A non-empty value is written as ="value" when IsXLTarget is set and as "value" otherwise.
    ' GetCsv strips either form, so 007 reads back as 007.
    If Value > String.Empty AndAlso IsXLTarget Then
      Value = "=""" & Value & """"
    Else
      Value = """" & Value & """"
    End If
    Data &= Value
  End Sub
  Sub Add(Value As Object)
    ' Dates are written as invariant OLE Automation serial numbers and Booleans as -1 or 0, which
    ' matches what DateValue and BooleanValue read.
    If IsDBNull(Value) OrElse Value Is Nothing Then
      Add(String.Empty)
    ElseIf TypeOf Value Is String Then
      Add(CStr(Value))
    ElseIf TypeOf Value Is Date Then
      ' The date is written as serial number text.
      Add(CDate(Value).ToOADate().ToString(System.Globalization.CultureInfo.InvariantCulture))
    ElseIf TypeOf Value Is Boolean Then
      Add(CInt(Value).ToString())
    ElseIf IsNumeric(Value) Then
      Add(Value.ToString)
    Else
      Add(Value.ToString)
    End If
  End Sub

  ' ----------------------------------------------------------------------------------------------
  Private Function GetCsv(FieldIndex As Integer,
                          DefaultValue As String) As String
    ' Returns DefaultValue when the field is missing or empty, but String.Empty when Data itself
    ' is empty. Apostrophe prefixes and ¬ substitutions come back unchanged.
    Dim mGetCsv As String = String.Empty
    If Data > "" Then
      Dim mFields As String() = TextFields
      If mFields.Length > FieldIndex Then
        mGetCsv = mFields(FieldIndex)
      End If
      ' --------------------------------------------------------------------------------
      If mGetCsv <> "" Then

        ' --------------------------------------------------------------------------------
        If mGetCsv.Length >= 2 AndAlso mGetCsv.EndsWith("""") AndAlso
           (mGetCsv.StartsWith("""") OrElse (mGetCsv.StartsWith("=""") AndAlso mGetCsv.Length >= 3)) Then
          ' For ="007" the first two characters and the last are dropped, giving 007. For "a;b"
          ' one character is dropped from each end, giving a;b.
          If mGetCsv.StartsWith("=") Then
            mGetCsv = mGetCsv.Substring(2)
            mGetCsv = Left(mGetCsv, mGetCsv.Length - 1)
          Else
            mGetCsv = mGetCsv.Substring(1)
            mGetCsv = Left(mGetCsv, mGetCsv.Length - 1)
          End If
        End If

      Else
        mGetCsv = DefaultValue
      End If
    End If
    Return mGetCsv
  End Function
  ' ----------------------------------------------------------------------------------------------
  Private Sub SetCsv(FieldIndex As String,
                     Value As String)
    If Value Is Nothing Then Value = ""
    If Value.IndexOf(CsvFile.Separator) >= 0 Then
      Value = """" & Value & """"
    End If
    If Value.IndexOf(vbCr) >= 0 OrElse
       Value.IndexOf(vbLf) >= 0 Then
      ' Line breaks become ¬, and CRLF becomes -¬, so the row stays a single line in the saved
      ' file.
      Value = Value.Replace(vbCrLf, "-¬")
      Value = Value.Replace(vbCr, "¬")
      Value = Value.Replace(vbLf, "¬")
    End If
    Dim mFields As String() = TextFields
    If mFields.Length > FieldIndex Then
      mFields(FieldIndex) = Value
    End If
    ' mData is written directly rather than through the Data setter. This keeps the in-place
    ' updated text array and the existing CsvField objects cached.
    mData = String.Empty
    ' -----------------------
    Dim fLen As Integer = mFields.Length
    Dim l As Integer = CInt(FieldIndex)
    If fLen > FieldIndex Then
      l = fLen - 1
    End If
    ' An index past the end pads with empty fields. Data "a;b" with FieldIndex 4 and Value "x"
    ' becomes "a;b;;;x", and the text cache is dropped to be rebuilt on next use.
    For n As Integer = 0 To l
      If n < fLen Then
        mData &= mFields(n)
      ElseIf n = FieldIndex Then
        mData &= Value
        mTextFields = Nothing
      End If
      If n < l Then mData &= CsvFile.Separator
    Next
  End Sub

End Class
End Namespace
