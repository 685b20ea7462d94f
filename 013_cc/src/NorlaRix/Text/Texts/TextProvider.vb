' Root of the text tree and owner of the file it lives in. The master box is loaded lazily from
' "<Id>.Texts" or "<Id>.Language.Xml" in Dir, or replaced from an XML string, and every node
' handed out below wraps a child box of it. Assemblies missing from it are imported from their own
' ".Texts" file on first access. Save writes the master box back after the Saving event has had a
' chance to cancel.
Option Compare Text

Namespace NorlaRix.Text.Texts
Public Class TextProvider
    Inherits TextProviderBaseClass

    Private Sub New(ByVal TextProvider As TextProvider, ByVal Box As cc.NorlaRix.Data.DataBox, ByVal Id As String)
        MyBase.New(Nothing, TextProvider, Box, Id)
    End Sub

    Public Sub New(ByVal AssemblyName As String)
        MyBase.New(AssemblyName)
        Assign(Me, MasterBox)
    End Sub

    Public Sub New(ByVal AssemblyName As String, ByVal AccessComponentFile As Boolean)
        MyBase.New(AssemblyName)
        mAccessComponentFile = AccessComponentFile
        ' The flag must be set before Assign, because reading MasterBox builds the file name from
        ' it.
        Assign(Me, MasterBox)
    End Sub

    Public Sub New(ByVal AssemblyName As String, ByVal AccessComponentFile As Boolean, ByVal DefaultLanguage As String)
        Me.New(AssemblyName, AccessComponentFile)
        Me.DefaultLanguage = DefaultLanguage
    End Sub

    Public Sub New(ByVal AssemblyName As String, ByVal FromXml As String, ByVal DefaultLanguage As String)
        Me.New(AssemblyName)
        ' The base constructor has already loaded the file; a non-empty XML string replaces that
        ' box, and DefaultLanguage is set afterwards so it lands in the new box.
        If FromXml > "" Then Me.FromXML = FromXml
        Me.DefaultLanguage = DefaultLanguage
    End Sub

    Private mAccessComponentFile As Boolean
    Public Property AccessComponentFile() As Boolean
        Get
            Return mAccessComponentFile
        End Get
        Set(ByVal Value As Boolean)
            mAccessComponentFile = Value
        End Set
    End Property

    Private mMasterBox As cc.NorlaRix.Data.DataBox
    Public ReadOnly Property MasterBox() As cc.NorlaRix.Data.DataBox
        Get
            If mMasterBox Is Nothing Then
                mMasterBox = New cc.NorlaRix.Data.DataBox("Texts", File.LongName)
                mMasterBox.Value("Id") = Id
            End If
            Return mMasterBox
        End Get
    End Property

    Public Property DefaultLanguage() As String
        Get
            ' Stored in the master box, so it is saved with the texts.
            Return MasterBox.Value("DefLanguage")
        End Get
        Set(ByVal Value As String)
            MasterBox.Value("DefLanguage") = Value
        End Set
    End Property

    Public Function File() As cc.NorlaRix.Data.File
        If Id = "" Then Throw New Exception("The Application Id is empty")
        Dim FileName As String
        ' Example: Id "MyApp" gives "MyApp.Texts" with the flag set, else "MyApp.Language.Xml".
        If mAccessComponentFile Then
            FileName = Id & ".Texts"
        Else
            FileName = Id & ".Language.Xml"
        End If
        Return Dir.File(FileName)
    End Function

    Private mDir As cc.NorlaRix.Data.Dir
    Public Property Dir() As cc.NorlaRix.Data.Dir
        Get
            If mDir Is Nothing Then
                mDir = cc.NorlaRix.Application.BinDir
            End If
            Return mDir
        End Get
        Set(ByVal Value As cc.NorlaRix.Data.Dir)
            mDir = Value
        End Set
    End Property

    Public Sub Save()
        Dim e As New TextProviderEventArgs
        RaiseEvent Saving(Me, e)
        If Not e.Cancel Then
            MasterBox.SaveToFile()
        End If
        ' Raised whether or not the save ran.
        RaiseEvent Saved(Me, New EventArgs)
    End Sub

    Public Function ToXML() As String
        Return MasterBox.ToXml
    End Function

    Public WriteOnly Property FromXML() As String
        Set(ByVal Value As String)
            mMasterBox = New cc.NorlaRix.Data.DataBox("TextProvider")
            mMasterBox.FromXml(Value)
            mMasterBox.Value("Id") = Id
            Assign(Me, mMasterBox)
        End Set
    End Property

    Default Public ReadOnly Property Assembly(ByVal Id As String) As Assemblies
        Get
            If Id = "" Then Id = "Assembly"
            Dim Box As cc.NorlaRix.Data.DataBox = MasterBox.Box(Id)
            ' Example: asking for "Reports" on a master box without it reads "Reports.Texts"
            ' beside the provider file, then fetches the box again.
            If Box.IsEmpty Then
                If ImportAssembly(Id) Then
                    Box = MasterBox.Box(Id)
                End If
            End If
            Return New Assemblies(Nothing, Me, Box, Id)
        End Get
    End Property

    Public ReadOnly Property Language(ByVal Assembly As String, ByVal Component As String, ByVal Id As String) As Languages
        Get
            ' Only one component level is reachable here; deeper components need the Components
            ' indexer.
            If Component = "" Then
                Return Me.Assembly(Assembly).Language(Id)
            Else
                Return Me.Assembly(Assembly).Component(Component).Language(Id)
            End If
        End Get
    End Property

    Public Function ImportAssembly(ByVal Id As String) As Boolean
        ' Reads a sibling file of the provider's own file; returns True when at least one Assembly
        ' box was moved in, and False when the file is missing or has none. A box without its own
        ' Version takes the file-level Version.
        Dim File As cc.NorlaRix.Data.File = Me.File().Dir.File(Id & ".Texts")
        If File.Exists Then
            Dim TextProviderBox As New cc.NorlaRix.Data.DataBox("TextProvider", File.LongName)
            Dim Box As cc.NorlaRix.Data.DataBox
            For Each Box In TextProviderBox.Boxes
                If Box.Value("Type") = "Assembly" Then
                    If Box.Value("Version") = "" Then
                        Box.Value("Version") = TextProviderBox.Value("Version")
                    End If
                    MasterBox.Boxes.Add(Box)
                    ImportAssembly = True
                End If
            Next
        End If
    End Function

    Public Class TextProviderEventArgs

        Public Cancel As String

    End Class

    Public Event Saving(ByVal sender As Object, ByVal e As TextProviderEventArgs)
    Public Event Saved(ByVal sender As Object, ByVal e As EventArgs)

End Class
End Namespace
