''' <summary>
''' NorlaRix.Installer.exe, which 013's Update.Installer starts when the Update folder holds newer
''' files. Its arguments, as Installer.vb passes them: Mode, BinDir, UpdateDir, ExeName, ServiceName,
''' BaseDir (CompanyDir and DesignsDir may follow). It waits for the program to end, copies the
''' update files over BinDir (a file "Sub@Name" into BaseDir\Sub, the folder DynamicComponents into
''' BinDir's), keeping their times, writes NorlaRix.Installer.Log in BinDir and starts the program
''' again with the arguments that Installer.vb saved under NorlaRix\Installer\ExeName.Args.
''' </summary>
Module Installer

    Function Main(Args As String()) As Integer
        If Args.Length < 4 Then Return 1
        ' 013 writes its folders with "\"; this system's separator is taken instead (the same on Windows).
        For i = 1 To Args.Length - 1
            Args(i) = Args(i).Replace("\"c, Path.DirectorySeparatorChar)
        Next
        Dim BinDir As String = Args(1), UpdDir As String = Args(2), ExeName As String = Args(3)
        Dim BaseDir As String = If(Args.Length > 5, Args(5), BinDir)
        Dim Log As New List(Of String) From {"Installer starts at " & Now.ToString}

        ' The program ends after starting the installer; a minute at most is waited for it.
        Dim Name As String = Path.GetFileNameWithoutExtension(ExeName)
        Dim Until As Date = Now.AddMinutes(1)
        Do While Process.GetProcessesByName(Name).Any(Function(P) P.Id <> Process.GetCurrentProcess.Id) AndAlso Now < Until
            Threading.Thread.Sleep(200)
        Loop

        Dim Copies As New List(Of String())
        For Each Source As String In Directory.GetFiles(UpdDir)
            Dim FileName As String = Path.GetFileName(Source)
            If FileName.Equals("NorlaRix.Installer.exe", StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim SubPos As Integer = FileName.IndexOf("@")
            If SubPos < 0 Then
                Copies.Add({Source, Path.Combine(BinDir, FileName)})
            Else
                Copies.Add({Source, Path.Combine(BaseDir, FileName.Substring(0, SubPos), FileName.Substring(SubPos + 1))})
            End If
        Next
        If Directory.Exists(Path.Combine(UpdDir, "DynamicComponents")) Then
            For Each Source As String In Directory.GetFiles(Path.Combine(UpdDir, "DynamicComponents"))
                Copies.Add({Source, Path.Combine(BinDir, "DynamicComponents", Path.GetFileName(Source))})
            Next
        End If

        Dim Result As Integer
        For Each Copy As String() In Copies
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(Copy(1)))
                File.Copy(Copy(0), Copy(1), True)
                File.SetLastWriteTime(Copy(1), File.GetLastWriteTime(Copy(0)))
                Log.Add("Installed " & Copy(1))
            Catch ex As Exception
                Log.Add("Failed " & Copy(1) & ": " & ex.Message)
                Result = 2
            End Try
        Next

        Dim Exe As String = Path.Combine(BinDir, ExeName)
        If File.Exists(Exe) Then
            Dim Arguments As String = GetSetting("NorlaRix", "Installer", ExeName & ".Args", "")
            Process.Start(New ProcessStartInfo(Exe, Arguments) With {.UseShellExecute = False, .WorkingDirectory = BinDir})
            Log.Add("Started " & Exe & " " & Arguments)
        End If
        File.AppendAllLines(Path.Combine(BinDir, "NorlaRix.Installer.Log"), Log)
        Return Result
    End Function

End Module
