Imports cc.NorlaRix.Text

Namespace Data

    ''' <summary>Repräsentiert ein komprimiertes Objekt, welches eine Liste von Dateien oder Verzeichnisse sowie deren Datenbeschreibung (Eigenschaften) enthalten kann.</summary>
    Public Class Pack : Inherits ZipFile

#Region " Constructors "
        Public Sub New(ByVal File As File)
            MyBase.New(File)
        End Sub
        Public Sub New(ByVal FileName As String)
            MyBase.New(FileName)
        End Sub
        Public Sub New(ByVal FileId As FileId)
            MyBase.New(FileId)
        End Sub
#End Region

#Region " Add File and Manifest "

        ''' <summary>Fügt eine Datei oder Verzeichnis innerhalb des Files hinzu und aktualisiert das Manifest.</summary>
        Public Overloads Function Add(ByVal File As File) As Boolean
            ' Skips the manifest's own file so the manifest never lists itself; the Manifest
            ' getter adds its new file through this method.
            If File.LongName <> Manifest.File.LongName Then '--- um rekursion zu verhindern
                CreateManifestEntry(File)
            End If
            Return MyBase.Add(File)
        End Function

        ''' <summary>Fügt eine Datei oder Verzeichnis innerhalb des Files hinzu und aktualisiert das Manifest mit der spezifizierten Data Box (Manifest Teil).</summary>
        Public Overloads Function Add(ByVal File As File, ByVal Box As DataBox) As Boolean
            CreateManifestEntry(File, Box)
            Return MyBase.Add(File)
        End Function

        ''' <summary>Fügt einen Eintrag hinzu. Dieser muss danach mit Add(File) hinzugefügt werden um wirksam zu werden.</summary>
        Public Sub CreateManifestEntry(ByVal File As File)
            ' The new entry is named after the current child count, so with 3 entries already
            ' present it becomes File3.
            Dim Box As DataBox = Manifest.Box("Files")
            Box = Box.Box("File" & Box.Boxes.Count.ToString)
            CreateManifestEntry(File, Box)
        End Sub

        ''' <summary>Fügt einen Eintrag hinzu. Dieser muss danach mit Add(File) hinzugefügt werden um wirksam zu werden.</summary>
        Public Function CreateManifestEntry(ByVal File As File, ByVal Box As DataBox) As DataBox
            Box.Value("Name") = File.Name
            Box.Value("Time") = Text.Time.ToField(File.LastTime())
            ' A file missing on disk is recorded with size 0 instead of failing.
            If File.Exists() Then Box.Value("Size") = File.FileInfo.Length.ToString() Else Box.Value("Size") = "0"
            Box.Value("Text") = File.Description
            ' The manifest is saved and put into the archive again on every entry. MyBase.Add is
            ' used so no entry is made for the manifest itself.
            Box.SaveToFile()
            MyBase.Add(Manifest.File)
            Return Box
        End Function

#End Region

#Region " Manifest "

        Private mManifest As DataBox
        ''' <summary>Liefert oder setzt das Manifest. Falls dies nicht gesetzt wird wird es geladen oder falls nicht vorhanden erstellt.</summary>
        Public Property Manifest() As DataBox
            Get
                ' Loaded once. Inside an existing archive, a stored manifest is read; otherwise a
                ' new one is created.
                If mManifest Is Nothing Then
                    Dim FileName As String = ManifestFileName()
                    If Exists() Then
                        Dim File As File = Me.File(FileName)
                        If Not IsNothing(File) Then
                            If File.Exists Then
                                mManifest = New DataBox("Manifest", File.LongName)
                                Return mManifest
                            End If
                        End If
                    End If
                    '--- Manifest erstellen
                    mManifest = New DataBox("Manifest", FileName)
                    mManifest.Value("Version") = "1.0"
                    mManifest.Value("Creation") = Now.ToShortDateString & "  " & Now.ToLongTimeString
                    mManifest.Value("Time") = Text.Time.ToField(Now)
                    ' Goes through Add(File), whose check keeps this file out of the entry list.
                    Me.Add(mManifest.File)
                End If
                Return mManifest
            End Get
            Set(ByVal value As DataBox)
                ' Nothing is ignored; the current manifest stays as it is.
                If Microsoft.VisualBasic.IsNothing(value) Then Exit Property
                mManifest = value
                value.SaveToFile()
                MyBase.Add(value.File)
            End Set
        End Property

        Public ReadOnly Property ManifestFileName() As String
            Get
                ' For ShortName "Backup" this gives FileDir & "Backup.Manifest".
                Return Me.Dir.FileDir & ShortName() & ".Manifest"
            End Get
        End Property

#End Region

        Public Sub Close(Optional ByVal DeleteManifestFile As Boolean = False)
            ' Saves the manifest and writes it into the archive before any delete below. If it was
            ' never loaded, nothing is written.
            Manifest = mManifest
            If DeleteManifestFile AndAlso mManifest IsNot Nothing Then mManifest.File.Delete()
        End Sub

    End Class

End Namespace
