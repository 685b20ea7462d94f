Option Compare Text

Namespace NorlaRix.Class.Dynamic
''' <summary>
''' Alle abhängigen Dateien werden verwaltet.
''' </summary>
Public Module Dependency

    Private mFile As Data.File
    ''' <summary>
    ''' Gibt die Konfigurations Datei zurück.
    ''' </summary>
    Public ReadOnly Property [File]() As Data.File
        Get
            If mFile Is Nothing Then
                ' The settings file is resolved once, on first access, and cached for the life of
                ' the module.
                mFile = Application.DCDir.File("DCSettings.Xml")
            End If
            Return mFile
        End Get
    End Property
    Private mBox As Data.DataBox
    ''' <summary>
    ''' Gibt die Konfiguration zurück.
    ''' </summary>
    Public ReadOnly Property Box() As Data.DataBox
        Get
            If mBox Is Nothing Then
                ' Created once from the settings file; every later read and save uses this same
                ' box.
                mBox = File.NewBox(Data.File.c_Settings)
            End If
            Return mBox
        End Get
    End Property

    ''' <summary>
    ''' Alle Dateien in das Binär- und DCDir Verzeichnis kopieren.
    ''' </summary>
    Public Function UpdateDepFiles() As Boolean
        ' The result starts True, and any failed copy turns it False. The loop still carries on,
        ' so one failure does not stop the other files from being copied.
        UpdateDepFiles = True
        Dim mDepFiles As Data.Files = GetDepFiles()
        ' Count is used as a Boolean, so an empty list skips the whole loop and returns True.
        If mDepFiles.Count Then
            Dim BinDir As Data.Dir = Application.BinDir
            Dim DCDir As Data.Dir = Application.DCDir
            For Each mFile As Data.File In mDepFiles
                ' A file is copied only when the target file does not verify against the source.
                ' Each of the two folders is checked and copied on its own.
                If Not BinDir.File(mFile.Name).Verify(mFile) Then
                    If Not mFile.Copy(BinDir).Done Then
                        UpdateDepFiles = False
                    End If
                End If
                If Not DCDir.File(mFile.Name).Verify(mFile) Then
                    If Not mFile.Copy(DCDir).Done Then
                        UpdateDepFiles = False
                    End If
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Gibt alle abhängigen Dateien zurück.
    ''' </summary>
    Public Function GetDepFiles() As Data.Files
        GetDepFiles = New Data.Files
        ' When the settings file does not exist, an empty list is returned.
        If [File].Exists Then
            Dim mBox As Data.DataBox = [Box].Box("DepFiles")
            For Each mEntryBox As Data.DataBox In mBox.Boxes
                GetDepFiles.Add(mEntryBox.FileValue("FileName"))
            Next
        End If
    End Function

    ''' <summary>
    ''' Fügt einer Dynamischen Komponente eine abhängige Datei zu.
    ''' </summary>
    ''' <param name="DCName">Name der Dynamischen Komponente</param>
    ''' <param name="File">Abhängige Datei</param>
    Public Function AddFile(ByVal DCName As String, ByVal File As Data.File) As Boolean
        Try
            Dim mBox As Data.DataBox = [Box].Box("DepFiles")
            Dim mEntryBox As Data.DataBox
            For Each mEntryBox In mBox.Boxes
                ' Under Option Compare Text, both matches ignore case. If the same component and
                ' file pair is already listed, it returns True without saving again.
                If mEntryBox.TextValue("DCName") = DCName AndAlso mEntryBox.TextValue("FileName") = File.LongName Then
                    Return True
                End If
            Next
            mEntryBox = mBox.Box([Get].NewId)
            mEntryBox.TextValue("DCName") = DCName
            mEntryBox.TextValue("FileName") = File.LongName
            Return [Box].SaveToFile
        Catch ex As Exception
            ' After the message, the function returns its default of False.
            [Do].Msg("Dependency.AddFile", ex)
        End Try
    End Function

    ''' <summary>
    ''' Entfernt eine Zuordnung
    ''' </summary>
    ''' <param name="DCName">Name der Dynamischen Komponente.</param>
    Public Function Remove(ByVal DCName As String) As Boolean
        Try
            Dim mBox As Data.DataBox = [Box].Box("DepFiles")
            ' The private overload always returns True, so the box is always saved.
            If Remove(DCName, mBox) Then
                Return [Box].SaveToFile
            End If
        Catch ex As Exception
            [Do].Msg("Dependency.Remove", ex)
        End Try
    End Function
    ''' <summary>
    ''' Entfernt eine Zuordnung rekursiv.
    ''' </summary>
    ''' <param name="DCName">Name der Dynamischen Komponente</param>
    ''' <param name="Box">Konfigrations Box</param>
    Private Function Remove(ByVal DCName As String, ByVal Box As Data.DataBox) As Boolean
        ' After each removal the scan starts again from the start, instead of going on over the
        ' changed collection. The call depth grows by one for each matching entry.
        For Each mEntryBox As Data.DataBox In Box.Boxes
            If mEntryBox.TextValue("DCName") = DCName Then
                Box.Boxes.Remove(mEntryBox)
                Return Remove(DCName, Box)
            End If
        Next
        Return True
    End Function
End Module
End Namespace
