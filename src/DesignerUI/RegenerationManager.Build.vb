Imports System.IO
Imports System.Threading

Namespace DesignerUI

''' <summary>
''' The build and run engine of the main window: Build, Rebuild All, Run, Run Current Page and the
''' Application Wizard's Build and Run. A build generates the application's classes through the
''' code generator, then compiles the application with its CompileApplication.rsp (the .NET
''' command-line compiler of its language) or, without one, its solution (msbuild or xbuild).
''' </summary>
Partial Friend Class RegenerationManager

    Private Const ResponseFileName As String = "CompileApplication.rsp"

    ''' <summary>
    ''' Runs the application, or startPage when one is given. With GenerateOnRun set it is built
    ''' first, and a failed build is not run.
    ''' </summary>
    Friend Shared Sub ReopenProject(ByVal run As Boolean, ByVal startPage As String)
        If Designer.DesignerSettings.Current.GenerateOnRun Then
            StartBuild(run, False, startPage)
        ElseIf run Then
            Browse(startPage)
        End If
    End Sub

    ''' <summary>
    ''' The build of the Build and Run menus: it runs on a thread of its own, as the Application
    ''' Wizard's build does, registered as the one Build > Cancel ends. The build dialog shows
    ''' its steps when View > Always Show Generating Application Dialog is checked, and the
    ''' Output pane its messages. regenerateAll and run as in OpenOrCreateProject; the
    ''' application's RegenerateAll setting is cleared when the build has ended.
    ''' </summary>
    Friend Shared Function StartBuild(ByVal run As Boolean, ByVal regenerateAll As Boolean, ByVal startPage As String) As Thread
        Dim mainWindow As Main.MainForm = Main.MainForm.Instance
        Dim buildDlg As Designer.BuildProgressForm = Nothing
        mainWindow.statusManager.AutoShowMessageWindow = True
        mainWindow.objOutputArea.Clear()
        If Designer.DesignerSettings.Current.ViewBuildDialog Then
            buildDlg = New Designer.BuildProgressForm()
            buildDlg.Show(mainWindow)
        End If
        Dim worker As New Thread(Sub() RunBuild(run, regenerateAll, startPage, mainWindow, buildDlg))
        worker.Name = "Build" & CStr(Designer.DesignerUtilities.NextCallNumber(False))
        worker.IsBackground = True
        BuildMenuHandler.CancelableThread = worker
        worker.Start()
        Return worker
    End Function

    Private Shared Sub RunBuild(ByVal run As Boolean, ByVal regenerateAll As Boolean, ByVal startPage As String, ByVal mainWindow As Main.MainForm, ByVal buildDlg As Designer.BuildProgressForm)
        Dim success As Boolean = False
        Try
            success = OpenOrCreateProject(run, regenerateAll, False, True, startPage, Designer.DesignerSettings.Current.UsePreCompilation, mainWindow, buildDlg, Nothing, False, True)
        Catch ex As ThreadAbortException
            ' Build > Cancel: OpenOrCreateProject has reported it.
            Thread.ResetAbort()
        Finally
            If regenerateAll Then
                Designer.DesignerApplicationSettings.Current.RegenerateAll = False
            End If
            If BuildMenuHandler.CancelableThread Is Thread.CurrentThread Then
                BuildMenuHandler.CancelableThread = Nothing
            End If
            If Not IsNothing(buildDlg) Then
                buildDlg.BuildFinished(success)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the open application and returns whether the build succeeded.
    ''' run: on success, open startPage (or the application's default page) in the browser.
    ''' regenerateAll: every generated file is written again, not only the out-of-date ones (also
    ''' when the application's RegenerateAll setting is on).
    ''' skipGeneration: only compile. compile: compile after generating.
    ''' usePreCompilation: on success, every page of the application is requested once so the
    ''' web server compiles it before the user opens it.
    ''' buildDlg: shows the build steps. done is set when the build has ended.
    ''' showErrorsDialog: a failed build is also reported in a message box over owner.
    ''' raiseBuildEvents: the main window's BuildStart and BuildComplete are raised.
    ''' </summary>
    Friend Shared Function OpenOrCreateProject(ByVal run As Boolean, ByVal regenerateAll As Boolean, ByVal skipGeneration As Boolean, ByVal compile As Boolean, ByVal startPage As String, ByVal usePreCompilation As Boolean, ByVal owner As Form, ByVal buildDlg As Designer.BuildProgressForm, ByVal done As AutoResetEvent, ByVal showErrorsDialog As Boolean, ByVal raiseBuildEvents As Boolean) As Boolean
        Dim success As Boolean = False
        Dim failure As String = Nothing
        Cancelled = False
        Designer.DesignerCache.BuildInProgress = True
        If raiseBuildEvents Then
            CallOnMainForm(New Main.BuildStartCallback(AddressOf Main.MainForm.Instance.RaiseBuildStartEventHandle), Nothing)
        End If
        If Not IsNothing(buildDlg) Then
            _buildDialog = buildDlg
        End If
        Try
            Dim appDir As String = Designer.SharedUtils.GetApplicationDirectory()
            If appDir Is Nothing OrElse appDir = "" OrElse Not Directory.Exists(appDir) Then
                Throw New ApplicationException("No application is open.")
            End If
            If Not skipGeneration Then
                Dim regenerateIfOlder As DateTime = DateTime.Now
                If regenerateAll OrElse Designer.DesignerApplicationSettings.Current.RegenerateAll Then
                    regenerateIfOlder = DateTime.MaxValue
                End If
                Post(Designer.MessageHub.MessageLevel.Information, "Generating application code...")
                Dim section As New Designer.SectionHandler(AddressOf OnBuildStep)
                Dim increment As Designer.BuildProgressForm.IncrementHandler = Nothing
                If Not IsNothing(buildDlg) Then
                    increment = buildDlg.IncrementCallback
                End If
                Designer.CodeFileGenerator.CountOutOfDateFiles(GetTableNames(), regenerateIfOlder, True, section, increment)
                ' The pages: each layout of the application's folders with its definition beside it.
                Dim pageGenerator As New Designer.CodeGenerator.XslCodeGenerator()
                pageGenerator.LanguageValue = Designer.DesignerContext.GetCodeLanguage()
                If pageGenerator.LanguageValue = System.Management.CodeLanguage.VB Then Designer.CodeGenerator.XslCodeGenerator.LoadVisualBasicTransform() Else Designer.CodeGenerator.XslCodeGenerator.LoadPageTransform()
                Designer.ComponentTreeScanner.ScanRoot(pageGenerator, regenerateIfOlder, section, increment)
            End If
            If Cancelled Then
                Throw New ApplicationException("The build was cancelled.")
            End If
            If compile Then
                CompileApplication(appDir)
            End If
            success = True
            Post(Designer.MessageHub.MessageLevel.Success, "Build completed successfully.")
        Catch ex As Exception
            failure = ex.Message
            If Cancelled OrElse TypeOf ex Is ThreadAbortException Then
                failure = "The build was cancelled."
            End If
        Finally
            ' Said here, not in the Catch: Build > Cancel aborts this thread, and an abort waits
            ' for a Finally but may land anywhere in a Catch, also before failure is set.
            If Not success Then
                Post(Designer.MessageHub.MessageLevel.Warning, "Build failed: " & If(failure, "The build was cancelled."))
            End If
            _buildDialog = Nothing
            Designer.DesignerCache.BuildInProgress = False
            If raiseBuildEvents Then
                CallOnMainForm(New Main.BuildCompleteCallback(AddressOf Main.MainForm.Instance.RaiseBuildCompleteEventHandle), New Object() {Nothing, New Main.BuildCompleteEventArg(success)})
            End If
            If Not IsNothing(done) Then
                done.Set()
            End If
        End Try

        If Not success Then
            If showErrorsDialog Then
                MessageBox.Show(owner, "The application could not be built: " & failure, "Build", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            Return False
        End If
        If usePreCompilation Then
            Dim precompiler As New Thread(New ThreadStart(AddressOf PrecompilePages))
            precompiler.IsBackground = True
            precompiler.Priority = ThreadPriority.Lowest
            precompiler.Start()
        End If
        If run Then
            Browse(startPage)
        End If
        Return True
    End Function

    Private Shared _buildDialog As Designer.BuildProgressForm

    Private Shared Sub OnBuildStep(ByVal sender As Object, ByVal e As Designer.StatusMessageEventArgs)
        Designer.MessageHub.Instance.Notified(e)
        If Not IsNothing(_buildDialog) Then
            _buildDialog.HandleBuildStep(e, Designer.BuildProgressForm.Increment.CodeFile)
        End If
    End Sub

    ''' <summary>The message goes to the Output pane, and to the build dialog while one shows.</summary>
    Private Shared Sub Post(ByVal level As Designer.MessageHub.MessageLevel, ByVal message As String)
        Designer.MessageHub.PostMessage(level, message, Designer.MessageHub.MessagePriority.High, False)
        Dim buildDlg As Designer.BuildProgressForm = _buildDialog
        If Not IsNothing(buildDlg) Then
            buildDlg.HandleBuildStep(New Designer.StatusMessageEventArgs(message, level, Designer.MessageHub.MessagePriority.High), Designer.BuildProgressForm.Increment.None)
        End If
    End Sub

    Private Shared Sub CallOnMainForm(ByVal method As [Delegate], ByVal args As Object())
        Dim form As Main.MainForm = Main.MainForm.Instance
        If form.InvokeRequired Then
            form.Invoke(method, args)
        Else
            method.DynamicInvoke(args)
        End If
    End Sub

    Private Shared Function GetTableNames() As String()
        Dim names As New ArrayList
        Dim tables As Designer.Schema.TableDefinition2() = Designer.DesignerContext.GetLinkedTables()
        If Not IsNothing(tables) Then
            For Each table As Designer.Schema.TableDefinition2 In tables
                names.Add(table.GetTableName())
            Next
        End If
        Return CType(names.ToArray(GetType(String)), String())
    End Function

    ''' <summary>
    ''' Compiles the application with its response file, or builds its solution when it has
    ''' none. Throws with the reason when no compiler is installed or the compiler reports errors.
    ''' </summary>
    Private Shared Sub CompileApplication(ByVal appDir As String)
        Dim program As String
        Dim arguments As String
        If File.Exists(Path.Combine(appDir, ResponseFileName)) Then
            Dim isCSharp As Boolean = Designer.DesignerContext.GetCodeLanguage() = System.Management.CodeLanguage.CSharp
            arguments = "@" & ResponseFileName
            If isCSharp Then
                program = FindProgram(New String() {"csc.exe", "csc", "mcs"})
            Else
                program = FindProgram(New String() {"vbc.exe", "vbc", "vbnc"})
                If program Is Nothing Then
                    ' No vbc for Mono: Roslyn's vbc of the .NET SDK, run by dotnet, against the
                    ' assemblies of the framework the designer runs on.
                    Dim roslyn As String = FindSdkCompiler("vbc.dll")
                    If Not roslyn Is Nothing Then
                        program = FindProgram(New String() {"dotnet.exe", "dotnet"})
                        arguments = """" & roslyn & """ -nologo -sdkpath:""" & System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory().TrimEnd(Path.DirectorySeparatorChar) & """ " & arguments
                    End If
                End If
            End If
            If program Is Nothing Then
                Throw New ApplicationException("No " & IIf(isCSharp, "C# (csc)", "Visual Basic (vbc)").ToString() & " compiler was found in the .NET Framework folder, the .NET SDK or on the PATH.")
            End If
            ' The response file may write its assembly to Temp, the folder of compilation results.
            Directory.CreateDirectory(Path.Combine(appDir, Designer.ApplicationProjectBuilder.TempFolder))
        Else
            Dim solutions() As String = Directory.GetFiles(appDir, "*.sln")
            If solutions.Length = 0 Then
                Throw New ApplicationException("Neither " & ResponseFileName & " nor a solution file was found in " & appDir & ".")
            End If
            program = FindProgram(New String() {"msbuild.exe", "msbuild", "xbuild"})
            If program Is Nothing Then
                Throw New ApplicationException("Neither msbuild nor xbuild was found to build " & solutions(0) & ".")
            End If
            arguments = """" & solutions(0) & """"
        End If

        Post(Designer.MessageHub.MessageLevel.Information, "Compiling: " & program & " " & arguments)
        Dim info As New ProcessStartInfo(program, arguments)
        info.WorkingDirectory = appDir
        info.UseShellExecute = False
        info.CreateNoWindow = True
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Using compiler As Process = Process.Start(info)
            _compiler = compiler
            Dim errorReader As System.Threading.Tasks.Task(Of String) = compiler.StandardError.ReadToEndAsync()
            Dim outputText As String = compiler.StandardOutput.ReadToEnd()
            Dim errorText As String = errorReader.Result
            compiler.WaitForExit()
            _compiler = Nothing
            For Each line As String In (outputText & vbLf & errorText).Split(ControlChars.Lf)
                If line.Trim() <> "" Then
                    ' Its errors and warnings ("File.vb(12) : error BC30182: ...") are the build dialog's too.
                    Dim kind As String = System.Text.RegularExpressions.Regex.Match(line, ": (error|warning) \w+: ").Groups(1).Value
                    Post(If(kind = "error", Designer.MessageHub.MessageLevel.InternalError, If(kind = "warning", Designer.MessageHub.MessageLevel.Warning, Designer.MessageHub.MessageLevel.Information)), line.TrimEnd())
                End If
            Next
            If Cancelled Then
                Throw New ApplicationException("The build was cancelled.")
            End If
            If compiler.ExitCode <> 0 Then
                Throw New ApplicationException(Path.GetFileName(program) & " ended with exit code " & compiler.ExitCode & ".")
            End If
        End Using
    End Sub

    ''' <summary>The compiler process of the running build; Cancel ends it.</summary>
    Private Shared _compiler As Process

    ''' <summary>Ends the compiler of the running build, if it runs.</summary>
    Private Shared Sub EndCompiler()
        Dim compiler As Process = _compiler
        Try
            If Not compiler Is Nothing AndAlso Not compiler.HasExited Then compiler.Kill()
        Catch ex As InvalidOperationException
            ' it has just ended
        End Try
    End Sub

    ''' <summary>
    ''' A compiler of the newest .NET SDK that dotnet lists (its Roslyn\bincore folder), or
    ''' Nothing when there is no SDK.
    ''' </summary>
    Private Shared Function FindSdkCompiler(ByVal name As String) As String
        Dim dotnet As String = FindProgram(New String() {"dotnet.exe", "dotnet"})
        If dotnet Is Nothing Then Return Nothing
        Dim found As String = Nothing
        Dim info As New ProcessStartInfo(dotnet, "--list-sdks")
        info.UseShellExecute = False
        info.CreateNoWindow = True
        info.RedirectStandardOutput = True
        Using lister As Process = Process.Start(info)
            ' Each line is "<version> [<sdk folder>]", the newest last.
            For Each line As String In lister.StandardOutput.ReadToEnd().Split(ControlChars.Lf)
                line = line.Trim()
                Dim open As Integer = line.IndexOf("["c)
                If open > 0 AndAlso line.EndsWith("]") Then
                    Dim sdk As String = Path.Combine(line.Substring(open + 1, line.Length - open - 2), line.Substring(0, open).Trim())
                    Dim compiler As String = Path.Combine(Path.Combine(Path.Combine(sdk, "Roslyn"), "bincore"), name)
                    If File.Exists(compiler) Then found = compiler
                End If
            Next
            lister.WaitForExit()
        End Using
        Return found
    End Function

    ''' <summary>
    ''' The first of the names found in the running framework's folder or on the PATH, or Nothing.
    ''' </summary>
    Private Shared Function FindProgram(ByVal names As String()) As String
        Dim folders As New ArrayList
        folders.Add(System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory())
        Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
        If Not IsNothing(searchPath) Then
            folders.AddRange(searchPath.Split(Path.PathSeparator))
        End If
        For Each name As String In names
            For Each folder As String In folders
                If folder <> "" AndAlso File.Exists(Path.Combine(folder, name)) Then
                    Return Path.Combine(folder, name)
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens startPage, or the application's start page, in the browser. With Run Using
    ''' Development Web Server the server is started on the application's folder first, as the
    ''' troubleshooting wizard starts it; when it does not keep running the page is not opened.
    ''' </summary>
    Friend Shared Sub Browse(ByVal startPage As String)
        If Not Designer.DesignerSettings.Current.RunUsingIIS Then
            If Not Designer.DesignerMode.IsWebServerRunning() AndAlso Not Designer.DesignerMode.IsWebServerStarting() Then
                Designer.DesignerMode.StartWebServer(True)
            End If
            If Not Designer.DesignerMode.IsWebServerRunning() Then
                Post(Designer.MessageHub.MessageLevel.Warning, "The application was not opened: the development web server is not running.")
                Return
            End If
        End If
        Dim url As String = startPage

        If url Is Nothing OrElse url = "" Then
            url = Designer.DesignerContext.BuildApplicationUrl()
        End If
        If Not url Is Nothing AndAlso url <> "" Then
            ' The browser (or the box that says none opened) belongs to the window's thread.
            CallOnMainForm(New Action(Of String)(AddressOf WebBrowserUtils.Browse), New Object() {url})
        End If

    End Sub

    ''' <summary>
    ''' Requests every page of the application once through its web server.
    ''' </summary>
    Private Shared Sub PrecompilePages()
        Try
            Dim baseUri As New Uri(Designer.DesignerContext.BuildApplicationRootUrl())
            For Each page As String In Designer.PagePrecompiler.GetPageList("1")
                BaseClasses.Utils.NetUtils.TestUrl(New Uri(baseUri, page).ToString(), True, 1000 * 60 * 60, "", Nothing)
            Next
        Catch ex As Exception
            ' the pages are compiled on first use instead
        End Try
    End Sub

End Class

End Namespace
