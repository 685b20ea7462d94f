' Unpacks the resources embedded in the executable into a folder tree under the given install
' directory, then starts the unpacked main program. UnPack creates AI_Master with Software,
' Documents and SystemRequirements subfolders. For each resource it picks a file extension and a
' target folder from the resource name. A file is written only when IndexFiles has an entry for
' that file name, and it takes its timestamp from that entry. Afterwards it makes a shortcut to
' the executable, shows a message, opens the folder and runs the program.
Imports cc.NorlaRix.Data

Friend Class PackCreator

    Public Sub UnPack(InstallDir As cc.NorlaRix.Data.Dir)
        Dim Indexes As New IndexFiles
        Dim AIDir As Dir = InstallDir("AI_Master")
        AIDir.Create(True)
        Dim SoftDir As Dir = AIDir("Software")
        SoftDir.Create(True)
        Dim DocuDir As Dir = AIDir("Documents")
        DocuDir.Create(True)
        Dim SysReq As Dir = AIDir("SystemRequirements")
        SysReq.Create(True)
        Dim ai As File = Nothing

        ' Passing True for both flags creates the set if needed and falls back to parent cultures,
        ' so neutral resources are found when the current culture has none.
        Dim resSet As Resources.ResourceSet = My.Resources.ResourceManager.GetResourceSet(Globalization.CultureInfo.CurrentCulture, True, True)
        For Each entry As DictionaryEntry In resSet
            Dim FileName As String = entry.Key.ToString
            Dim cont As Object = entry.Value
            ' The index resource and bitmaps are not installed files, so they are skipped.
            If FileName = "FilesIndex" Then Continue For
            If TypeOf cont Is Bitmap Then Continue For
            ' Every resource goes to Software unless a case below chooses another folder.
            Dim TargetDir As Dir = SoftDir
            Select Case FileName
                Case "AI_Master"
                    FileName &= ".exe"
                Case "vcredist_x86"
                    FileName &= ".exe"
                    TargetDir = SysReq
                Case "Systemvoraussetzungen"
                    FileName &= ".txt"
                    TargetDir = SysReq
                Case "EULA_AGB", "Anleitung"
                    FileName &= ".pdf"
                    TargetDir = DocuDir
                Case "Markdig_License"
                    FileName &= ".txt"
                    TargetDir = DocuDir
                ' Any resource name not listed is treated as a library, for example "Markdig"
                ' becomes "Markdig.dll".
                Case Else
                    FileName &= ".dll"
            End Select
            Dim indexEntry As IndexFile = Indexes.GetIndexFile(FileName)
            ' If the name is not in the index, every underscore is turned into a dot and the
            ' lookup is tried again, for example "Foo_Bar.dll" becomes "Foo.Bar.dll".
            If indexEntry Is Nothing Then
                FileName = FileName.Replace("_", ".")
                indexEntry = Indexes.GetIndexFile(FileName)
            End If
            If indexEntry IsNot Nothing Then
                Dim F As File = TargetDir.File(FileName)
                If TypeOf cont Is String Then
                    F.Content = CStr(cont)
                Else
                    F.Binary = DirectCast(cont, Byte())
                End If
                ' The written file takes the date recorded in the index, not the time of
                ' extraction.
                F.LastTime = indexEntry.FileDate
                ' The length check against the index runs only in the developer environment, and
                ' differences of up to 4 bytes are tolerated. Text files are never reported.
                If cc.NorlaRix.Application.IsDeveloperEnvironment AndAlso F.Length <> indexEntry.Length Then
                    If Math.Abs(F.Length - indexEntry.Length) > 4 AndAlso Not F.IsExt("txt") Then
                        MsgBox("LengthErr")
                    End If
                End If
                ' The executable is kept for the shortcut and the launch below, and the manual is
                ' also copied into the AI_Master root.
                Select Case F.Name
                    Case "AI_Master.exe"
                        ai = F
                    Case "Anleitung.pdf"
                        F.Copy(AIDir)
                End Select
            Else
                If cc.NorlaRix.Application.IsDeveloperEnvironment Then
                    MsgBox("Missing " & FileName)
                End If
            End If
        Next
        If ai IsNot Nothing Then
            If ai.CreateShortCut(AIDir.File("AI Master.lnk").LongName, "AI Master") Then
            End If
        End If
        Dim s As String = "Die Software ist eingerichtet und kann benutzt werden. " &
                          "Eine einfach Anleitung und die Lizenzbedingungen finden Sie im Ordner 'Documents'. " &
                          "Der AI Master wird jetzt ausgeführt"
        ' The message is shown first, and only then is the folder opened and the program started.
        cc.[Do].Msg(s)
        AIDir.Show()
        If ai IsNot Nothing Then ai.Run()
    End Sub

End Class
