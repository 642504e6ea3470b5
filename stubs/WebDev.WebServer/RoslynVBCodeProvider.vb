' The Visual Basic code provider of the ASP.NET domain the server hosts under Mono. Mono's own
' (Microsoft.VisualBasic.VBCodeProvider) compiles with vbnc, which this machine does not have; this
' one writes the sources ASP.NET gives it (a page, its code file) and compiles them with Roslyn's
' vbc of the .NET SDK, run by dotnet against the running framework's assemblies, as the designer's
' build compiles an application's App_Code. The server registers it for Visual Basic in the served
' folder's Web.config (Program.WithVisualBasicCompiler).
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Public Class RoslynVBCodeProvider
    Inherits Microsoft.VisualBasic.VBCodeProvider

    ' A line of vbc's output that tells of an error or warning: "file.vb(12) : error BC30035: Syntax error."
    Private Shared ReadOnly CompilerLine As New Regex("^(?<file>.*?)\((?<line>\d+)(,(?<column>\d+))?\) ?: (?<kind>error|warning) (?<number>\w+): (?<text>.*)$")

    Private Shared _vbc As String

    Public Overrides Function CompileAssemblyFromDom(ByVal options As CompilerParameters, ByVal ParamArray compilationUnits As CodeCompileUnit()) As CompilerResults
        Dim sources As New List(Of String)
        For Each unit As CodeCompileUnit In compilationUnits
            Using writer As New StringWriter()
                GenerateCodeFromCompileUnit(unit, writer, New CodeGeneratorOptions())
                sources.Add(writer.ToString())
            End Using
        Next
        Return CompileAssemblyFromSource(options, sources.ToArray())
    End Function

    Public Overrides Function CompileAssemblyFromSource(ByVal options As CompilerParameters, ByVal ParamArray sources As String()) As CompilerResults
        Dim files As New List(Of String)
        For Each source As String In sources
            Dim file As String = options.TempFiles.AddExtension(files.Count & ".vb")
            System.IO.File.WriteAllText(file, source, Encoding.UTF8)
            files.Add(file)
        Next
        Return CompileAssemblyFromFile(options, files.ToArray())
    End Function

    Public Overrides Function CompileAssemblyFromFile(ByVal options As CompilerParameters, ByVal ParamArray fileNames As String()) As CompilerResults
        Dim results As New CompilerResults(options.TempFiles)
        If String.IsNullOrEmpty(options.OutputAssembly) Then
            options.OutputAssembly = options.TempFiles.AddExtension(If(options.GenerateExecutable, "exe", "dll"), Not options.GenerateInMemory)
        End If
        Dim arguments As New StringBuilder()
        arguments.AppendLine(If(options.GenerateExecutable, "/target:exe", "/target:library"))
        arguments.AppendLine("/out:""" & options.OutputAssembly & """")
        If options.IncludeDebugInformation Then arguments.AppendLine("/debug+")
        If options.TreatWarningsAsErrors Then arguments.AppendLine("/warnaserror+")
        If options.WarningLevel = 0 Then arguments.AppendLine("/nowarn")
        If Not String.IsNullOrEmpty(options.MainClass) Then arguments.AppendLine("/main:" & options.MainClass)
        For Each reference As String In options.ReferencedAssemblies
            arguments.AppendLine("/reference:""" & reference & """")
        Next
        For Each resource As String In options.EmbeddedResources
            arguments.AppendLine("/resource:""" & resource & """")
        Next
        For Each resource As String In options.LinkedResources
            arguments.AppendLine("/linkresource:""" & resource & """")
        Next
        If Not String.IsNullOrEmpty(options.CompilerOptions) Then arguments.AppendLine(options.CompilerOptions)
        For Each file As String In fileNames
            arguments.AppendLine("""" & file & """")
        Next
        Dim responseFile As String = options.TempFiles.AddExtension("rsp")
        File.WriteAllText(responseFile, arguments.ToString())

        Dim vbc As String = FindCompiler()
        If vbc Is Nothing Then
            results.Errors.Add(New CompilerError("", 0, 0, "", "No Visual Basic compiler was found: Roslyn's vbc.dll of a .NET SDK that dotnet lists."))
            results.NativeCompilerReturnValue = 1
            Return results
        End If
        Dim info As New ProcessStartInfo("dotnet", """" & vbc & """ -nologo -sdkpath:""" & Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory().TrimEnd(Path.DirectorySeparatorChar) & """ @""" & responseFile & """")
        info.UseShellExecute = False
        info.CreateNoWindow = True
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Using compiler As Process = Process.Start(info)
            Dim errorReader As Threading.Tasks.Task(Of String) = compiler.StandardError.ReadToEndAsync()
            Dim output As String = compiler.StandardOutput.ReadToEnd() & vbLf & errorReader.Result
            compiler.WaitForExit()
            results.NativeCompilerReturnValue = compiler.ExitCode
            For Each line As String In output.Split(ControlChars.Lf)
                line = line.TrimEnd()
                If line = "" Then Continue For
                results.Output.Add(line)
                Dim found As Match = CompilerLine.Match(line)
                If found.Success Then
                    Dim compilerError As New CompilerError(found.Groups("file").Value, Integer.Parse(found.Groups("line").Value), If(found.Groups("column").Success, Integer.Parse(found.Groups("column").Value), 0), found.Groups("number").Value, found.Groups("text").Value)
                    compilerError.IsWarning = found.Groups("kind").Value = "warning"
                    results.Errors.Add(compilerError)
                End If
            Next
        End Using
        If results.NativeCompilerReturnValue = 0 AndAlso File.Exists(options.OutputAssembly) Then
            results.PathToAssembly = options.OutputAssembly
        ElseIf Not results.Errors.HasErrors Then
            ' An error vbc told in no line of the usual form still fails the compilation.
            results.Errors.Add(New CompilerError("", 0, 0, "", String.Join(Environment.NewLine, results.Output.Cast(Of String)())))
        End If
        Return results
    End Function

    ''' <summary>
    ''' vbc.dll of the newest .NET SDK that dotnet lists (its Roslyn/bincore folder), as the
    ''' designer's build finds it; Nothing when there is none.
    ''' </summary>
    Private Shared Function FindCompiler() As String
        If _vbc IsNot Nothing Then Return _vbc
        Dim info As New ProcessStartInfo("dotnet", "--list-sdks")
        info.UseShellExecute = False
        info.CreateNoWindow = True
        info.RedirectStandardOutput = True
        Try
            Using lister As Process = Process.Start(info)
                ' Each line is "<version> [<sdk folder>]", the newest last.
                For Each line As String In lister.StandardOutput.ReadToEnd().Split(ControlChars.Lf)
                    line = line.Trim()
                    Dim open As Integer = line.IndexOf("["c)
                    If open > 0 AndAlso line.EndsWith("]") Then
                        Dim compiler As String = Path.Combine(line.Substring(open + 1, line.Length - open - 2), line.Substring(0, open).Trim(), "Roslyn", "bincore", "vbc.dll")
                        If File.Exists(compiler) Then _vbc = compiler
                    End If
                Next
                lister.WaitForExit()
            End Using
        Catch ex As ComponentModel.Win32Exception
            ' no dotnet on the PATH
        End Try
        Return _vbc
    End Function

End Class
