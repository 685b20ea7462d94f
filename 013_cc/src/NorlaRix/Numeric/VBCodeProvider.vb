Imports System.CodeDom.Compiler
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.VisualBasic

Namespace NorlaRix.Numeric
    ''' <summary>
    ''' The VB code provider of the Evaluator. The framework's provider starts a vbc.exe that Mono
    ''' lacks, so this one compiles in the process with the Roslyn VB compiler (Microsoft.CodeAnalysis
    ''' .VisualBasic). Referenced assemblies without a folder are taken from the framework folder, and
    ''' Microsoft.VisualBasic.dll is always referenced, as vbc does.
    ''' </summary>
    Public Class VBCodeProvider
        Inherits Microsoft.VisualBasic.VBCodeProvider

        Public Overrides Function CompileAssemblyFromSource(Options As CompilerParameters, ParamArray Sources As String()) As CompilerResults
            Dim FrameworkDir As String = Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory
            Dim Names As New List(Of String) From {GetType(Object).Assembly.Location, "Microsoft.VisualBasic.dll"}
            For Each Name As String In Options.ReferencedAssemblies
                Names.Add(Name)
            Next
            Dim References As New List(Of MetadataReference)
            For Each Name As String In Names
                If Not IO.Path.IsPathRooted(Name) Then
                    ' Names such as "system.dll" are matched ignoring case, as on Windows.
                    Name = IO.Directory.GetFiles(FrameworkDir).FirstOrDefault(Function(F) IO.Path.GetFileName(F).Equals(Name, StringComparison.OrdinalIgnoreCase))
                End If
                If Name IsNot Nothing AndAlso Not References.OfType(Of PortableExecutableReference).Any(Function(R) R.FilePath = Name) Then References.Add(MetadataReference.CreateFromFile(Name))
            Next
            Dim Kind As OutputKind = If(Options.GenerateExecutable, OutputKind.ConsoleApplication, OutputKind.DynamicallyLinkedLibrary)
            Dim OutName As String = Options.OutputAssembly
            If OutName = "" Then OutName = "Compiled" & Guid.NewGuid.ToString("N") & ".dll"
            Dim Compilation = VisualBasicCompilation.Create(IO.Path.GetFileNameWithoutExtension(OutName), Sources.Select(Function(S) VisualBasicSyntaxTree.ParseText(S)), References,
                                                            New VisualBasicCompilationOptions(Kind, optionStrict:=OptionStrict.Off))
            Dim Results As New CompilerResults(Options.TempFiles)
            Using Stream As New IO.MemoryStream
                Dim Emitted = Compilation.Emit(Stream)
                For Each D As Diagnostic In Emitted.Diagnostics
                    If D.Severity = DiagnosticSeverity.Error OrElse D.Severity = DiagnosticSeverity.Warning Then
                        Dim Position = D.Location.GetLineSpan.StartLinePosition
                        Results.Errors.Add(New CompilerError("", Position.Line + 1, Position.Character + 1, D.Id, D.GetMessage) With {.IsWarning = D.Severity = DiagnosticSeverity.Warning})
                    End If
                Next
                If Emitted.Success Then
                    If Options.GenerateInMemory Then
                        Results.CompiledAssembly = Reflection.Assembly.Load(Stream.ToArray)
                    Else
                        IO.File.WriteAllBytes(OutName, Stream.ToArray)
                        Results.PathToAssembly = IO.Path.GetFullPath(OutName)
                    End If
                End If
            End Using
            Return Results
        End Function

    End Class
End Namespace
