Option Compare Text

Imports System.Runtime.CompilerServices
Imports System.Linq

Namespace NorlaRix.Class.Dynamic
Public Class DynamicClassLoader


#Region "Types from local files"

    Public InlcudeNorlaRix As Boolean
    Public Function GetClassTypesByInterface(FilePattern As String, InterfaceType As Type) As Type()
        Return GetClassTypesByInterface(Nothing, FilePattern, InterfaceType)
    End Function
    Public Function GetClassTypesByName(FilePattern As String, ClassName As String) As Type()
        Return GetClassTypesByName(Application.BinDir("DynamicClasses"), FilePattern, ClassName)
    End Function
    Public Function GetClassTypesByInterface(FilePattern As String, ClassName As String) As Type()
        Dim Dir As Data.Dir = Application.Directories.ExecutingDirectory
        Return GetClassTypesByName(Dir, FilePattern, ClassName)
    End Function
    Friend Shared ReadOnly Property IsCopyLocally As Boolean
        Get
            If Application.IsDeveloperEnvironment Then Return False
            Dim DeveloperRoot As New Data.Dir("I:\CC\NorlaRix")
            Return Not DeveloperRoot.Exists
        End Get
    End Property
    Public Function GetClassTypesByInterface(Dir As Data.Dir, FilePattern As String, InterfaceType As Type) As Type()
        If Dir Is Nothing Then
            Dir = Application.Directories.ExecutingDirectory("DynamicClasses")

        End If
        Return GetClassTypesByInterface(Dir.Files(FilePattern), InterfaceType)
    End Function
    Public Delegate Sub BeforeCopyOfFileEventHandler(sender As Object, e As Data.FileBeforeEventArgs)
    Public IsCacheTypesPerFile As Boolean
    Private mTypesPerFile As Hashtable
    Public Function GetClassTypesByInterface(Files As Data.Files, InterfaceType As Type) As Type()
        Dim TypeArr() As Type = Cln.Array.EmptyArr(Of Type)()
        Dim Pos As Integer
        For Each File As Data.File In Files
            Dim IsValid As Boolean = True
            Dim CacheKey As Object = Tuple.Create(File.LongName, InterfaceType)
            Dim FirstPos As Integer = Pos
            If IsCacheTypesPerFile Then
                If mTypesPerFile Is Nothing Then mTypesPerFile = New Hashtable
                Dim Cached As Type() = DirectCast(mTypesPerFile.Item(CacheKey), Type())
                If Cached IsNot Nothing Then
                    For Each Typ As Type In Cached
                        ReDim Preserve TypeArr(Pos)
                        TypeArr(Pos) = Typ
                        Pos += 1
                    Next
                    IsValid = False
                Else
                    mTypesPerFile.Item(CacheKey) = Cln.Array.EmptyArr(Of Type)()
                End If
            End If
            Dim FileName As String = File.Name
            IsValid = IsValid AndAlso FileName.IndexOf("interop", StringComparison.CurrentCultureIgnoreCase) < 0
            IsValid = IsValid AndAlso (InlcudeNorlaRix OrElse Not FileName.StartsWith("NorlaRix.", StringComparison.OrdinalIgnoreCase))
            If IsValid Then
                Dim FilePath As String = File.LongName
                Try
                    Dim Modules() As Reflection.Module = System.[Reflection].Assembly.LoadFrom(FilePath).GetModules(False)
                    For Each Modul As Reflection.Module In Modules
                        Dim Types As Type() = Modul.GetTypes
                        For Each typ As Type In Types
                            If typ.IsClass AndAlso IncludeClassName(typ.Name) Then
                                Try
                                    Dim iType As Type = typ.GetInterfaceMap(InterfaceType).TargetType
                                    ReDim Preserve TypeArr(Pos)
                                    TypeArr(Pos) = iType
                                    Pos += 1
                                    If IsCacheTypesPerFile Then mTypesPerFile.Item(CacheKey) = TypeArr.Skip(FirstPos).ToArray()
                                    If IsCopyLocally And File IsNot Nothing Then
                                        Dim cancel As New Data.FileBeforeEventArgs(File)
                                        RaiseEvent BeforeCopyOfFile(Me, cancel)
                                        If Not cancel.Cancel Then
                                            Dim NewFile As Data.File = Application.BinDir("DynamicComponents").File(File.Name)
                                            If Not NewFile.Verify(File) Then
                                                NewFile = File.Copy(NewFile).File
                                            End If
                                            If NewFile Is Nothing Then
                                                [Do].Msg([To].Language("Fehler beim Kopieren in das lokale Komponentenverzeichnis", "Errore durante la copia nella cartella locale dei componenti", "Error on copy the file to the local component directory"), File.LastErr)
                                                Exit For
                                            End If
                                            File = NewFile
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
            End If
        Next
        Return TypeArr
    End Function
    Public Event BeforeCopyOfFile As BeforeCopyOfFileEventHandler
    Public Function GetClassByInterface(File As Data.File, InterfaceType As Type) As IDynamicClass
        Return GetClassByInterface(File, InterfaceType, Nothing)
    End Function
    Public Function GetClassByInterface(File As Data.File, InterfaceType As Type, Args As DynamicClassArgs) As IDynamicClass
        Dim TypeArr() As Type = GetClassTypesByInterface(File.Dir, File.Name, InterfaceType)
        If TypeArr.Length Then
            Return CreateInstance(TypeArr(0), Args)
        End If
        Return Nothing
    End Function
    Public Function GetInterface(File As Data.File, InterfaceType As Type) As Type
        Try
            Dim Modules() As Reflection.Module = System.[Reflection].Assembly.LoadFrom(File.LongName).GetModules(False)
            Dim Types As Type()
            For Each Modul As Reflection.Module In Modules
                Try
                    Types = Modul.GetTypes
                    For Each typ As Type In Types
                        If typ.IsClass AndAlso IncludeClassName(typ.Name) Then
                            Try
                                Dim iType As Type = typ.GetInterfaceMap(InterfaceType).TargetType
                                Return iType
                            Catch ex2 As Exception
                            End Try
                        End If
                    Next
                Catch rtle As Reflection.ReflectionTypeLoadException
                    Dim m As String = ""
                    For Each ex As Exception In rtle.LoaderExceptions
                        m = m & ex.Message & vbCrLf
                    Next
                    [Do].Msg(rtle.Message, m)
                Catch ex2 As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    Private Function IncludeClassName(Name As String) As Boolean
        Select Case Name
            Case "MyApplication", "MyComputer", "MyProject", "MyWebServices", "ThreadSafeObjectProvider`1"
                Return False
            Case Else
                Return True

        End Select
    End Function
    Public Function GetClassTypesByName(Dir As Data.Dir, FilePattern As String, ClassName As String) As Type()
        Dim TypeArr() As Type = Cln.Array.EmptyArr(Of Type)()
        Dim Pos As Integer
        For Each File As Data.File In Dir.Files(FilePattern)
            Dim FileName As String = File.Name
            If InlcudeNorlaRix OrElse Not FileName.StartsWith("NorlaRix.", StringComparison.OrdinalIgnoreCase) Then
                Dim FilePath As String = File.LongName
                If FilePath.IndexOf("interop", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                    'continue
                Else
                    Try
                        Dim Modules() As Reflection.Module = System.[Reflection].Assembly.LoadFrom(FilePath).GetModules(False)
                        For Each Modul As Reflection.Module In Modules
                            Dim Types As Type() = Modul.GetTypes
                            For Each typ As Type In Types
                                If typ.IsClass AndAlso IncludeClassName(typ.Name) Then
                                    Try
                                        Dim FullName As String = typ.Namespace & "." & typ.Name
                                        If FullName = ClassName Then
                                            ReDim Preserve TypeArr(Pos)
                                            Dim GUID As String = typ.GUID.ToString
                                            TypeArr(Pos) = typ
                                            Pos += 1
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                            Next
                        Next
                    Catch rtle As Reflection.ReflectionTypeLoadException
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next
        Return TypeArr
    End Function
    Public Function GetClassesByInterface(Args As DynamicClassArgs) As DynamicClasses

        Dim Classes As New DynamicClasses
        Dim TypeArr() As Type = GetClassTypesByInterface(Args.DefaultDir, Args.FilePattern, Args.DynamicInterface)
        For Each typ As Type In TypeArr
            Try
                Dim OneClass As IDynamicClass = CreateInstance(typ, Args.Args)   'DynamicClassArgs include the Args
                Dim NewClass As DynamicClass = New DynamicClass(OneClass)
                Classes.Add(NewClass)
            Catch ex As Exception
            End Try
        Next
        Return Classes
    End Function
    Public Function GetClassesByInterface(File As Data.File, InterfaceType As Type, ParamArray Args As Object()) As DynamicClasses

        Dim Classes As New DynamicClasses
        Dim TypeArr() As Type = GetClassTypesByInterface(File.Dir, File.Name, InterfaceType)
        For Each typ As Type In TypeArr
            Try
                If Args IsNot Nothing AndAlso Args.Length = 1 AndAlso Args(0) Is Nothing Then Args = Nothing
                Dim OneClass As IDynamicClass = CreateInstance(typ, Args)
                Dim NewClass As DynamicClass = New DynamicClass(OneClass)
                Classes.Add(NewClass)
            Catch ex As Exception
                [Do].Msg("DC.GetClassesByInterface: " & typ.ToString, ex)
            End Try
        Next
        Return Classes
    End Function
    Public Function GetClassesByInterface(FilePattern As String, InterfaceType As Type, ParamArray Args As Object()) As DynamicClasses

        Dim Classes As New DynamicClasses
        Dim TypeArr() As Type = GetClassTypesByInterface(FilePattern, InterfaceType)
        For Each typ As Type In TypeArr
            Try
                If Args IsNot Nothing AndAlso Args.Length = 1 AndAlso Args(0) Is Nothing Then Args = Nothing
                Dim OneClass As IDynamicClass = CreateInstance(typ, Args)
                Dim NewClass As DynamicClass = New DynamicClass(OneClass)
                Classes.Add(NewClass)
            Catch ex As Exception
            End Try
        Next
        Return Classes
    End Function
    Public Function GetClassesByName(File As Data.File, ClassName As String, ParamArray Args As Object()) As DynamicClasses

        Dim Classes As New DynamicClasses
        Dim TypeArr() As Type = GetClassTypesByName(File.Dir, File.Name, ClassName)
        For Each typ As Type In TypeArr
            Try
                If Args IsNot Nothing AndAlso Args.Length = 1 AndAlso Args(0) Is Nothing Then Args = Nothing
                Dim OneClass As IDynamicClass = CreateInstance(typ, Args)
                Dim NewClass As DynamicClass = New DynamicClass(OneClass)
                Classes.Add(NewClass)
            Catch ex As Exception
                [Do].Msg("DC.GetClassesByName", ex)
            End Try
        Next
        Return Classes

    End Function
    Public Function GetClassesByName(FilePattern As String, ClassName As String, ParamArray Args As Object()) As DynamicClasses

        Dim Classes As New DynamicClasses
        Dim TypeArr() As Type = GetClassTypesByName(FilePattern, ClassName)
        For Each typ As Type In TypeArr
            Try
                If Args IsNot Nothing AndAlso Args.Length = 1 AndAlso Args(0) Is Nothing Then Args = Nothing
                Dim OneClass As IDynamicClass = CreateInstance(typ, Args)
                Dim NewClass As DynamicClass = New DynamicClass(OneClass)
                Classes.Add(NewClass)
            Catch ex As Exception
            End Try
        Next
        Return Classes

    End Function
    Public Function CreateInstance([Class] As Type, ParamArray Args As Object()) As IDynamicClass
        If Args IsNot Nothing AndAlso Args.Length = 1 AndAlso Args(0) Is Nothing Then Args = Nothing
        Return System.Activator.CreateInstance([Class], Args)
    End Function
    Public Function CreateInstance(File As Data.File, InterfaceType As Type, ParamArray Args As Object()) As IDynamicClass
        Dim Classes As DynamicClasses = GetClassesByInterface(File, InterfaceType, Args)
        If Classes.Count Then Return Classes(0)
        Return Nothing
    End Function
    Public Function CreateInstances(File As Data.File, InterfaceType As Type, ParamArray Args As Object()) As DynamicClasses
        Dim Classes As DynamicClasses = GetClassesByInterface(File, InterfaceType, Args)
        Return Classes
    End Function
    Public Function CreateInstance(FilePattern As String, InterfaceType As Type, ParamArray Args As Object()) As IDynamicClass
        Dim Classes As DynamicClasses = GetClassesByInterface(FilePattern, InterfaceType, Args)
        If Classes.Count Then Return Classes(0)
        Return Nothing
    End Function
    Public Function CreateInstance(File As Data.File, ClassName As String, ParamArray Args As Object()) As IDynamicClass
        Dim Classes As DynamicClasses = GetClassesByName(File, ClassName, Args)
        If Classes.Count Then Return Classes(0)
        Return Nothing
    End Function
    Public Function CreateInstance(FilePattern As String, ClassName As String, ParamArray Args As Object()) As IDynamicClass
        Dim Classes As DynamicClasses = GetClassesByName(FilePattern, ClassName, Args)
        If Classes.Count Then Return Classes(0)
        Return Nothing
    End Function
    Public Function CreateInstance(Of T)([Class] As Type, ParamArray Args As Object()) As T
        Return System.Activator.CreateInstance([Class], Args)
    End Function
#End Region
#Region "Windows Form"
    Public Function GetClassFromTypeArray(ClassName As String, DefaultName As String, InterfaceType As Type, TypeArray() As Type) As DynamicClass
        If ClassName = "" Then
            ClassName = DefaultName
        End If
        If TypeArray Is Nothing Then
            TypeArray = GetClassTypesByInterface("*.Classes*.dll", InterfaceType)
        End If
        Dim Class1 As DynamicClass = GetClassByName(ClassName, DefaultName, TypeArray)
        If Class1 Is Nothing Then
            If ClassName <> DefaultName Then
                Class1 = GetClassByName(DefaultName, DefaultName, TypeArray)
            End If
        End If
        Return Class1
    End Function
    Private Function GetClassByName(ClassName As String, DefaultName As String, TypeArr() As Type) As DynamicClass
        For Each typ As Type In TypeArr
            If typ.FullName.Equals(ClassName, StringComparison.OrdinalIgnoreCase) Then
                Dim OneClass As IDynamicClass = CreateInstance(typ, Nothing)
                Dim NewClass As DynamicClass = New DynamicClass(OneClass)
                Return NewClass
            End If
        Next
        Return Nothing
    End Function
    Public Function SelectDynamicClass(FilePattern As String, DynamicInterface As Type) As DynamicClass

        Dim Classes As DynamicClasses = SelectDynamicClasses(FilePattern, DynamicInterface)
        If Classes.Count > 0 Then Return Classes(0)
        Return Nothing

    End Function
    Public Function SelectDynamicClasses(FilePattern As String, DynamicInterface As Type) As DynamicClasses

        Using Form As New DynamicClassesForm
            Dim Args As DynamicClassArgs = New DynamicClassArgs(DynamicInterface)
            Args.FilePattern = FilePattern
            Form.Fill()
            Form.SetData(Args)
            If Form.ShowDialog = Windows.Forms.DialogResult.OK Then
                Return Form.CheckedClasses
            End If
        End Using
        Return New DynamicClasses

    End Function
#End Region
End Class
End Namespace
