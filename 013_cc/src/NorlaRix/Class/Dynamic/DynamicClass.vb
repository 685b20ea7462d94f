' Wraps classes that are loaded at run time from assembly files and stored as settings in data
' boxes. DynamicClass.FromBox reads one entry, rewrites the `<BinaryDirectory>` placeholder into a
' real path and raises BeforeLoadAssembly, where handlers may cancel. It then creates the instance
' through DynamicClassLoader only when the entry is selected or is the master class, and raises
' AfterLoadAssembly. ToBox writes the same fields back and puts the placeholder in again.
' DynamicClasses builds one DynamicClass per child box and passes each entry's load events on
' through a WithEvents field, so its own handlers can exclude entries. Option Compare Text makes
' the `=` and `>` string comparisons here case-insensitive.
Option Compare Text

Namespace NorlaRix.Class.Dynamic

''' <summary>
''' Dynamische Klasse.
''' </summary>
Public Class DynamicClass
    Implements IDynamicClass

    Public Shared DefaultText As String = [To].Language("Dynamische Erweiterung", "Estensione dinamica", "Dynamic Extention")
    Private mName As String
    Private mDescription As String
    Private mText As String
    Private mCompanyName As String
    Private mClass As Object
    ''' <summary>
    ''' Set by DynamicClasses from the Cancel flag of BeforeLoadAssembly; an excluded entry is not
    ''' added to the list.
    ''' </summary>
    Friend IsExcluded As Boolean

    ''' <summary>
    ''' DynamicClasses uses this constructor and calls FromBox afterwards. The instance must already
    ''' sit in its WithEvents field when the load events are raised, or nothing would handle them.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' Loads at once. The events raised while constructing have no handlers yet, because no caller
    ''' holds the instance at that point.
    ''' </summary>
    Public Sub New(ByVal Box As Data.DataBox)
        FromBox(Box, Nothing)
    End Sub

    Public Sub New(ByVal Box As Data.DataBox, ByVal ParamArray Args() As Object)
        FromBox(Box, Args)
    End Sub
    ''' <summary>
    ''' Wraps an instance that already exists. The file and the class name stay empty here and are
    ''' derived later from the instance. Text falls back to the instance's ToString when it is
    ''' empty.
    ''' </summary>
    Friend Sub New(ByVal DynamicClass As IDynamicClass)
        mClass = DynamicClass
        mName = DynamicClass.Name
        mText = DynamicClass.Text
        If mText = "" Then mText = mClass.ToString
        mIcon = DynamicClass.Icon
        mDescription = DynamicClass.Description
        mCompanyName = mClass.CompanyName
        mHasSettings = DynamicClass.HasSettings
    End Sub

    ''' <summary>
    ''' Name der Dynamischen Klasse. (Guid)
    ''' </summary>
    Public ReadOnly Property Name() As String Implements IDynamicClass.Name
        Get
            ' The id is generated once on the first read and then kept, so later reads return the
            ' same name.
            If mName = "" Then mName = [Get].NewId
            Return mName
        End Get
    End Property

    ''' <summary>
    ''' Beschreibung der Dynamischen Klasse.
    ''' </summary>
    Public ReadOnly Property Description() As String Implements IDynamicClass.Description
        Get
            Return mDescription
        End Get
    End Property

    ''' <summary>
    ''' Anzeigename der Dynamischen Klasse.
    ''' </summary>
    Public ReadOnly Property Text() As String Implements IDynamicClass.Text
        Get
            Return mText
        End Get
    End Property

    ''' <summary>
    ''' Firmen Name der Dynamischen Klasse.
    ''' </summary>
    Public ReadOnly Property CompanyName() As String Implements IDynamicClass.CompanyName
        Get
            Return mCompanyName
        End Get
    End Property

    ''' <summary>
    ''' Typ der Dynamischen Klasse.
    ''' </summary>
    Public ReadOnly Property Type() As System.Type
        Get
            ' Returns Nothing when no instance is loaded. Otherwise it gives the type of the
            ' unwrapped [Class], not the type of the wrapper.
            If mClass IsNot Nothing Then
                Return [Class].GetType
            End If
        End Get
    End Property
    ''' <summary>
    ''' Objeckt der Dynamischen Klasse.
    ''' </summary>
    Public ReadOnly Property [Class]() As Object Implements IDynamicClass.[Class]
        Get
            ' Late-bound: if the loaded object exposes an inner object under the member name
            ' class, that inner object is returned.
            If mClass IsNot Nothing AndAlso mClass.class IsNot Nothing Then Return mClass.class Else Return mClass
        End Get
    End Property

    Private mFile As Data.File
    ''' <summary>
    ''' Assembly Datei.
    ''' </summary>
    Public ReadOnly Property [File]() As Data.File
        Get
            If mFile Is Nothing AndAlso [Class] IsNot Nothing Then
                Dim mString As String = [Class].GetType.Assembly.GetName.CodeBase
                Dim mIndex As Integer = mString.IndexOf("///")
                If mIndex >= 0 Then mString = mString.Substring(mIndex + 3)
                mIndex = mString.IndexOf("file:\")
                If mIndex >= 0 Then mString = mString.Replace("file:\", "\\")
                mIndex = mString.IndexOf("file:/")
                If mIndex >= 0 Then mString = mString.Replace("file:/", "\\")
                mString = mString.Replace("<BinaryDirectory>", Application.BinDir.FileDir)
                mFile = New Data.File(mString)
            End If
            Return mFile
        End Get
    End Property

    Private mClassName As String
    ''' <summary>
    ''' Klassen Name der Dynamischen Klasse.
    ''' </summary>
    Public ReadOnly Property ClassName() As String
        Get
            ' For entries loaded from a box this holds the box name; otherwise it is derived from
            ' the instance.
            If mClassName = "" AndAlso [Class] IsNot Nothing Then mClassName = Me.Class.ToString
            Return mClassName
        End Get
    End Property

    Private mIsSelected As Boolean
    ''' <summary>
    ''' Ob die Dynamische Klasse ausgewählt ist.
    ''' </summary>
    Public Property IsSelected() As Boolean
        Get
            Return mIsSelected
        End Get
        Set(ByVal value As Boolean)
            mIsSelected = value
        End Set
    End Property

    ''' <summary>
    ''' True whenever nothing was loaded, for example when the entry is not selected, the load was
    ''' cancelled or the file is missing.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return mClass Is Nothing
        End Get
    End Property

    ''' <summary>
    ''' Kept so that ToBox updates the box this entry was read from instead of creating a new one.
    ''' </summary>
    Private Box As Data.DataBox
    Public Sub FromBox(ByVal Box As Data.DataBox)
        FromBox(Box, Nothing)
    End Sub

    Public Sub FromBox(ByVal Box As Data.DataBox, ByVal ParamArray Args() As Object)
        Me.Box = Box
        mName = Box.TextValue("Name")
        mText = Box.TextValue("Text")
        mCompanyName = Box.TextValue("CompanyName")
        mDescription = Box.TextValue("Description")
        mHasSettings = Box.BooleanValue("HasSettings")
        IsSelected = Box.BooleanValue("IsSelected")
        ' The class to create is taken from the box name, so every entry box must be named after
        ' its class.
        mClassName = Box.Name
        Dim mFileName As String = Box.TextValue("FileName")
        If mFileName.IndexOf("file:\") >= 0 Then mFileName = mFileName.Replace("file:\", "\\")
        If mFileName.IndexOf("file:/") >= 0 Then mFileName = mFileName.Replace("file:/", "\\")
        mFileName = mFileName.Replace("<BinaryDirectory>", Application.BinDir.FileDir)
        ' Set even when the file does not exist, so the fallback in the File getter never runs
        ' afterwards.
        mFile = New Data.File(mFileName)
        Dim mDynamicClassBeforeEventArgs As New DynamicClassBeforeEventArgs(Me)
        RaiseEvent BeforeLoadAssembly(Me, mDynamicClassBeforeEventArgs)
        ' An entry is the master class when its stored Name equals its class name, for example
        ' both are MyLib.Main. A master class ignores Cancel and loads even when it is not
        ' selected.
        Dim mIsMasterClass As Boolean = Name = ClassName
        ' If the load is cancelled for a normal entry, the icon is not read, mClass keeps its
        ' previous value and AfterLoadAssembly is not raised.
        If Not mDynamicClassBeforeEventArgs.Cancel OrElse mIsMasterClass Then
            mIcon = Box.IconValue("Icon")
            If IsSelected OrElse mIsMasterClass Then
                ' Loading needs a class name and an existing file. Args are passed on unchanged to
                ' CreateInstance.
                If mClassName > "" AndAlso Not [File] Is Nothing AndAlso [File].Exists Then
                    Dim mDynamicClass As IDynamicClass = New DynamicClassLoader().CreateInstance([File], ClassName, Args)
                    If mDynamicClass IsNot Nothing Then
                        mClass = mDynamicClass.Class
                        If mClass IsNot Nothing Then
                            'Für die Kompabilität wo noch kein Name Attribute besitzt
                            If mClass.Class IsNot Nothing Then mClass = mClass.Class
                            ' The master's Name is replaced by the Name of the real instance and
                            ' saved to the file at once, so the next load no longer treats it as
                            ' the master.
                            If mIsMasterClass Then
                                mName = mClass.Name
                                Box.TextValue("Name") = mName
                                Box.SaveToFile()
                            End If
                        End If
                    Else
                        ' Clearing mClass in each failing branch makes a repeated FromBox drop any
                        ' instance loaded before.
                        mClass = Nothing
                    End If
                Else
                    mClass = Nothing
                End If
            Else
                mClass = Nothing
            End If
            ' Receives the same args object as the before event, so e.Name still holds the Name
            ' from before a master rename.
            RaiseEvent AfterLoadAssembly(Me, mDynamicClassBeforeEventArgs)
        End If
    End Sub

    Public Function ToBox() As Data.DataBox
        If Box Is Nothing Then Box = New Data.DataBox(ClassName)
        Box.TextValue("Name") = Name
        Box.TextValue("Text") = Text
        Box.TextValue("CompanyName") = CompanyName
        Box.TextValue("Description") = Description
        Box.BooleanValue("HasSettings") = HasSettings
        Box.BooleanValue("IsSelected") = IsSelected
        Dim mFileName As String = File.LongName
        If mFileName.IndexOf("file:\") >= 0 Then mFileName = mFileName.Replace("file:\", "\\")
        If mFileName.IndexOf("file:/") >= 0 Then mFileName = mFileName.Replace("file:/", "\\")
        ' If the binary directory occurs with its exact case, only that part is replaced.
        ' Otherwise the whole path is lowercased first. Example: FileDir `C:\App` with the name
        ' `c:\app\x.dll` gives `<BinaryDirectory>\x.dll`.
        Dim mBinDir As String = Application.BinDir.FileDir.ToLower
        If mFileName.ToLower.IndexOf(mBinDir) >= 0 Then
            If mFileName.IndexOf(Application.BinDir.FileDir) >= 0 Then
                mFileName = mFileName.Replace(Application.BinDir.FileDir, "<BinaryDirectory>")
            Else
                mFileName = mFileName.ToLower.Replace(mBinDir, "<BinaryDirectory>")
            End If
        End If
        Box.TextValue("FileName") = mFileName
        Box.IconValue("Icon") = Icon
        Return Box
    End Function


    Private mIcon As System.Drawing.Icon
    ''' <summary>
    ''' Icon der Dynamischen Klasse.
    ''' </summary>
    Public ReadOnly Property Icon() As System.Drawing.Icon Implements IDynamicClass.Icon
        Get
            Return mIcon
        End Get
    End Property

    ''' <summary>
    ''' Forwarded only when the unwrapped instance itself implements IDynamicClass.
    ''' </summary>
    Public Sub EditSettings() Implements IDynamicClass.EditSettings
        If Me.Class IsNot Nothing AndAlso TypeOf Me.Class Is IDynamicClass Then CType(Me.Class, IDynamicClass).EditSettings()
    End Sub

    Private mHasSettings As Boolean
    Public ReadOnly Property HasSettings() As Boolean Implements IDynamicClass.HasSettings
        Get
            ' A loaded instance is asked directly through late binding. Without one, the flag
            ' stored in the box is used.
            If [Class] IsNot Nothing Then Return [Class].HasSettings Else Return mHasSettings
        End Get
    End Property

    ''' <summary>
    ''' Fill and Quit do nothing for the wrapper.
    ''' </summary>
    Public Sub Fill() Implements IDynamicClass.Fill
    End Sub

    Public Sub Quit() Implements IDynamicClass.Quit
    End Sub

    ''' <summary>
    ''' Raised from FromBox before any instance is created; setting Cancel skips the load unless the
    ''' entry is the master class.
    ''' </summary>
    Public Event BeforeLoadAssembly(ByVal sender As Object, ByVal e As DynamicClassBeforeEventArgs)
    Public Event AfterLoadAssembly(ByVal sender As Object, ByVal e As DynamicClassEventArgs)
End Class

''' <summary>
''' Liste aller Dynamischer Klassen.
''' </summary>
Public Class DynamicClasses
    Inherits System.Collections.Generic.List(Of IDynamicClass)

    Public Shared DefaultText As String = [To].Language("Dynamische Erweiterungen", "Estensioni dinamiche", "Dynamic Extentions")
    ''' <summary>
    ''' Parameter die an die Dynamischen Klassen übergeben werden.
    ''' </summary>
    Private Args() As Object
    ''' <summary>
    ''' Standart Klassen Name.
    ''' </summary>
    Public DefaultClassName As String
    ''' <summary>
    ''' Ob mehrere Dynamische Klassen ausgewählt werden dürfen.
    ''' </summary>
    Public MultiSelect As Boolean

    ''' <summary>
    ''' Kept so that ToBox writes back into the box that was read.
    ''' </summary>
    Private Box As Data.DataBox

    Public Sub New()
    End Sub

    Public Sub New(ByVal Box As Data.DataBox)
        FromBox(Box)
    End Sub
    Public Sub New(ByVal Box As Data.DataBox, ByVal ParamArray Args() As Object)
        ' Stored before FromBox so that every entry receives the arguments when its instance is
        ' created.
        Me.Args = Args
        FromBox(Box)
    End Sub

    ''' <summary>
    ''' Gibt einer bestimmte Dynamischen Klasse zurück.
    ''' </summary>
    ''' <param name="Name">Klassen Name.</param>
    Default Public Overloads ReadOnly Property Item(ByVal Name As String) As DynamicClass
        Get
            ' Both sides are lowercased, so the lookup ignores case. Nothing is returned when no
            ' entry matches.
            Name = Name.ToLower
            For Each mDynamicClass As [Class].Dynamic.DynamicClass In Me
                If mDynamicClass.ClassName.ToLower = Name Then Return mDynamicClass
            Next
        End Get
    End Property

    ''' <summary>
    ''' Gibt Wahr zurück, wenn die Dynamischen Klasse vorhanden ist.
    ''' </summary>
    ''' <param name="Name">Klassen Name.</param>
    Public Overloads Function Contains(ByVal Name As String) As Boolean
        ' Falls through to the default False when no class name matches.
        Name = Name.ToLower
        For Each mDynamicClass As [Class].Dynamic.DynamicClass In Me
            If mDynamicClass.ClassName.ToLower = Name Then Return True
        Next
    End Function

    Public Sub FromBox(ByVal Box As Data.DataBox)
        Me.Box = Box
        ' The list is rebuilt completely from the box, so entries added earlier are lost.
        Clear()
        DefaultClassName = Me.Box.TextValue("DefaultClassName")
        MultiSelect = Me.Box.BooleanValue("MultiSelect")
        For Each EntryBox As Data.DataBox In Me.Box.Boxes
            ' Assigning the WithEvents field before FromBox hooks the handlers below to this
            ' entry's load events.
            DynamicClass = New DynamicClass
            DynamicClass.FromBox(EntryBox, Args)
            ' A master class that was cancelled is still loaded, but it is left out of the list.
            If Not DynamicClass.IsExcluded Then Add(DynamicClass)
        Next
        ' Detaches the last entry so its later events are no longer passed on.
        DynamicClass = Nothing
    End Sub

    Private WithEvents DynamicClass As DynamicClass
    Private Sub DynamicClass_BeforeLoadAssembly(ByVal sender As Object, ByVal e As DynamicClassBeforeEventArgs) Handles DynamicClass.BeforeLoadAssembly
        RaiseEvent BeforeLoadDynamicClass(Me, e)
        ' Read after RaiseEvent, so the flag reflects every outer handler that set Cancel.
        e.DynamicClass.IsExcluded = e.Cancel
    End Sub
    Private Sub DynamicClass_AfterLoadAssembly(ByVal sender As Object, ByVal e As DynamicClassEventArgs) Handles DynamicClass.AfterLoadAssembly
        RaiseEvent AfterLoadDynamicClass(Me, e)
    End Sub

    Public Function ToBox() As Data.DataBox
        If Box Is Nothing Then Box = New Data.DataBox("DynamicClasses")
        ToBox(Box)
        Return Box
    End Function
    Public Sub ToBox(ByVal Box As Data.DataBox)
        Box.TextValue("DefaultClassName") = DefaultClassName
        Box.BooleanValue("MultiSelect") = MultiSelect
        ' Every child box is removed and re-added from the current entries. Child boxes of entries
        ' no longer in the list disappear.
        Box.Boxes.Clear()
        For Each mDynamicClass As [Class].Dynamic.DynamicClass In Me
            Box.Add(mDynamicClass.ToBox)
        Next
    End Sub
    ''' <summary>
    ''' Wird vor dem Laden einer dynamischer Klasse gerufen.
    ''' </summary>
    Public Event BeforeLoadDynamicClass(ByVal sender As Object, ByVal e As DynamicClassBeforeEventArgs)
    ''' <summary>
    ''' Wird nach dem Laden einer dynamischer Klasse gerufen.
    ''' </summary>
    Public Event AfterLoadDynamicClass(ByVal sender As Object, ByVal e As DynamicClassEventArgs)
End Class

''' <summary>
''' Object stays Nothing when the two-argument constructor is used.
''' </summary>
Public Class DynamicComponentEventArgs
    Public ReadOnly EventId As String
    Public ReadOnly Args As Data.Bag
    Public ReadOnly [Object] As Object
    Public Sub New(ByVal EventId As String, ByVal Args As Data.Bag)
        Me.EventId = EventId
        Me.Args = Args
    End Sub
    Public Sub New(ByVal EventId As String, ByVal Args As Data.Bag, ByVal [Object] As Object)
        Me.EventId = EventId
        Me.Args = Args
        Me.Object = [Object]
    End Sub
End Class
''' <summary>
''' Cancel starts as False; handlers set it to stop the action.
''' </summary>
Public Class DynamicComponentBeforeEventArgs
    Inherits DynamicComponentEventArgs
    Public Cancel As Boolean
    Public Sub New(ByVal EventId As String, ByVal Args As Data.Bag)
        MyBase.New(EventId, Args)
    End Sub
    Public Sub New(ByVal EventId As String, ByVal Args As Data.Bag, ByVal [Object] As Object)
        MyBase.New(EventId, Args, [Object])
    End Sub
End Class

''' <summary>
''' Argumente für das Laden von Klassen.
''' </summary>
Public Class DynamicClassArgs
    ''' <summary>
    ''' Ob mehrere Klassen auswählbar sind.
    ''' </summary>
    Public MultiSelect As Boolean
    ''' <summary>
    ''' Die Dateien die in der Assembly vorhanden sein sollte.
    ''' </summary>
    Public FilePattern As String
    ''' <summary>
    ''' Das Interface das die Klasse besitzen sollte.
    ''' </summary>
    Public DynamicInterface As System.Type
    ''' <summary>
    ''' Argumente die an die Klasse übergeben werden.
    ''' </summary>
    Public Args As System.Object

    Public Sub New(ByVal DynamicInterface As System.Type)
        Me.DynamicInterface = DynamicInterface
    End Sub

    ''' <summary>
    ''' The other constructor leaves FilePattern and Args as Nothing.
    ''' </summary>
    Public Sub New(ByVal FilePattern As String, ByVal DynamicInterface As System.Type, ByVal Args As System.Object)
        Me.FilePattern = FilePattern
        Me.DynamicInterface = DynamicInterface
        Me.Args = Args
    End Sub

    Private mDefaultDir As Data.Dir
    Public Property DefaultDir() As Data.Dir
        Get
            ' Falls back lazily to the DynamicClasses folder below the binary directory unless a
            ' directory was set before.
            If mDefaultDir Is Nothing Then mDefaultDir = Application.BinDir.Dir("DynamicClasses")
            Return mDefaultDir
        End Get
        Set(ByVal value As Data.Dir)
            mDefaultDir = value
        End Set
    End Property
End Class

''' <summary>
''' EventArgs für Dynamische Klasse
''' </summary>
Public Class DynamicClassEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Dynamische Klasse.
    ''' </summary>
    Public ReadOnly DynamicClass As DynamicClass
    ''' <summary>
    ''' Klassen Name.
    ''' </summary>
    Public ReadOnly Name As String
    Public Sub New(ByVal DynamicClass As DynamicClass)
        Me.DynamicClass = DynamicClass
        ' Name is copied at construction. Reading DynamicClass.Name here also generates an id for
        ' an entry that had none, and a later rename is not reflected.
        If Not DynamicClass Is Nothing Then Name = DynamicClass.Name
    End Sub
End Class
Public Class DynamicClassBeforeEventArgs
    Inherits DynamicClassEventArgs
    Public Cancel As Boolean
    Public Sub New(ByVal DynamicClass As DynamicClass)
        MyBase.New(DynamicClass)
    End Sub
End Class

End Namespace
