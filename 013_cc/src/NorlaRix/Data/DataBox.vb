' Wraps an XmlDocument as a tree of named boxes. Each DataBox stands for one XML element: the
' element's attributes are its named string fields, and its child elements become child boxes in
' the Boxes collection, which are built lazily on first access. A box either owns a file itself
' (file mode, optionally read and written through a crypt object passed as Object and called
' late-bound) or hands file name, saving and write-protection to its nearest file-mode ancestor or
' its root. Typed properties convert numbers, dates, colors, fonts, images and lists to and from
' attribute text. SaveToFile writes only when the document text's length or hash differs from the
' last load or save.
Option Compare Text
Imports System.Xml
Imports System.IO
Imports cc.NorlaRix
Namespace NorlaRix.Data
''' <summary>
''' Serializable so CloneSerial can round-trip it with BinaryFormatter. The document, element and
''' crypt fields are NonSerialized because XmlDocument and XmlNode are not serializable types, and
''' Clone gives the copy a new document afterwards.
''' </summary>
<Serializable()> _
Public Class DataBox
    Inherits MarshalByRefObject
    Implements ICollection(Of DataBoxField), IDisposable
    <NonSerialized()> _
    Public Crypted As Boolean
    <NonSerialized()> _
    Private mCrypt As Object
    <NonSerialized()> _
    Private mBaseDoc As XmlDocument
    <NonSerialized()> _
    Private RootNode As XmlNode
    ''' <summary>
    ''' Child boxes in element order; DataBoxBoxes keeps this list and the XML children in step.
    ''' </summary>
    Public Boxes As New DataBoxBoxes(Me)
    ''' <summary>
    ''' Extension of the loaded path from its last dot, e.g. "C:\cfg\app.xml" gives ".xml"; a path
    ''' without a dot leaves it unchanged.
    ''' </summary>
    Private FileExt As String
    ''' <summary>
    ''' True for a box that owns a file path. FileName, SaveToFile, IsFileChanged and the protection
    ''' members stop walking up the parent chain at the first box that has it set.
    ''' </summary>
    Private IsFileMode As Boolean
    Private mName As String
    Private mParent As DataBox
    ''' <summary>
    ''' Set by XMLRootInit; CheckIfInitialized then runs InitBox once to build the child boxes on
    ''' first access.
    ''' </summary>
    Private NeedInitBox As Boolean
    ''' <summary>
    ''' While True, DataBoxBoxes.SetBox only appends to the list and leaves the XML alone. It starts
    ''' True and is cleared by the BoxName setter and at the end of InitBox and LoadFile.
    ''' </summary>
    Private Initializing As Boolean = True
    ''' <summary>
    ''' Change-detection baseline for SaveToFile: the OuterXml hash code of the document element,
    ''' kept as a string, with mLength as the text length. Loading sets mHash but not mLength, so
    ''' the first save after a load always writes the file.
    ''' </summary>
    Private mHash As String
    Private mLength As Long
    ''' <summary>
    ''' File timestamp taken at load and save; IsFileChanged compares it with the file's current
    ''' time.
    ''' </summary>
    Private mFileDate As Date
    ''' <summary>
    ''' When set, a box may share its name with a sibling. Rename skips its duplicate check, and
    ''' SetBox appends instead of replacing the same-named entry and element.
    ''' </summary>
    Public AllowMeAsDoubleNode As Boolean
    ''' <summary>
    ''' When set, LoadFileInDoc rethrows load errors instead of falling back to an empty in-memory
    ''' document.
    ''' </summary>
    Public ThrowExceptions As Boolean
    Public ThrowMessages As Boolean = True
    ''' <summary>
    ''' Shared gate checked by LoadFile; while it is False, the file constructors load nothing.
    ''' </summary>
    Private Shared Licensed As Boolean = True

#Region "BoxEvents"
    Event BoxSaved(ByVal sender As Object, ByVal e As DataBoxEventArgs)
    Public Class DataBoxEventArgs
        Public Box As DataBox
        Public Sub New(ByVal Box As DataBox)
            Me.Box = Box
        End Sub
    End Class
#End Region

    Public Shared TestLabel As Object
    ''' <summary>
    ''' Finds the document this box lives in. With an element, that is the element's owner document.
    ''' Without one, it is the first non-null mBaseDoc found walking up through the parents, or
    ''' Nothing. The setter stores only this box's own mBaseDoc.
    ''' </summary>
    Private Property BaseDoc() As XmlDocument
        Get
            If IsNothing(XMLNode) Then
                Dim Box As DataBox = Me
                Dim Doc As XmlDocument = Nothing
                While Not Box Is Nothing
                    If Not Box.mBaseDoc Is Nothing Then Doc = Box.mBaseDoc : Exit While
                    Box = Box.Parent
                End While
                Return Doc
            Else
                Return XMLNode.OwnerDocument
            End If
        End Get
        Set(ByVal Value As XmlDocument)
            mBaseDoc = Value
        End Set
    End Property
    Public ReadOnly Property XmlDocument() As XmlDocument
        Get
            Return BaseDoc
        End Get
    End Property
    ''' <summary>
    ''' Edits the saved file bytes, not the DOM. The outer XML of the document's first child,
    ''' normally the declaration, is searched in the file text, and Text is inserted on a new line
    ''' after each occurrence. Both reading and writing use UTF-16, so the header is found only in a
    ''' file written in that encoding.
    ''' </summary>
    Public Sub AddHeaderRowToFile(ByVal Text As String)
        Dim HeaderRow As String = BaseDoc.FirstChild.OuterXml
        Dim Txt As String = System.Text.Encoding.Unicode.GetString(Me.File.Binary).Replace(HeaderRow, HeaderRow & ControlChars.CrLf & Text)
        Me.File.Binary = System.Text.Encoding.Unicode.GetBytes(Txt)
    End Sub
    ''' <summary>
    ''' Plain text replace over the whole file, decoded as UTF-16. The loaded document is not
    ''' reloaded afterwards, so it keeps the old content.
    ''' </summary>
    Public Sub ReplaceFileContext(ByVal OldValue As String, ByVal NewValue As String)
        Dim Txt As String = System.Text.Encoding.Unicode.GetString(Me.File.Binary)
        Txt = Txt.Replace(OldValue, NewValue)
        Me.File.Binary = System.Text.Encoding.Unicode.GetBytes(Txt)
    End Sub

    ''' <summary>
    ''' Creates the child element in this box's document and registers the box through AddNewBox.
    ''' That call appends without SetBox's same-name lookup, so repeated calls with one name give
    ''' sibling boxes with equal names.
    ''' </summary>
    Public Function NewBox(ByVal Name As String) As DataBox
        Dim b As New DataBox(Name, NewBoxEnum.None)
        b.mParent = Me
        b.RootNode = RootNode.OwnerDocument.CreateElement(Encode(GetNameOf(Name)))
        Me.RootNode.AppendChild(b.RootNode)
        Me.Boxes.AddNewBox(b)
        Return b
    End Function

    ''' <summary>
    ''' Builds a box with its own new document and no parent. It is not added to Boxes; passing it
    ''' to Add later imports its element into this document.
    ''' </summary>
    Public Function CreateDetachedBox(ByVal Name As String) As DataBox
        Dim b As New DataBox(Name, NewBoxEnum.None)
        b.CreateNewDoc()
        Return b
    End Function

    ''' <summary>
    ''' Selects the private constructor that only sets the name. The caller attaches RootNode
    ''' itself.
    ''' </summary>
    Private Enum NewBoxEnum
        None
    End Enum

    Public Sub New()
        Me.New("DataBox")
    End Sub
    ''' <summary>
    ''' In-memory box with its own document. When Licenser.Validate fails, the constructor exits
    ''' early and the box gets neither a name nor a document.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        If Not Licenser.Validate() Then Exit Sub
        GetNameOf(Name)
        BoxName = Name
        CreateNewDoc()
    End Sub
    Private Sub New(ByVal Name As String, ByVal Mode As NewBoxEnum)
        If Not Licenser.Validate() Then Exit Sub
        GetNameOf(Name)
        BoxName = Name
    End Sub
    ''' <summary>
    ''' Binds to the first child element of Parent's element that has the encoded name, and builds
    ''' its child boxes at once. If there is no such element, it creates and appends one and
    ''' registers this box in Parent.Boxes. In the found case the box is not registered here; GetBox
    ''' adds it afterwards. A Nothing Parent leaves the box without an element.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal Parent As DataBox)
        If Not Licenser.Validate() Then Exit Sub
        GetNameOf(Name)
        BoxName = Name
        If TypeOf Parent Is DataBox Then
            mParent = Parent
            RootNode = Me.Parent.RootNode.SelectSingleNode(Encode(Name))
            If RootNode Is Nothing Then
                RootNode = Parent.RootNode.OwnerDocument.CreateElement(Encode(Name))
                Me.Parent.RootNode.AppendChild(RootNode)
                Me.Parent.Boxes.Add(Me)
            Else
                InitBox(RootNode)
            End If
        End If
    End Sub
    Public Sub New(ByVal Name As String, ByVal File As File)
        Me.New(Name, File.LongName)
    End Sub
    Public Sub New(ByVal Name As String, ByVal File As File, ByVal IsProtectionEnabled As Boolean)
        Me.New(Name, File.LongName, IsProtectionEnabled)
    End Sub
    Public Sub New(ByVal Name As String, ByVal FileName As String)
        Me.New(Name, FileName, False)
    End Sub
    ''' <summary>
    ''' Loads the file and switches protection on when requested. If LoadFile returns False and
    ''' another user holds the file, its content is copied to a TempFile and loaded from there.
    ''' FileName is then pointed back at the original path, so saves target that path; the name
    ''' change also resets the hash baseline.
    ''' </summary>
    Private Sub New(ByVal Name As String, ByVal FileName As String, ByVal IsProtectionEnabled As Boolean)
        If Not Licenser.Validate() Then Exit Sub
        GetNameOf(Name)
        If Not LoadFile(Name, FileName, Nothing) Then
            If IsProtectionEnabled Then
                Me.IsProtectionEnabled = True
                If IsWriteProtected Then
                    Dim tF As New TempFile
                    If Me.File.Copy(tF).Done Then
                        LoadFile(Name, tF.LongName, Nothing)
                    End If
                    Me.FileName = FileName
                    Exit Sub
                End If
            End If
        Else
            If IsProtectionEnabled Then Me.IsProtectionEnabled = True
        End If
    End Sub
    Public Sub New(ByVal Name As String, ByVal FileName As String, ByVal CryptInstance As Object)
        Me.New(Name, FileName, CryptInstance, False)
    End Sub
    Public Sub New(ByVal Name As String, ByVal FileName As String, ByVal CryptInstance As Object, ByVal ThrowExceptions As Boolean)
        ' Stored before the license check so that LoadFileInDoc already sees it.
        Me.ThrowExceptions = ThrowExceptions
        If Not Licenser.Validate() Then Exit Sub
        GetNameOf(Name)
        LoadFile(Name, FileName, CryptInstance)
    End Sub

    ''' <summary>
    ''' Sets the name, loads the document and records the hash baseline of the document element. It
    ''' returns LoadFileInDoc's result. While Licensed is False, nothing is loaded and the result is
    ''' False.
    ''' </summary>
    Private Function LoadFile(ByVal Name As String, ByVal FileName As String, ByVal CryptInstance As Object) As Boolean
        If Licensed Then
            BoxName = Name
            Initializing = True
            Dim IsNewFile As Boolean = LoadFileInDoc(FileName, CryptInstance)
            mHash = BaseDoc.DocumentElement.OuterXml.GetHashCode
            Initializing = False
            Return IsNewFile
        End If
    End Function

    Public Sub FromFile(ByVal File As File)
        FromFile(File, Nothing)
    End Sub
    ''' <summary>
    ''' Points this box at File, clears the current child boxes together with their XML, and
    ''' reloads. Encoding is used only when the file is missing and has to be created; existing
    ''' files are read by XmlDocument.Load.
    ''' </summary>
    Public Sub FromFile(ByVal File As File, ByVal Encoding As System.Text.Encoding)
        Me.File = File
        NeedInitBox = False
        Boxes.Clear()
        LoadFileInDoc(File.LongName, Nothing, Encoding)
    End Sub

    ''' <summary>
    ''' Creates a missing file as a minimal document, then loads it either plainly or through
    ''' CryptInstance. It returns True only when the non-crypted branch loads the file; the crypted
    ''' branches and the fallback return False. Unless ThrowExceptions rethrows, any error ends in
    ''' CreateNewDoc: an in-memory document holding only the root element.
    ''' </summary>
    Private Function LoadFileInDoc(ByVal FileName As String, ByVal CryptInstance As Object, Optional ByVal Encoding As System.Text.Encoding = Nothing) As Boolean
        Dim LoadWithoutCrypt As Boolean = True
        Try
            Dim CreateFile As Boolean
            Dim NewCreated As Boolean
            If Encoding Is Nothing Then Encoding = System.Text.Encoding.Unicode
            If FileName.LastIndexOf(".") >= 0 Then FileExt = FileName.Substring(FileName.LastIndexOf("."))
            ' A missing file is created along with its directory. It gets a standalone declaration
            ' and an empty root element named after the box, written in Encoding, which defaults
            ' to UTF-16.
            If Not System.IO.File.Exists(FileName) Then
                Dim CF As New File(FileName)
                CF.Dir.Create()
                Dim XML As New XmlTextWriter(FileName, Encoding)
                XML.WriteStartDocument(True)
                XML.WriteStartElement(Name)
                XML.WriteEndDocument()
                Try
                    If LoadWithoutCrypt Or IsNothing(CryptInstance) Then
                        XML.Flush()
                    Else
                        CryptInstance.Encrypt(FileName, XML.BaseStream)
                    End If
                Catch ex As Exception
                    mLastEx = ex
                    CreateFile = True
                    CreateNewDoc()
                    If ThrowMessages AndAlso ThrowExceptions Then [Do].Msg("File not creatable" & ControlChars.CrLf & ControlChars.CrLf & ex.Message, MsgBoxStyle.Critical)
                End Try
                XML.Close()
                NewCreated = True
            End If
            If Not IsNothing(CryptInstance) Then
                mCrypt = CryptInstance
                Crypted = True
            End If
            IsFileMode = True
            ' Assigning mFileName resets the hash baseline whenever the path changes.
            mFileName = FileName
            If Not CreateFile Then
                BaseDoc = New XmlDocument
                If Crypted Then
                    ' A file that was just created holds plain XML, so it is loaded as is.
                    ' SaveToFile then rewrites it encrypted through mCrypt.
                    If NewCreated Then
                        BaseDoc.Load(FileName)
                        SaveToFile()
                    Else
                        Dim Stream As System.IO.FileStream = Nothing
                        ' The reader comes from the crypt object. Stream may be handed back
                        ' through the call and is closed here when set.
                        Using F As TextReader = CryptInstance.GetDecryptStream(FileName, Stream)
                            Try
                                BaseDoc.Load(F)
                                F.Close()
                            Catch ex As Exception
                                BaseDoc = Nothing
                                mLastEx = ex
                                BaseDoc = New XmlDocument
                            End Try
                            If Not Stream Is Nothing Then Stream.Close() : Stream.Dispose()
                        End Using
                    End If
                Else
                    BaseDoc.Load(FileName)
                    LoadFileInDoc = True
                End If
            End If
            RootNode = BaseDoc.DocumentElement
            ' For a loaded file the child boxes are built at once, unlike the lazy XMLRootInit
            ' path.
            InitBox(BaseDoc.DocumentElement)
            mFileDate = Me.File.LastTime
        Catch ex As Exception
            mLastEx = ex
            If ThrowExceptions Then Throw ex
            If ThrowMessages AndAlso ThrowExceptions Then [Do].Msg(ex)
            CreateNewDoc()
        End Try
    End Function
    ''' <summary>
    ''' Declares xmlns:Prefix=Uri on the document element; the element's own name and namespace stay
    ''' unchanged. Returns True on success. On an error it shows a message and returns False.
    ''' </summary>
    Public Function AddNameSpace(ByVal Prefix As String, ByVal Uri As String) As Boolean
        Try
            Dim NewA As XmlAttribute = Nothing
            NewA = XmlDocument.CreateAttribute("xmlns", Prefix, "http://www.w3.org/2000/xmlns/")
            NewA.InnerText = Uri
            XmlDocument.DocumentElement.Attributes.Append(NewA)
            Return True
        Catch ex As Exception
            [Do].Msg("DataBox.AddNameSpace", ex)
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the document element in namespace Uri with Prefix. The old root is removed from the
    ''' document, its attributes and children are moved onto the new element, the xmlns declaration
    ''' is added, and the new element becomes the document element. Because the box's own element is
    ''' removed from the document, this box's element must be the document element. XMLRootInit then
    ''' marks the children for lazy rebuilding.
    ''' </summary>
    Public Function SetNameSpace(ByVal Prefix As String, ByVal Uri As String) As Boolean
        Try
            Dim C As XmlNode = XMLNode
            XmlDocument.RemoveChild(C)
            Dim NewNode As XmlNode = XmlDocument.CreateElement(Prefix, C.Name, Uri)
            Dim T As XmlAttribute = Nothing
            Dim TL As New Generic.List(Of XmlAttribute)
            ' Attributes and children are first copied into lists, because moving a node takes it
            ' out of the collection being enumerated.
            For Each T In C.Attributes : TL.Add(T) : Next
            For Each T In TL : NewNode.Attributes.Append(T) : Next
            Dim CL As New Generic.List(Of XmlNode)
            For Each SubN As XmlNode In C.ChildNodes : CL.Add(SubN) : Next
            For Each SubN As XmlNode In CL : NewNode.AppendChild(SubN) : Next
            If Not NewNode.HasChildNodes Then NewNode.InnerText = C.InnerText
            T = XmlDocument.CreateAttribute("xmlns", Prefix, "http://www.w3.org/2000/xmlns/")
            T.InnerText = Uri
            NewNode.Attributes.Append(T)

            XmlDocument.AppendChild(NewNode)
            XMLRootInit = NewNode
            Return True
        Catch ex As Exception
            [Do].Msg("DataBox.SetNameSpace", ex)
        End Try
    End Function
    ''' <summary>
    ''' Attaches a crypt object for later saves. Nothing is ignored and leaves any earlier crypt
    ''' object in place. IsFileMode is not changed here.
    ''' </summary>
    Public Sub SetCrypter(ByVal CryptInstance As Object)
        SetCrypter(CryptInstance, FileName)
    End Sub
    Public Sub SetCrypter(ByVal CryptInstance As Object, ByVal FileName As String)
        If Not CryptInstance Is Nothing Then
            mCrypt = CryptInstance
            Crypted = True
            mFileName = FileName
        End If
    End Sub

    ''' <summary>
    ''' Switches the shared Licensed flag on for all instances; the Context argument is not read.
    ''' </summary>
    Public Shared Sub SetContext(ByVal Context As Object)
        Licensed = True
    End Sub

    ''' <summary>
    ''' Builds child boxes from the element children of DocElement and skips comments. A node counts
    ''' as a value, not a box, when it is itself text or CDATA, or has exactly one child that is
    ''' neither an element nor text. So &lt;a&gt;hi&lt;/a&gt; and &lt;a/&gt; both become boxes,
    ''' while &lt;a&gt;&lt;![CDATA[x]]&gt;&lt;/a&gt; does not. Each child box gets its element
    ''' through XMLRootInit and builds its own children lazily.
    ''' </summary>
    Private Sub InitBox(ByVal DocElement As XmlNode)
        Dim Node As XmlNode
        Dim Name As String
        ' Keeps SetBox in list-only mode, so Boxes.Add neither re-imports nor moves the nodes
        ' being read.
        Initializing = True
        For Each Node In DocElement.ChildNodes
            If Not TypeOf Node Is XmlComment Then
                Name = DataBox.Decode(Node.Name)

                Dim bAsValue As Boolean = False
                If Node.ChildNodes.Count = 0 Then
                    bAsValue = Node.NodeType = XmlNodeType.Text OrElse TypeOf Node Is XmlCDataSection
                ElseIf Node.ChildNodes.Count = 1 Then
                    bAsValue = Not Node.ChildNodes(0).NodeType = XmlNodeType.Element AndAlso Not Node.ChildNodes(0).NodeType = XmlNodeType.Text
                End If

                If Not bAsValue Then
                    Dim Box As New DataBox(Name, NewBoxEnum.None)
                    Box.Parent = Me
                    Box.XMLRootInit = Node
                    Boxes.Add(Box)
                End If
            End If
        Next
        Initializing = False
    End Sub
    Private Function CheckIfInitialized() As DataBox
        ' Lazy step: the children are built from the element only when a box is first reached
        ' through GetBox, Item or enumeration.
        If NeedInitBox Then InitBox(RootNode) : NeedInitBox = False
        Return Me
    End Function
    ''' <summary>
    ''' Replaces this box's document with one that holds only an empty root element named by the
    ''' encoded Name; e.g. "My Box" gives &lt;My_x0020_Box&gt;&lt;/My_x0020_Box&gt;. Existing
    ''' children are not carried over.
    ''' </summary>
    Private Sub CreateNewDoc()
        Dim Data As String = DataBox.Encode(Name)
        Dim Doc As New System.Text.StringBuilder
        Doc.Append("<")
        Doc.Append(Data)
        Doc.Append("></")
        Doc.Append(Data)
        Doc.Append(">")
        BaseDoc = New XmlDocument
        BaseDoc.LoadXml(Doc.ToString)
        RootNode = BaseDoc.DocumentElement
    End Sub

    ''' <summary>
    ''' Setting Name renames the XML element through Rename, which throws if a sibling box already
    ''' has that name.
    ''' </summary>
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            Dim OldName As String = mName
            mName = Rename(OldName, Value)
        End Set
    End Property
    ''' <summary>
    ''' Sets the name without touching the XML, cleaned by CleanName, and ends the Initializing
    ''' phase.
    ''' </summary>
    Private Property BoxName() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = CleanName(Value)
            Initializing = False
        End Set
    End Property
    ''' <summary>
    ''' Nothing or an empty string becomes "NewBox", and each colon becomes an underscore, e.g.
    ''' "ns:item" gives "ns_item". A box name therefore never carries a namespace prefix.
    ''' </summary>
    Private Function CleanName(ByVal Value As String) As String
        If Value Is Nothing Then Value = String.Empty
        If Value.Equals(String.Empty) Then Value = "NewBox"
        If Value.IndexOf(":") >= 0 Then Value = Value.Replace(":", "_")
        Return Value
    End Function
    ''' <summary>
    ''' Nothing is ignored by the setter; code that detaches a box clears mParent directly.
    ''' </summary>
    Public Property Parent() As DataBox
        Get
            Return mParent
        End Get
        Set(ByVal Value As DataBox)
            If TypeOf Value Is DataBox Then
                mParent = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' True when there are no child boxes, no attributes and only whitespace text; CleanEmptyBoxes
    ''' removes boxes in this state.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return Boxes.Count = 0 AndAlso Count = 0 AndAlso Text.Trim = String.Empty
        End Get
    End Property
    ''' <summary>
    ''' Default property: Me("x") tells whether a child box named x exists without creating it.
    ''' Box("x"), by contrast, creates a missing box.
    ''' </summary>
    Default Public ReadOnly Property ContainsBox(ByVal Name As String) As Boolean
        Get
            Return Boxes.GetItemIndex(Name) >= 0
        End Get
    End Property
    ''' <summary>
    ''' Joins the names from the root down with slashes; e.g. root Cfg, child Ui and this box Grid
    ''' give "Cfg/Ui/Grid".
    ''' </summary>
    Public Function Path() As String
        Path = ""
        Dim Box As DataBox = Me.Parent
        Dim bx As DataBox
        Do Until Box Is Nothing
            bx = Box
            Box = Box.Parent
            Path = bx.Name & "/" & Path
        Loop
        Path = Path & Name
    End Function
    ''' <summary>
    ''' Draws new GUIDs until the first character is not a digit, so the result can serve as an XML
    ''' element name, which may not start with a digit.
    ''' </summary>
    Public Shared Function NewGuid() As String
        Dim nG As String = System.Guid.NewGuid.ToString
        Do While IsNumeric(nG.Substring(0, 1))
            nG = System.Guid.NewGuid.ToString
        Loop
        Return nG
    End Function

    ''' <summary>
    ''' Inner text of the element, which includes the text of every child box's element. Setting it
    ''' replaces all child nodes with a single text node, so the child box elements drop out of the
    ''' XML.
    ''' </summary>
    Public Property Text() As String
        Get
            If Not RootNode Is Nothing Then
                Return RootNode.InnerText
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal Value As String)
            RootNode.InnerText = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns all inner text, not only the CDATA. The setter updates the first CDATA
    ''' child, or appends a new one, and leaves the other children in place.
    ''' </summary>
    Public Property CData() As String
        Get
            Return RootNode.InnerText
        End Get
        Set(ByVal Value As String)
            If RootNode.HasChildNodes Then
                For Each N As XmlNode In RootNode.ChildNodes
                    If TypeOf N Is XmlCDataSection Then
                        N.InnerText = Value
                        Exit Property
                    End If
                Next
            End If
            Dim NewNode As XmlCDataSection = BaseDoc.CreateCDataSection(Value)
            RootNode.AppendChild(NewNode)

        End Set
    End Property
    ''' <summary>
    ''' Core field accessor. A non-empty Name addresses the attribute under its XmlConvert-encoded
    ''' name, e.g. "first name" becomes "first_x0020_name". An empty Name addresses the element's
    ''' inner text. A missing attribute reads as "".
    ''' </summary>
    Public Property Value(ByVal Name As String) As String
        Get
            Dim Val As String = ""
            If Name > "" Then
                Name = DataBox.Encode(Name)
                If Not IsNothing(RootNode.Attributes.GetNamedItem(Name)) Then
                    Val = RootNode.Attributes.ItemOf(Name).Value
                End If
            Else
                Val = RootNode.InnerText
            End If
            Return Val
        End Get
        Set(ByVal Value As String)
            ' Writing "" removes the attribute rather than storing it empty, so an empty field and
            ' an absent one look the same. The typed setters below rely on this to clear fields.
            If Name > "" Then
                Name = DataBox.Encode(Name)
                If Value = "" Then 'Only and finally on empty Value
                    If Not IsNothing(RootNode.Attributes.GetNamedItem(Name)) Then _
                  RootNode.Attributes.RemoveNamedItem(Name)
                Else
                    CType(RootNode, XmlElement).SetAttribute(Name, Value)
                End If
            Else
                CType(RootNode, XmlElement).InnerText = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Falls back to DefaultVal for both a missing and an empty field.
    ''' </summary>
    Public ReadOnly Property Value(ByVal Name As String, ByVal DefaultVal As String) As String
        Get
            Dim v As String = Value(Name)
            If v = "" Then v = DefaultVal
            Return v
        End Get
    End Property
    <System.Obsolete("Use the field name instead")> _
    Public Property Value(ByVal Index As Integer) As String
        Get
            If Index >= 0 And Index < RootNode.Attributes.Count Then
                Return RootNode.Attributes(Index).Value
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As String)
            RootNode.Attributes(Index).Value = Value
        End Set
    End Property
    <System.Obsolete("Use the field name instead")> _
    Private ReadOnly Property ValueName(ByVal Index As Integer) As String
        Get
            If Index >= 0 And Index < RootNode.Attributes.Count Then
                Return RootNode.Attributes(Index).Name
            Else
                Return Nothing
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns a snapshot of one field: changing the returned object does not write back. Assign
    ''' Field(Name) to store a change.
    ''' </summary>
    Public Property Field(ByVal Name As String) As DataBoxField
        Get
            GetNameOf(Name)
            Return New DataBoxField(Name) With {.Value = Value(Name)}
        End Get
        Set(ByVal Value As DataBoxField)
            Me.Value(Name) = Value.Value
        End Set
    End Property
    <System.Obsolete("Use the field name instead")> _
    Public Property Field(ByVal Index As Integer) As DataBoxField
        Get
            If Index >= 0 And Index < Count Then
                Dim F As New DataBoxField
                F.Name = ValueName(Index)
                F.Value = Value(F.Name)
                Return F
            Else
                Throw New Exception("Index out of range")
            End If
        End Get
        Set(ByVal Value As DataBoxField)
            If Index >= 0 And Index < RootNode.Attributes.Count Then
                Dim OldA As XmlAttribute = RootNode.Attributes(Index)
                If Value.Name > "" Then
                    CType(RootNode, XmlElement).SetAttribute(Value.Name, Value.Value)
                    Dim NewA As XmlAttribute = RootNode.Attributes(Value.Name)
                    If Not NewA Is OldA Then
                        RootNode.Attributes.InsertBefore(NewA, OldA)
                        RootNode.Attributes.Remove(OldA)
                    End If
                Else
                    RootNode.Attributes.Remove(OldA)
                End If
            Else
                Throw New Exception("Index out of range")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the named child box and creates and attaches one when it is missing; e.g.
    ''' reading Box("Ui") on an empty box adds a Ui element. Setting Nothing removes an existing
    ''' box. Setting a box goes through SetBox, which imports it and replaces a same-named sibling.
    ''' </summary>
    Public Property Box(ByVal Name As String) As DataBox
        Get
            Name = CleanName(Name)
            Return Boxes.GetBox(Name)
        End Get
        Set(ByVal Value As DataBox)
            Name = CleanName(Name)
            If Not Value Is Nothing Then
                Boxes(Name) = Value
            Else
                If Me(Name) Then Boxes.Remove(Name)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Outline of the names only, indented three spaces per level. E.g. box A with field x and
    ''' child B gives the lines "Begin A", "   Value x", "   Begin B", "   End B" and "End A", each
    ''' ending in CrLf. Field values are left out.
    ''' </summary>
    Public Overloads Function ToString() As String
        Dim T As String = ""
        Return ToString(Me, T, 0)
    End Function
    ''' <summary>
    ''' t is passed ByRef and accumulates across the recursion; the return value is that same
    ''' string.
    ''' </summary>
    Private Overloads Function ToString(ByVal Box As DataBox, ByRef t As String, ByVal Indent As Short) As String
        t = t & Space(Indent * 3) & "Begin " & Box.Name & ControlChars.CrLf
        For vIx As Short = 0 To Box.Count - 1
            t = t & Space((Indent + 1) * 3) & "Value " & Box.ValueName(vIx) & ControlChars.CrLf
        Next
        For Each b As DataBox In Box.Boxes
            ToString(b, t, Indent + 1)
        Next
        t = t & Space(Indent * 3) & "End " & Box.Name & ControlChars.CrLf
        Return t
    End Function
    ''' <summary>
    ''' Position of the attribute with the matching raw name. Under Option Compare Text the =
    ''' comparison ignores case. FieldName is not XML-encoded first, unlike in Value.
    ''' </summary>
    Private Function GetItemIndex(ByVal FieldName As String) As Integer
        Dim Ix As Integer
        Dim A As XmlAttribute
        GetNameOf(Name)
        For Each A In RootNode.Attributes
            If A.Name = FieldName Then
                Return Ix
            End If
            Ix += 1
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Removes the child boxes, then every attribute and child node of the element.
    ''' </summary>
    Private Sub ClearMe()
        Boxes.Clear()
        RootNode.RemoveAll()
    End Sub
    ''' <summary>
    ''' Removes the attributes only; child boxes and text stay.
    ''' </summary>
    Public Sub ClearFields()
        RootNode.Attributes.RemoveAll()
    End Sub
    Public Sub ClearBoxes()
        Boxes.Clear()
    End Sub
    ''' <summary>
    ''' Stores through Value, so a field with an empty value removes any attribute of that name
    ''' instead of adding one.
    ''' </summary>
    Public Sub Add(ByVal Field As DataBoxField) Implements System.Collections.Generic.ICollection(Of DataBoxField).Add
        Value(Field.Name) = Field.Value
    End Sub
    ''' <summary>
    ''' Goes through SetBox: a box from another document is imported, and a same-named child is
    ''' replaced unless AllowMeAsDoubleNode is set. Returns the list index.
    ''' </summary>
    Public Function Add(ByVal Box As DataBox) As Integer
        Return Boxes.Add(Box)
    End Function
    Public Sub Insert(ByVal Index As Integer, ByVal Box As DataBox)
        Boxes.InsertBox(Index, Box)
    End Sub
    <System.Obsolete()> _
    Public Function Clone() As DataBox
        Return Clone(Name)
    End Function
    ''' <summary>
    ''' Deep copy through BinaryFormatter. NonSerialized fields, including the document and the
    ''' element, come back empty, so the copy needs the document that Clone gives it.
    ''' </summary>
    Private Function CloneSerial() As DataBox
        Dim MS As New MemoryStream
        Dim F As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        F.Serialize(MS, Me)
        MS.Position = 0
        Return F.Deserialize(MS)
    End Function

    <System.Obsolete()> _
    Public Function Clone(ByVal Name As String) As DataBox
        Dim Nw As DataBox = CloneSerial()
        Nw.CreateNewDoc()
        Nw.Clear()
        Nw.BaseDoc.LoadXml(RootNode.OuterXml)
        Nw.RootNode = Nw.BaseDoc.DocumentElement
        Nw.InitBox(Nw.RootNode)
        Nw.Rename(Me.mName, Name)
        Return Nw
    End Function

    ''' <summary>
    ''' When the new name differs only in letter case, it is returned without touching the XML; e.g.
    ''' renaming "grid" to "Grid" changes only the stored name. Otherwise it throws if the parent
    ''' already has a box of that name (unless AllowMeAsDoubleNode is set), and then replaces the
    ''' element.
    ''' </summary>
    Private Function Rename(ByVal OldName As String, ByVal NewName As String) As String
        NewName = GetNameOf(NewName)
        If NewName.ToLower.Equals(OldName.ToLower) Then Return NewName
        If Not Me.Parent Is Nothing AndAlso Me.Parent.Boxes.Exists(NewName) AndAlso Not AllowMeAsDoubleNode Then
            Throw New Exception("There exists already an element with the specified name")
        End If
        BoxName = NewName
        RootNode = Rename(RootNode, NewName)
        Return Decode(RootNode.Name)
    End Function
    ''' <summary>
    ''' A DOM element cannot be renamed, so a new element is created and the children and attributes
    ''' are moved over one at a time. Each move shrinks the old collection, which ends the loops.
    ''' The new element then takes the old one's place, so e must have a parent node or document.
    ''' </summary>
    Private Function Rename(ByVal e As XmlElement, ByVal NewName As String) As XmlElement
        Dim n As XmlElement = e.OwnerDocument.CreateElement(Encode(NewName))
        While e.HasChildNodes
            n.AppendChild(e.FirstChild)
        End While
        Dim a As XmlAttributeCollection = e.Attributes
        While a.Count > 0
            n.Attributes.Append(a(0))
        End While
        e.ParentNode.ReplaceChild(n, e)
        mName = Decode(n.Name)
        Return n
    End Function
    ''' <summary>
    ''' Moves the second attribute directly in front of the first; both attributes must exist. With
    ''' attributes a, b, c, Swap("a", "c") gives c, a, b. The equality test ignores case.
    ''' </summary>
    Public Sub Swap(ByVal ValueName1 As String, ByVal ValueName2 As String)
        ValueName1 = GetNameOf(ValueName1)
        ValueName2 = GetNameOf(ValueName2)
        If ValueName1 = ValueName2 Then Exit Sub
        Dim V1 As XmlAttribute = RootNode.Attributes(ValueName1)
        Dim V2 As XmlAttribute = RootNode.Attributes(ValueName2)
        If Not IsNothing(V1) AndAlso Not IsNothing(V2) Then
            RootNode.Attributes.InsertBefore(V2, V1)
        End If
    End Sub
    Public Sub Swap(ByVal Box1 As DataBox, ByVal Box2 As DataBox)
        Boxes.Swap(Box1, Box2)
    End Sub
    Public Sub Swap(ByVal Item1 As DataBoxField, ByVal Item2 As DataBoxField)
        Swap(Item1.Name, Item2.Name)
    End Sub
    ''' <summary>
    ''' Puts NewBox in OldBox's place. OldBox is first renamed with a tick-count suffix: otherwise
    ''' adding a NewBox with the same name would make SetBox replace OldBox by name instead of
    ''' appending. NewBox is then moved in front of OldBox, and OldBox is removed. Throws if NewBox
    ''' is already a child or if OldBox is not one.
    ''' </summary>
    Public Sub Replace(ByVal NewBox As DataBox, ByVal OldBox As DataBox)
        If Boxes.Contains(NewBox) Then Throw New Exception("The DataBox does already contain the new DataBox")
        If Not Boxes.Contains(OldBox) Then Throw New Exception("The DataBox does not contain the old DataBox")
        OldBox.Name = OldBox.Name & Now.Ticks.ToString
        Dim Ix As Integer = Boxes.IndexOf(OldBox)
        Boxes.Add(NewBox)
        Boxes.Swap(NewBox, OldBox)
        Boxes.Remove(OldBox)
    End Sub

    ''' <summary>
    ''' Walks the element children recursively and points each existing child box of the same name
    ''' at its element. This rebinds boxes after their parent's element has been replaced by a copy.
    ''' </summary>
    Private Sub SetNewBaseDocRefs(ByVal Box As DataBox)
        For Each Item As Object In Box.XMLNode.ChildNodes
            If TypeOf Item Is XmlElement AndAlso Box.Boxes.Exists(Item.Name) Then
                Dim B As DataBox = Box.Box(Item.Name)
                B.RootNode = Item
                SetNewBaseDocRefs(B)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Parses an XML string into a new standalone box.
    ''' </summary>
    Public Shared Function GetBox(ByVal XML As String) As DataBox
        Dim d As New DataBox("NewBox")
        d.FromXml(XML)
        Return d
    End Function

    ''' <summary>
    ''' Binds the box to an existing element and defers building its children to CheckIfInitialized.
    ''' The name is the decoded element name.
    ''' </summary>
    Private WriteOnly Property XMLRootInit() As XmlElement
        Set(ByVal Value As XmlElement)
            NeedInitBox = True
            RootNode = Value
            BoxName = Decode(Value.Name)
        End Set
    End Property
    Private ReadOnly Property XMLRoot() As XmlElement
        Get
            Return CType(RootNode, XmlElement)
        End Get
    End Property


    Public ReadOnly Property XMLNode() As XmlElement
        Get
            Return CType(RootNode, XmlElement)
        End Get
    End Property
    ''' <summary>
    ''' Returns only this box's element, without a declaration. The overload that takes a crypt
    ''' object returns the whole document instead.
    ''' </summary>
    Public Function ToXml() As String
        Return RootNode.OuterXml
    End Function
    ''' <summary>
    ''' Saves the entire document, declaration included, into memory and returns the crypt object's
    ''' encrypted text of it.
    ''' </summary>
    Public Function ToXml(ByVal CryptInstance As Object) As String
        Dim m As New MemoryStream
        BaseDoc.Save(m)
        Return CryptInstance.EncryptFileContent(m)
    End Function
    ''' <summary>
    ''' Clears the current boxes and XML, drops the parent link and the change baselines, and parses
    ''' Value as a new document with its child boxes built at once. The name is the document
    ''' element's raw, still-encoded name. IsFileMode and the file name are kept, so a later
    ''' SaveToFile writes to the same file.
    ''' </summary>
    Public Sub FromXml(ByVal Value As String)
        Clear()
        mBaseDoc = Nothing
        RootNode = Nothing
        mName = ""
        mParent = Nothing
        mHash = 0
        mLength = Nothing
        mFileDate = Nothing
        AllowMeAsDoubleNode = Nothing

        BaseDoc = New XmlDocument
        BaseDoc.LoadXml(Value)
        RootNode = BaseDoc.DocumentElement
        mName = BaseDoc.DocumentElement.Name
        InitBox(RootNode)
    End Sub
    ''' <summary>
    ''' Attaches the crypt object, decrypts Value with it and then parses the result.
    ''' </summary>
    Public Sub FromXml(ByVal Value As String, ByVal CryptInstance As Object)
        Me.SetCrypter(CryptInstance, FileName)
        FromXml(CryptInstance.DecryptFileContent(Value))
    End Sub

    Public Function ToBag() As Bag
        Return ToBag("")
    End Function
    ''' <summary>
    ''' Flattens the box into a Bag. Each attribute becomes an entry under its raw name, and
    ''' FieldsCount holds their number. Each child box becomes a nested Bag whose key is its dotted
    ''' path, with BoxesCount holding the number of children; e.g. grandchild B under child A is
    ''' keyed "A.B" inside A's bag.
    ''' </summary>
    Private Function ToBag(ByVal ParentName As String) As Bag
        Dim B As New Bag
        Dim C As Integer = Count
        If C > 0 Then
            B.IntegerValue("FieldsCount") = C
            For i As Integer = 0 To C - 1
                Dim f As String = Field(i).Name
                B(f) = RootNode.Attributes(i).Value
            Next
        End If
        C = Boxes.Count
        If C > 0 Then
            B.IntegerValue("BoxesCount") = C
            For i As Integer = 0 To C - 1
                Dim Child As DataBox = Boxes.Item(i)
                Dim f As String = Child.Name
                If ParentName > "" Then f = ParentName & "." & f
                B.BagValue(f) = Child.ToBag(f)
            Next
        End If
        Return B
    End Function

    Public Function SaveToFile() As Boolean
        Return SaveToFile(False)
    End Function
    Public Function SaveToFile(ByVal LockFile As Boolean) As Boolean
        ' A box that is not in file mode saves through its nearest file-mode ancestor. With no
        ' such ancestor, it falls through and returns False.
        If Not IsFileMode Then
            Dim b As DataBox = Me
            Do
                If b.IsFileMode Then
                    Return b.SaveToFile
                Else
                    If Not b.Parent Is Nothing Then
                        ' A box whose element has been detached is re-added to its parent on the
                        ' way up, so its content is part of what gets saved.
                        If b.XMLNode.ParentNode Is Nothing Then
                            b.Parent.Add(b)
                        End If
                    End If
                    b = b.Parent
                End If
            Loop While Not b Is Nothing
        Else
            Dim pcon As Boolean
            Try
                Dim H As String = ""
                Dim New_Or_Changed As Boolean
                ' The length is compared first, and the hash only when the lengths are equal. E.g.
                ' with a 120-character text and an mLength of 120, an unchanged hash skips the
                ' write and still returns True.
                Dim B_Length As Long = BaseDoc.DocumentElement.OuterXml.Length
                If B_Length = mLength Then
                    H = BaseDoc.DocumentElement.OuterXml.GetHashCode
                    New_Or_Changed = Not H = mHash
                Else
                    New_Or_Changed = True
                End If

                If New_Or_Changed Then
                    ' While this process holds the concurrency lock, its own LockWrite handle
                    ' would block the write. The lock is therefore released for the save and taken
                    ' again afterwards, on failure too.
                    pcon = mIsProtectForConcurrency
                    If IsProtectionEnabled Then
                        If mIsProtectForConcurrency Then
                            IsProtectForConcurrency = False
                        Else
                            If IsWriteProtected Then Throw New Exception("The file is write protected by user " & GetProtectionUser)
                        End If
                    End If
                    ' With a crypt object, the document is serialized to memory and encrypted into
                    ' mFileName; otherwise it is saved as plain XML.
                    If Crypted And Not IsNothing(mCrypt) Then
                        Dim m As New MemoryStream
                        BaseDoc.Save(m)
                        mCrypt.Encrypt(mFileName, m)
                    Else
                        BaseDoc.Save(mFileName)
                    End If
                    ' H is still empty when the lengths differed, so the hash is computed now.
                    ' Both baselines then match the saved text.
                    If H = "" Then H = BaseDoc.DocumentElement.OuterXml.GetHashCode
                    mHash = H
                    mLength = B_Length
                    mFileDate = Me.File.LastTime
                    If pcon Then IsProtectForConcurrency = True
                    Return True
                Else
                    Return True
                End If
            Catch ex As Exception
                mLastEx = ex
                If pcon Then IsProtectForConcurrency = True
                ' A read-only file gets one retry: the read-only flag is cleared and the save is
                ' repeated.
                If Not IsRepeateSave AndAlso Not Me.File Is Nothing AndAlso Me.File.IsReadOnly Then
                    Me.File.IsReadOnly = False
                    IsRepeateSave = True
                    If SaveToFile() Then Return True
                End If
                If ThrowMessages AndAlso ThrowExceptions Then [Do].Msg(ex)
            End Try
        End If
    End Function
    ''' <summary>
    ''' Set on the first read-only retry and never reset, so that retry happens at most once per
    ''' instance.
    ''' </summary>
    Dim IsRepeateSave As Boolean
    Private mLastEx As Exception
    Public ReadOnly Property LastEx() As Exception
        Get
            Return mLastEx
        End Get
    End Property
    Public ReadOnly Property LastErr() As String
        Get
            If Not mLastEx Is Nothing Then Return mLastEx.Message Else Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' A change of path clears the hash and length baselines, so the next save writes the file even
    ''' if the content is unchanged.
    ''' </summary>
    Private Property mFileName() As String
        Get
            Return mmFileName
        End Get
        Set(ByVal Value As String)
            If Not mmFileName = Value Then
                mHash = ""
                mLength = 0
            End If
            mmFileName = Value
        End Set
    End Property
    Private mmFileName As String
    ''' <summary>
    ''' Returns the path of the nearest box in file mode that has a non-empty name, walking up from
    ''' this box. Failing that, it returns the root's mFileName, which may be Nothing. The setter
    ''' switches file mode on for a non-empty value.
    ''' </summary>
    Public Property FileName() As String
        Get
            Dim Box As DataBox = Me
            Do Until Box Is Nothing
                If Box.IsFileMode AndAlso Not Box.mFileName = "" Then
                    Return Box.mFileName
                Else
                    If Box.Parent Is Nothing Then Exit Do Else Box = Box.Parent
                End If
            Loop
            Return Box.mFileName
        End Get
        Set(ByVal Value As String)
            mFileName = Value
            IsFileMode = Value > ""
        End Set
    End Property
    ''' <summary>
    ''' Builds a new File object on each call, and returns Nothing when there is no file name.
    ''' </summary>
    Public Property File() As File
        Get
            If FileName > "" Then Return New File(FileName) Else Return Nothing
        End Get
        Set(ByVal Value As File)
            FileName = Value.LongName
        End Set
    End Property
    ''' <summary>
    ''' Without file mode, the nearest file-mode ancestor saves to FileName. If the walk reaches a
    ''' root that is not in file mode, that root switches to file mode with this name.
    ''' </summary>
    Public Function SaveToFile(ByVal FileName As String) As Boolean
        If Not IsFileMode Then
            Dim b As DataBox = Me
            Do
                If b.IsFileMode Then
                    Return b.SaveToFile(FileName)
                    Exit Do
                Else
                    If b.Parent Is Nothing Then
                        b.IsFileMode = True
                        b.mFileName = FileName
                        Return b.SaveToFile()
                    Else
                        b = b.Parent
                    End If
                End If
            Loop
        Else
            mFileName = FileName
            Return SaveToFile()
        End If
    End Function

    ''' <summary>
    ''' Compares the recorded timestamp with the file's current time. A box with no file-mode
    ''' ancestor reports True.
    ''' </summary>
    Public ReadOnly Property IsFileChanged() As Boolean
        Get
            If Not IsFileMode Then
                If Not Parent Is Nothing Then
                    Return Parent.IsFileChanged
                Else
                    Return True
                End If
            Else
                Return Not mFileDate.Equals(File.LastTime)
            End If
        End Get
    End Property

    Private mIsProtectionEnabled As Boolean
    ''' <summary>
    ''' Protection state lives on one box: the nearest file-mode ancestor, or the root. A box in
    ''' file mode, or one without a parent, is its own main box.
    ''' </summary>
    Private Function GetMainProtectionBox() As DataBox
        If Not IsFileMode AndAlso Not Parent Is Nothing Then
            Dim Box As DataBox = Parent
            Do Until Box Is Nothing
                If Box.IsFileMode OrElse Box.Parent Is Nothing Then
                    Return Box
                Else
                    Box = Box.Parent
                End If
            Loop
        End If
        Return Me
    End Function
    ''' <summary>
    ''' Reads and writes go to the main protection box, so every box of one file shares a single
    ''' setting.
    ''' </summary>
    Public Property IsProtectionEnabled() As Boolean
        Get
            Dim mb As DataBox = GetMainProtectionBox()
            If Not mb Is Me Then
                Return mb.IsProtectionEnabled
            Else
                Return mIsProtectionEnabled
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' When the application arguments contain "$exBWP", protection handling is switched
            ' off: this setter does nothing, IsWriteProtected reads False and the concurrency
            ' setter exits.
            If Not Application.Args.ContainsTerm("$exBWP") Then
                Try
                    Dim mb As DataBox = GetMainProtectionBox()
                    If Not mb Is Me Then
                        mb.IsProtectionEnabled = Value
                    Else
                        mIsProtectionEnabled = Value
                        If Value AndAlso Not mIsProtectForConcurrency Then
                            'have to be done as a check if he not stored lastime
                            Dim s As String = ProtectionUser
                            ' A lock file left by this user and session is recognized. E.g. for
                            ' the text "User (3) Id: S1", Val of "3) Id: S1" gives file number 3,
                            ' and the lock is marked as held.
                            If s.StartsWith(Application.UserName & " (") AndAlso s.IndexOf(Application.SessionId) > 0 Then
                                Dim i As Integer = s.IndexOf(" (")
                                ProtioctionFileNum = Val(s.Substring(i + 2))
                                mIsProtectForConcurrency = True
                                IsProtectForConcurrency = True
                            End If
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
        End Set
    End Property

    Private mIsWriteProtected As Boolean
    ''' <summary>
    ''' Probes write access by opening the file for append. If the open fails, the file counts as
    ''' held by someone else. While this process holds the concurrency lock, the result is False.
    ''' Errors in the probe also give False.
    ''' </summary>
    Public ReadOnly Property IsWriteProtected() As Boolean
        Get
            If Application.Args.ContainsTerm("$exBWP") Then Return False
            Try
                If IsProtectForConcurrency Then Return False
                If mIsWriteProtected Then Return True
                Dim mb As DataBox = GetMainProtectionBox()
                If Not mb Is Me Then
                    Return mb.IsWriteProtected
                Else
                    If IsProtectionEnabled AndAlso Not File Is Nothing AndAlso File.Exists Then
                        Dim Fr As Integer = FreeFile()
                        Try
                            FileOpen(Fr, File.LongName, OpenMode.Append, OpenAccess.Write)
                        Catch ex As Exception
                            If Application.Args.ContainsTerm("$DWPM") Then [Do].Msg("WriteProtection", ex)
                            CloseF(Fr)
                            Return True
                        End Try
                        CloseF(Fr)
                    End If
                End If
            Catch ex As Exception
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Closes a VB file number and ignores errors, since the open may have failed before a handle
    ''' existed.
    ''' </summary>
    Private Sub CloseF(ByVal f As Integer)
        Try
            FileClose(f)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' VB file number of the handle that holds the write lock while concurrency protection is on,
    ''' and 0 when none is open. LockInfo also writes it into the lock file.
    ''' </summary>
    Private mIsProtectForConcurrency As Boolean
    Private ProtioctionFileNum As Integer
    ''' <summary>
    ''' Turning it on opens the file with LockWrite and keeps the handle open, then writes the lock
    ''' file. Turning it off deletes the lock file and closes the handle. Calls are forwarded to the
    ''' main protection box.
    ''' </summary>
    Public Property IsProtectForConcurrency() As Boolean
        Get
            Dim mb As DataBox = GetMainProtectionBox()
            If Not mb Is Me Then
                Return mb.IsProtectForConcurrency
            Else
                Return mIsProtectForConcurrency
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Application.Args.ContainsTerm("$exBWP") Then Exit Property
            If Not IsProtectForConcurrency = Value Then
                Dim mb As DataBox = GetMainProtectionBox()
                If Not mb Is Me Then
                    mb.IsProtectForConcurrency = Value
                    Exit Property
                End If
                Try
                    ' Refuses to take the lock while another user's write protection is detected.
                    If Value AndAlso Not mIsProtectForConcurrency AndAlso IsWriteProtected Then Throw New Exception("The file is already write protected by user " & GetProtectionUser)
                    mIsProtectForConcurrency = Value
                    If mIsProtectForConcurrency Then
                        If Not File Is Nothing AndAlso File.Exists Then
                            ProtioctionFileNum = FreeFile()
                            Try
                                ' The handle stays open with LockWrite, so other writers are
                                ' refused until the lock is released.
                                FileOpen(ProtioctionFileNum, File.LongName, OpenMode.Append, OpenAccess.Write, OpenShare.LockWrite)
                                ProtectionUser = Application.UserName
                            Catch ex As Exception
                                [Do].Msg("DataBox.Protection.On", ex)
                            End Try
                        End If
                    Else

                        If ProtioctionFileNum > 0 Then
                            Try
                                ProtectionUser = String.Empty
                                FileClose(ProtioctionFileNum)
                                ProtioctionFileNum = 0
                            Catch ex As Exception
                                [Do].Msg("DataBox.Protection.Off", ex)
                            End Try
                        End If
                    End If
                Catch ex As Exception
                    mLastEx = ex
                    If ThrowMessages AndAlso ThrowExceptions Then [Do].Msg(ex)
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the user part of the lock text before " ("; e.g. "User (3) Id: S1" gives "User".
    ''' Text without " (", or text that starts with it, gives "".
    ''' </summary>
    Public Function GetProtectionUser() As String
        Dim s As String = ProtectionUser
        Dim i As Integer = s.IndexOf(" (")
        If i > 0 Then
            Return s.Substring(0, i)
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' While this process holds the lock, the text is built from its own LockInfo; otherwise it is
    ''' read from the lock file. The setter deletes the lock file for an empty value and writes it
    ''' otherwise.
    ''' </summary>
    Private Property ProtectionUser() As String
        Get
            Dim S As String = String.Empty
            If IsProtectForConcurrency Then
                S = LockInfo()
            ElseIf Not File Is Nothing Then
                Dim lf As File = GetLockFile()
                S = lf.Content
                lf.Dispose()
            End If
            Return S
        End Get
        Set(ByVal Value As String)
            Dim lf As File = GetLockFile()
            If Value = String.Empty Then
                lf.Delete()
            Else
                ' The file always receives this process's LockInfo; the assigned value only
                ' decides between writing and deleting.
                lf.Content = LockInfo()
            End If
            lf.Dispose()
        End Set
    End Property
    ''' <summary>
    ''' Lock text in the form "User (3) Id: S1": the user name, the locking file number in
    ''' parentheses, then the session id.
    ''' </summary>
    Private Function LockInfo() As String
        Return Application.UserName & " (" & ProtioctionFileNum & ") Id: " & Application.SessionId
    End Function
    ''' <summary>
    ''' The lock file sits next to the data file under its short name plus ".lck".
    ''' </summary>
    Private Function GetLockFile() As File
        Dim SName As String = Me.File.ShortName & ".lck"
        Return Me.File.Dir.File(SName)
    End Function
    ''' <summary>
    ''' [To].Language picks the German, Italian or English wording.
    ''' </summary>
    Public Sub DoProtectedMessage()
        [Do].Msg([To].Language("Die Datei ist schreibgeschützt vom Anwender ", "Il file è protetto di scrittura dall'utente ", "The file is writeprotected by user ") & GetProtectionUser())
    End Sub
    ''' <summary>
    ''' Two passes: first the box tree is pruned, then the raw XML below this element. Errors are
    ''' swallowed.
    ''' </summary>
    Public Sub CleanEmptyBoxes()
        Try
            CleanEmptyBoxes(Me)
            If Not RootNode Is Nothing Then
                CleanEmptyBoxes2(RootNode)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Empty boxes are gathered first and removed after the loop, so Boxes is not changed while it
    ''' is being enumerated. Children are cleaned before the test, so a box that held only empty
    ''' boxes becomes empty itself and is removed too.
    ''' </summary>
    Private Sub CleanEmptyBoxes(ByVal Box As DataBox)
        Dim E As New DataBoxes
        For Each DB As DataBox In Box.Boxes
            If DB.HasBoxes Then DB.CleanEmptyBoxes()
            If DB.IsEmpty Then
                E.Add(DB)
            Else
                If DB.Name = String.Empty AndAlso DB.Parent Is Nothing Then E.Add(DB)
            End If
        Next
        For Each DB As DataBox In E
            Box.Remove(DB)
        Next
    End Sub
    ''' <summary>
    ''' Works bottom-up. For &lt;a&gt;&lt;b/&gt;&lt;/a&gt;, b is removed first; a then has no
    ''' children, no attributes and no text, so the parent's loop removes it as well.
    ''' </summary>
    Private Sub CleanEmptyBoxes2(ByVal OfNode As XmlNode)
        If OfNode.HasChildNodes Then
            Dim N As New Hashtable
            For Each gb As XmlNode In OfNode.ChildNodes
                Try
                    If gb.HasChildNodes Then CleanEmptyBoxes2(gb)
                    If Not gb.HasChildNodes Then
                        If gb.Attributes Is Nothing OrElse gb.Attributes.Count = 0 Then
                            If gb.InnerText = String.Empty Then N(N.Count) = gb
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
            For Each gb As XmlNode In N.Values
                OfNode.RemoveChild(gb)
            Next
        End If
    End Sub
    Public Sub SignIt()

    End Sub
    ''' <summary>
    ''' Writes a plain XML copy next to the encrypted file, with its extension set to Ext. It does
    ''' nothing for an unencrypted box.
    ''' </summary>
    Public Sub SaveUncrytedFile(Optional ByVal Ext As String = ".Xml")
        If Crypted Then 'NOt nessessary otherwise
            Dim fid As New FileId(mFileName)
            fid.Ext = Ext
            If IsNothing(BaseDoc) Then
                RootNode.OwnerDocument.Save(fid.Name)
            Else
                BaseDoc.Save(fid.Name)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Reading this property adds a declaration with version 1.0, encoding utf-8 and standalone yes
    ''' when the document has none, so it changes the document.
    ''' </summary>
    Public ReadOnly Property Declaration() As XmlDeclaration
        Get
            Dim D As XmlDeclaration = Nothing
            If Not BaseDoc Is Nothing Then
                Try
                    If Not TypeOf BaseDoc.FirstChild Is XmlDeclaration Then
                        D = BaseDoc.CreateXmlDeclaration("1.0", "utf-8", "yes")
                        If BaseDoc.ChildNodes.Count > 0 Then
                            BaseDoc.InsertBefore(D, BaseDoc.FirstChild)
                        Else
                            BaseDoc.AppendChild(D)
                        End If
                    Else
                        D = CType(BaseDoc.FirstChild, XmlDeclaration)
                    End If
                Catch ex As Exception
                    mLastEx = ex
                End Try
            End If
            Return D
        End Get
    End Property
    Public Enum Decodings
        Empty
        Utf8
        Utf16
    End Enum

    ''' <summary>
    ''' Decodings.Empty removes the encoding attribute. A False Standalone leaves that attribute
    ''' out.
    ''' </summary>
    Public Sub SetDeclaration(ByVal Decoding As Decodings, ByVal Standalone As Boolean)
        Dim Decl As XmlDeclaration = Declaration
        Select Case Decoding
            Case Decodings.Utf16 : Decl.Encoding = "utf-16"
            Case Decodings.Utf8 : Decl.Encoding = "utf-8"
            Case Decodings.Empty : Decl.Encoding = Nothing
        End Select
        If Standalone Then
            Decl.Standalone = "yes"
        Else
            Decl.Standalone = Nothing
        End If

    End Sub

    ''' <summary>
    ''' XmlConvert escaping makes any text a valid element or attribute name, e.g. "a b" becomes
    ''' "a_x0020_b". Decode reverses it.
    ''' </summary>
    Public Shared Function Encode(ByVal FieldName As String) As String
        Return XmlConvert.EncodeName(FieldName)

    End Function
    Private Function EncodeName(ByVal FieldName As String) As String
        Return XmlConvert.EncodeName(FieldName)

    End Function

    Public Shared Function Decode(ByVal FieldName As String) As String
        Return XmlConvert.DecodeName(FieldName)
    End Function
    ''' <summary>
    ''' Returns Nothing for an empty Name and Name otherwise; the ByRef argument itself is left as
    ''' it is.
    ''' </summary>
    Public Shared Function GetNameOf(ByRef Name As String) As String
        If Name = "" Then Return Nothing Else Return Name
    End Function

    ''' <summary>
    ''' Removes the child boxes, attributes and all child nodes. It also cancels any pending lazy
    ''' init, so the emptied element is not scanned again.
    ''' </summary>
    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of DataBoxField).Clear
        Boxes.Clear()
        RootNode.RemoveAll()
        NeedInitBox = False
    End Sub
    ''' <summary>
    ''' Field lookup by raw attribute name, ignoring case.
    ''' </summary>
    Public Function Contains(ByVal FieldName As String) As Boolean
        Return GetItemIndex(FieldName) >= 0
    End Function
    Public Function Contains(ByVal Field As DataBoxField) As Boolean Implements System.Collections.Generic.ICollection(Of DataBoxField).Contains
        Return GetItemIndex(Field.Name) >= 0
    End Function
    Public Function Contains(ByVal Box As DataBox) As Boolean
        Return Boxes.Contains(Box)
    End Function
    Public ReadOnly Property HasBoxes() As Boolean
        Get
            Return Boxes.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Copies the fields in attribute order, starting at arrayIndex.
    ''' </summary>
    Private Sub CopyTo(ByVal array() As DataBoxField, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of DataBoxField).CopyTo
        For Each F As DataBoxField In Me
            If arrayIndex >= array.Length Then ReDim Preserve array(arrayIndex)
            array(arrayIndex) = F
            arrayIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Number of attributes; 0 when the box has no element.
    ''' </summary>
    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of DataBoxField).Count
        Get
            If Not RootNode Is Nothing Then
                Return RootNode.Attributes.Count
            End If
        End Get
    End Property
    ''' <summary>
    ''' Counts all descendants, not only the direct children; e.g. A with children B and D, where B
    ''' holds C, gives 3.
    ''' </summary>
    Public Function CountBoxes() As Integer
        Dim Ccc As Integer = 0
        CountBoxes(Me, Ccc)
        Return Ccc
    End Function
    Private Sub CountBoxes(ByVal Box As DataBox, ByRef Ccc As Integer)
        For Each b As DataBox In Box.Boxes
            Ccc += 1
            If b.HasBoxes Then CountBoxes(b, Ccc)
        Next
    End Sub

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of DataBoxField).IsReadOnly
        Get
            Return RootNode.IsReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Clears the field through Value, which removes the attribute.
    ''' </summary>
    Public Sub Remove(ByVal FieldName As String)
        Value(FieldName) = ""
    End Sub

    Public Function Remove(ByVal Field As DataBoxField) As Boolean Implements System.Collections.Generic.ICollection(Of DataBoxField).Remove
        Value(Field.Name) = ""
    End Function

    Public Sub Remove(ByVal Box As DataBox)
        Boxes.Remove(Box)
    End Sub

    ''' <summary>
    ''' Enumerates snapshot objects holding each attribute's raw name and value. Changing them does
    ''' not write back, and changing the attributes during enumeration does not affect the list.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of DataBoxField) Implements System.Collections.Generic.IEnumerable(Of DataBoxField).GetEnumerator
        Dim L As New Generic.List(Of DataBoxField)
        For Each A As XmlAttribute In RootNode.Attributes
            L.Add(New DataBoxField(A.Name, A.Value))
        Next
        Return L.GetEnumerator
    End Function

    Private Function GetEnumeratorH() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    ''' <summary>
    ''' Drops the references to the document, element, parent and baselines; the XML itself is not
    ''' changed.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                mBaseDoc = Nothing
                RootNode = Nothing
                mFileName = Nothing
                FileExt = Nothing
                IsFileMode = Nothing
                mName = ""
                mParent = Nothing
                mHash = 0
                mLength = Nothing
                mFileDate = Nothing
                AllowMeAsDoubleNode = Nothing
                If Not mParent Is Nothing Then mParent.Dispose(disposing)
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' When True, the typed setters store zero, False and similar values as text such as "0"
    ''' instead of removing the attribute.
    ''' </summary>
    Public WriteEmptyVals As Boolean
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Private disposedValue As Boolean = False        ' Um Fehler bei mehrmaligen Aufrufen zu erkennen

#Region " Special Fields "
    ''' <summary>
    ''' Trims on write, and turns Nothing into "", which removes the field.
    ''' </summary>
    Public Property TextValue(ByVal Name As String) As String
        Get
            Return Value(Name)
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            Me.Value(Name) = value.Trim
        End Set
    End Property
    ''' <summary>
    ''' Uses a carriage return as the separator.
    ''' </summary>
    Public Property TextList(ByVal Name As String) As String()
        Get
            Return Me.TextList(Name, ControlChars.Cr)
        End Get
        Set(ByVal value() As String)
            Me.TextList(Name, ControlChars.Cr) = value
        End Set
    End Property
    ''' <summary>
    ''' Splits on the whole Separator string. An empty field gives an empty array, not one empty
    ''' item.
    ''' </summary>
    Public Property TextList(ByVal Name As String, ByVal Separator As String) As String()
        Get
            Dim tv As String = Me.Value(Name)
            If tv > "" Then
                Return tv.Split(New String() {Separator}, StringSplitOptions.None)
            Else
                Return New String() {}
            End If
        End Get
        Set(ByVal value() As String)
            If value Is Nothing Then Me.Value(Name) = String.Empty : Exit Property
            Dim S As New System.Text.StringBuilder
            For Each b As String In value
                S.Append(b).Append(vbNewLine)
            Next
            ' Every item ends with a line break. The breaks become separators, and the
            ' trailing separator is cut.
            If S.Length > 1 Then
                ' E.g. {"a", "b"} with separator ";" builds "a" CrLf "b" CrLf, then "a;b;", and
                ' finally "a;b". An empty array leaves S empty, so the field is cleared.
                S.Replace(vbNewLine, Separator)
                S.Remove(S.Length - Separator.Length, Separator.Length)
            End If
            Me.Value(Name) = S.ToString
        End Set
    End Property
    Public Property Strings(ByVal Name As String) As Text.StringCollection
        Get
            Return Me.Strings(Name, ControlChars.Cr)
        End Get
        Set(ByVal Value As Text.StringCollection)
            Me.Strings(Name, ControlChars.Cr) = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the collection through StringCollection.ToString with Separator; Nothing
    ''' clears the field.
    ''' </summary>
    Public Property Strings(ByVal Name As String, ByVal Separator As String) As Text.StringCollection
        Get
            Dim S As New Text.StringCollection
            Dim tv As String = Me.Value(Name)
            If tv > "" Then
                S.FromString(tv)
            End If
            Return S
        End Get
        Set(ByVal Value As Text.StringCollection)
            If Value Is Nothing Then Me.Value(Name) = String.Empty : Exit Property
            Me.Value(Name) = Value.ToString(Separator, True)
        End Set
    End Property
    ''' <summary>
    ''' A Nothing or empty collection clears the field instead of storing empty text.
    ''' </summary>
    Public Property StringCollection(ByVal Name As String) As Text.StringCollection
        Get
            Dim S As New Text.StringCollection
            S.FromString(Me.Value(Name))
            Return S
        End Get
        Set(ByVal Value As Text.StringCollection)
            If Value Is Nothing OrElse Value.Count = 0 Then Me.Value(Name) = String.Empty : Exit Property
            Me.Value(Name) = Value.ToString
        End Set
    End Property
    Public Property StringCollection(ByVal Name As String, ByVal Separator As String) As Text.StringCollection
        Get
            Dim S As New Text.StringCollection
            S.FromString(Me.Value(Name), Separator, True)
            Return S
        End Get
        Set(ByVal Value As Text.StringCollection)
            If Value Is Nothing OrElse Value.Count = 0 Then Me.Value(Name) = String.Empty : Exit Property
            Me.Value(Name) = Value.ToString(Separator, True)
        End Set
    End Property
    ''' <summary>
    ''' Stored as a child box named Name that holds sub-boxes Value0, Value1, … each with Name and
    ''' Text fields. The getter checks with Me(Name) first, so reading never creates the box. The
    ''' setter clears the box and rebuilds it; Nothing removes it.
    ''' </summary>
    Public Property TextValues(ByVal Name As String) As Text.TextValues
        Get
            Dim Vs As New Text.TextValues
            If Me(Name) Then
                For Each B As DataBox In [Box](Name).Boxes
                    Dim v As New Text.TextValue
                    v.Name = B.TextValue("Name")
                    v.Text = B.TextValue("Text")
                    Vs.Add(v)
                Next
            End If
            Return Vs
        End Get
        Set(ByVal Value As Text.TextValues)
            If Value Is Nothing Then
                If Me(Name) Then Boxes.Remove(Name)
            Else
                Dim LB As DataBox = [Box](Name)
                LB.Clear()
                Dim ix As Integer
                For Each V As Text.TextValue In Value
                    Dim B As DataBox = LB.Box("Value" & ix)
                    B.TextValue("Name") = V.Name
                    B.TextValue("Text") = V.Text
                    ix += 1
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Val reads the leading number, so "12abc" gives 12 and "" gives 0. Writing 0 removes the
    ''' field unless WriteEmptyVals is set.
    ''' </summary>
    Public Property IntegerValue(ByVal Name As String) As Integer
        Get
            Return Val(Me.Value(Name))
        End Get
        Set(ByVal Value As Integer)
            If Not Value = 0 OrElse WriteEmptyVals Then _
          Me.Value(Name) = Value.ToString Else Me.Value(Name) = String.Empty

        End Set
    End Property
    ''' <summary>
    ''' Non-numeric or empty text reads as 0.
    ''' </summary>
    Public Property LongValue(ByVal Name As String) As Long
        Get
            Dim V As String = Me.Value(Name)
            If IsNumeric(V) Then Return V
        End Get
        Set(ByVal Value As Long)
            If Not Value = 0 OrElse WriteEmptyVals Then _
          Me.Value(Name) = Value.ToString Else Me.Value(Name) = String.Empty
        End Set
    End Property
    ''' <summary>
    ''' Val always treats a period as the decimal separator, whatever the culture, so "1.5" reads as
    ''' 1.5. An empty field reads as 0.
    ''' </summary>
    Public Property DecimalValue(ByVal Name As String) As Decimal
        Get
            Dim S As String = Me.Value(Name)
            If Not S = "" Then Return Val(S) Else Return Nothing
        End Get
        Set(ByVal Value As Decimal)
            If Not Value = 0 OrElse WriteEmptyVals Then _
          Me.Value(Name) = [To].NumberField(Value) Else Me.Value(Name) = String.Empty
        End Set
    End Property
    ''' <summary>
    ''' Tells empty from zero: an empty field gives 0 with IsEmpty set, and a zero that is not empty
    ''' is stored as "0".
    ''' </summary>
    Public Property eDecimalValue(ByVal Name As String) As Numeric.eDecimalValue
        Get
            Dim S As String = Me.Value(Name)
            If Not S = "" Then Return New Numeric.eDecimalValue(Val(S), False) Else Return New Numeric.eDecimalValue(0, True)
        End Get
        Set(ByVal Value As Numeric.eDecimalValue)
            If Value Is Nothing Then Me.Value(Name) = String.Empty : Exit Property

            If Not Value.Value = 0 Then Me.Value(Name) = [To].NumberField(Value.Value) Else If Not Value.IsEmpty Then Me.Value(Name) = "0" Else Me.Value(Name) = String.Empty
        End Set
    End Property
    ''' <summary>
    ''' Numbers above 0 are True. So are the words yes, ja, si, wahr and vero in any case.
    ''' Everything else, including "", is False.
    ''' </summary>
    Public Property BooleanValue(ByVal Name As String) As Boolean
        Get
            Dim b As String = Me.Value(Name)
            If IsNumeric(b) Then
                Return Val(b) > 0
            Else
                Select Case b.ToLower
                    Case "yes", "ja", "si", "wahr", "vero" : Return True
                End Select
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Value OrElse WriteEmptyVals Then
                If Value Then Me.Value(Name) = "1" Else Me.Value(Name) = "0"
            Else
                Me.Value(Name) = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read through DecimalValue as an OLE Automation date number, where the whole part counts days
    ''' and the fraction is the time of day; e.g. a fraction of .5 is noon. Empty or 0 gives the
    ''' default Date. Written with Time.ToField.
    ''' </summary>
    Public Property DateValue(ByVal Name As String) As Date
        Get
            Dim d As Decimal = DecimalValue(Name)
            If Not d = 0 Then
                Return Date.FromOADate(CDbl(d))
            End If
        End Get
        Set(ByVal Value As Date)
            If Not Value = Nothing OrElse WriteEmptyVals Then _
          Me.Value(Name) = cc.NorlaRix.Text.Time.ToField(Value) Else Me.Value(Name) = String.Empty
        End Set
    End Property
    ''' <summary>
    ''' Day wrapper around DateValue.
    ''' </summary>
    Public Property DayValue(ByVal Name As String) As Time.Day
        Get
            Return New Time.Day(DateValue(Name))
        End Get
        Set(ByVal Value As Time.Day)
            If Not IsNothing(Value) OrElse WriteEmptyVals Then
                DateValue(Name) = Value.Value
            Else
                Me.Value(Name) = String.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as Bag text with Family, Size, Unit and Style entries. An empty bag or a missing
    ''' family gives Nothing.
    ''' </summary>
    Public Property FontValue(ByVal Name As String) As Font
        Get
            Dim b As Bag = BagValue(Name)
            Dim Family As String = b.TextValue("Family")
            If b.IsEmpty OrElse Family = "" Then Return Nothing
            Dim FF As New FontFamily(Family)
            Dim Size As Single = b.DecimalValue("Size")
            Dim Unit As GraphicsUnit = b.IntegerValue("Unit")
            Dim F As New Font(FF, Size, b.IntegerValue("Style"), Unit)
            Return F
        End Get
        Set(ByVal Value As Font)
            If Not IsNothing(Value) Then
                Dim b As New Bag
                b.TextValue("Family") = Value.FontFamily.Name
                b.DecimalValue("Size") = Value.Size
                b.IntegerValue("Unit") = Value.Unit
                b.IntegerValue("Style") = Value.Style
                Me.BagValue(Name) = b
            Else
                Me.Value(Name) = String.Empty
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored as the ToArgb integer. Since IntegerValue clears a 0, a color whose ARGB value is 0
    ''' reads back as Color.Empty unless WriteEmptyVals is set.
    ''' </summary>
    Public Property ColorValue(ByVal Name As String) As Color
        Get
            If Me.Value(Name) = "" Then Return Color.Empty
            Return Color.FromArgb(IntegerValue(Name))
        End Get
        Set(ByVal Value As Color)
            If Value.Equals(Color.Empty) Then
                TextValue(Name) = ""
            Else
                IntegerValue(Name) = Value.ToArgb
            End If
        End Set
    End Property
    ''' <summary>
    ''' Text that cannot be parsed, or an empty field, gives Guid.Empty; writing Guid.Empty clears
    ''' the field.
    ''' </summary>
    Public Property GuidValue(ByVal Name As String) As System.Guid
        Get
            Dim S As String = TextValue(Name)
            If S > "" Then
                Try
                    Return New System.Guid(S)
                Catch ex As Exception
                End Try
            End If
        End Get
        Set(ByVal Value As System.Guid)
            If Value = System.Guid.Empty Then
                Me.Value(Name) = ""
            Else
                TextValue(Name) = Value.ToString
            End If
        End Set
    End Property
    ''' <summary>
    ''' The image is stored as PNG bytes in the ByteValue text form.
    ''' </summary>
    Public Property ImageValue(ByVal Name As String) As Image
        Get
            If TextValue(Name) > "" Then
                Return New Bitmap(cc.NorlaRix.Text.Encoding.BytesToStream(ByteValue(Name)))
            End If
        End Get
        Set(ByVal Value As Image)
            If Value Is Nothing Then
                Me.Value(Name) = "" : Exit Property
            End If
            Dim m As New MemoryStream
            Value.Save(m, System.Drawing.Imaging.ImageFormat.Png)
            Dim b() As Byte = cc.NorlaRix.Text.Encoding.StreamToBytes(m)
            ByteValue(Name) = b
        End Set
    End Property

    ''' <summary>
    ''' The icon's saved bytes are kept in the ByteValue text form.
    ''' </summary>
    Public Property IconValue(ByVal Name As String) As Icon
        Get
            If TextValue(Name) > "" Then
                Dim m As MemoryStream = cc.NorlaRix.Text.Encoding.BytesToStream(ByteValue(Name))
                Return New Icon(m)
            End If
        End Get
        Set(ByVal Value As Icon)
            If Value Is Nothing Then Me.Value(Name) = "" : Exit Property
            Dim m As New MemoryStream
            Value.Save(m)
            Dim b() As Byte = cc.NorlaRix.Text.Encoding.StreamToBytes(m)
            ByteValue(Name) = b

        End Set
    End Property
    ''' <summary>
    ''' Bytes are kept as text made by Encoding.BytesToDigits and turned back by DigitsToBytes.
    ''' </summary>
    Public Property ByteValue(ByVal Name As String) As Byte()
        Get
            Return cc.NorlaRix.Text.Encoding.DigitsToBytes(TextValue(Name))
        End Get
        Set(ByVal Value As Byte())
            TextValue(Name) = cc.NorlaRix.Text.Encoding.BytesToDigits(Value)
        End Set
    End Property

    ''' <summary>
    ''' A Bag stored as its text form; reading always returns a Bag, which is empty when the field
    ''' is empty.
    ''' </summary>
    Public Property BagValue(ByVal Name As String) As Bag
        Get
            Return New Bag(TextValue(Name))
        End Get
        Set(ByVal Value As Bag)
            If Value Is Nothing Then Me.Value(Name) = "" : Exit Property
            TextValue(Name) = Value.ToString
        End Set
    End Property
    ''' <summary>
    ''' One Flag64 per field name, cached so that repeated reads return the same object bound to
    ''' this box and field.
    ''' </summary>
    Private mFlags As Hashtable
    Public Property BoolFlagsValue(ByVal Name As String) As Numeric.Flag64
        Get
            If mFlags Is Nothing Then mFlags = New Hashtable
            If mFlags(Name) Is Nothing Then mFlags(Name) = New Numeric.Flag64(Me, Name)
            Return mFlags(Name)
        End Get
        Set(ByVal Value As Numeric.Flag64)
            If Value Is Nothing Then Me.Value(Name) = "" : Exit Property
            If mFlags Is Nothing Then mFlags = New Hashtable
            Value.Box = Me
            Value.FieldName = Name
            mFlags(Name) = Value
            TextValue(Name) = CStr(Value.Digits(-1))
        End Set
    End Property
    ''' <summary>
    ''' The stored path is trimmed; an empty field gives Nothing.
    ''' </summary>
    Public Property DirValue(ByVal Name As String) As Dir
        Get
            Dim S As String = Me.Value(Name)
            If S > String.Empty Then Return New Dir(S.Trim)
            Return Nothing
        End Get
        Set(ByVal Value As Dir)
            If Not IsNothing(Value) OrElse WriteEmptyVals Then
                If Value Is Nothing Then Me.Value(Name) = "" : Exit Property
                Me.Value(Name) = Value.LongName
            Else
                Me.Value(Name) = String.Empty
            End If
        End Set
    End Property
    ''' <summary>
    ''' The stored path is trimmed; an empty field gives Nothing.
    ''' </summary>
    Public Property FileValue(ByVal Name As String) As File
        Get
            Dim S As String = Me.Value(Name)
            If S > String.Empty Then Return New File(S.Trim)
            Return Nothing
        End Get
        Set(ByVal Value As File)
            If Not IsNothing(Value) OrElse WriteEmptyVals Then
                If Value Is Nothing Then Me.Value(Name) = "" : Exit Property
                Me.Value(Name) = Value.LongName
            Else
                Me.Value(Name) = String.Empty
            End If
        End Set
    End Property
    ''' <summary>
    ''' Parses the stored name with Cln.Enum.From. An empty field or a failed parse gives the type's
    ''' default value.
    ''' </summary>
    Public Function EnumFromValue(Of Type)(ByVal Name As String) As Type

        Try
            Dim V As String = Me.Value(Name)
            If V > "" Then
                Return Cln.[Enum].From(Of Type)(V)
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' The value "empty", in any case, clears the field instead of storing that text.
    ''' </summary>
    Public WriteOnly Property EnumValue(ByVal Name As String) As String
        Set(ByVal Value As String)
            If Not Value.ToLower = "empty" Then
                Me.Value(Name) = Value
            Else
                Me.Value(Name) = ""
            End If
        End Set
    End Property
    ''' <summary>
    ''' Key used by the CryptedValue and SecureValue overloads that take no key.
    ''' </summary>
    Private Const CryptoKey As String = "CRYPTO_KEY_PLACEHOLDER"
    Public Property CryptedValue(ByVal Name As String) As String
        Get
            Return CryptedValue(Name, CryptoKey)
        End Get
        Set(ByVal Value As String)
            CryptedValue(Name, CryptoKey) = Value
        End Set
    End Property
    ''' <summary>
    ''' Encrypts on write and decrypts on read with Security.Crypt and CryptKey. Empty values are
    ''' not encrypted, so they clear the field.
    ''' </summary>
    Public Property CryptedValue(ByVal Name As String, ByVal CryptKey As String) As String
        Get
            Dim Cypd As String = Value(Name)
            If Cypd > "" Then Cypd = (New Security.Crypt(CryptKey)).DecryptString(Cypd)
            Return Cypd
        End Get
        Set(ByVal Value As String)
            If Not Value Is Nothing AndAlso Not Value = String.Empty Then
                Value = (New Security.Crypt(CryptKey)).EncryptString(Value)
            End If
            Me.Value(Name) = Value
        End Set
    End Property
    Public ReadOnly Property SecureValue(ByVal Name As String) As System.Security.SecureString
        Get
            Return SecureValue(Name, CryptoKey)
        End Get
    End Property
    ''' <summary>
    ''' Copies the decrypted characters into a new SecureString.
    ''' </summary>
    Public ReadOnly Property SecureValue(ByVal Name As String, ByVal CryptKey As String) As System.Security.SecureString
        Get
            Dim Cypd As New System.Security.SecureString
            Dim S As String = CryptedValue(Name, CryptKey)
            If S > "" Then
                For Each c As Char In S.ToCharArray
                    Cypd.AppendChar(c)
                Next
            End If
            Return Cypd
        End Get
    End Property
    ''' <summary>
    ''' Throws for a type that GetValueOf does not handle.
    ''' </summary>
    Public Function GetValueOf(ByVal DataType As System.Type, ByVal Name As String) As Object
        Dim IsSupported As Boolean
        GetValueOf = GetValueOf(DataType, Name, IsSupported)
        If Not IsSupported Then Throw New Exception("Type not supported in GetValueOf(Type)")
    End Function
    Public Function GetValueOf(ByVal DataType As System.Type, ByVal Name As String, ByRef IsSupported As Boolean) As Object
        Return GetValueOf(DataType, Name, String.Empty, IsSupported)
    End Function
    ''' <summary>
    ''' Dispatches on the exact type; Nothing is treated as String. An unsupported type sets
    ''' IsSupported to False and returns Nothing.
    ''' </summary>
    Private Function GetValueOf(ByVal DataType As System.Type, ByVal Name As String, ByVal Tag As String, ByRef IsSupported As Boolean) As Object
        IsSupported = True
        If DataType Is GetType(String) OrElse DataType Is Nothing Then Return TextValue(Name)
        If DataType Is GetType(Decimal) Then Return DecimalValue(Name)
        If DataType Is GetType(Integer) Then Return IntegerValue(Name)
        If DataType Is GetType(Long) Then Return LongValue(Name)
        If DataType Is GetType(Date) Then Return DateValue(Name)
        If DataType Is GetType(Boolean) Then Return BooleanValue(Name)
        If DataType Is GetType(String()) Then Return TextList(Name)
        If DataType Is GetType(Text.TextValues) Then Return TextValues(Name)
        If DataType Is GetType(Text.StringCollection) Then Return Strings(Name)
        If DataType Is GetType(Bag) Then Return BagValue(Name)
        If DataType Is GetType(Dir) Then Return DirValue(Name)
        If DataType Is GetType(File) Then Return FileValue(Name)
        If DataType Is GetType(Font) Then Return FontValue(Name)
        If DataType Is GetType(Color) Then Return ColorValue(Name)
        If DataType Is GetType(Guid) Then Return GuidValue(Name)
        IsSupported = False
    End Function
    Public Sub SetValueOf(ByVal DataType As System.Type, ByVal Name As String, ByVal Value As Object)
        Dim IsSupported As Boolean
        SetValueOf(DataType, Name, Value, IsSupported)
        If Not IsSupported Then Throw New Exception("Type not supported in SetValueOf(Type)")
    End Sub
    Public Sub SetValueOf(ByVal DataType As System.Type, ByVal Name As String, ByVal Value As Object, ByRef IsSupported As Boolean)
        SetValueOf(DataType, Name, String.Empty, Value, IsSupported)
    End Sub
    ''' <summary>
    ''' Same dispatch as GetValueOf. Value is converted late-bound to the property's type, so a
    ''' mismatched value fails at run time.
    ''' </summary>
    Private Sub SetValueOf(ByVal DataType As System.Type, ByVal Name As String, ByVal Tag As String, ByVal Value As Object, ByRef IsSupported As Boolean)
        IsSupported = True
        If DataType Is GetType(String) OrElse DataType Is Nothing Then TextValue(Name) = Value : Exit Sub
        If DataType Is GetType(Decimal) Then DecimalValue(Name) = Value : Exit Sub
        If DataType Is GetType(Integer) Then IntegerValue(Name) = Value : Exit Sub
        If DataType Is GetType(Long) Then LongValue(Name) = Value : Exit Sub
        If DataType Is GetType(Date) Then DateValue(Name) = Value : Exit Sub
        If DataType Is GetType(Boolean) Then BooleanValue(Name) = Value : Exit Sub
        If DataType Is GetType(String()) Then TextList(Name) = Value : Exit Sub
        If DataType Is GetType(Text.TextValues) Then TextValues(Name) = Value : Exit Sub
        If DataType Is GetType(Text.StringCollection) Then Strings(Name) = Value : Exit Sub
        If DataType Is GetType(Bag) Then BagValue(Name) = Value : Exit Sub
        If DataType Is GetType(Dir) Then DirValue(Name) = Value : Exit Sub
        If DataType Is GetType(File) Then FileValue(Name) = Value : Exit Sub
        If DataType Is GetType(Font) Then FontValue(Name) = Value : Exit Sub
        If DataType Is GetType(Color) Then ColorValue(Name) = Value : Exit Sub
        If DataType Is GetType(Guid) Then GuidValue(Name) = Value : Exit Sub
        IsSupported = False
    End Sub
#End Region

End Class
End Namespace
