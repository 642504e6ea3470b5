' Runs stored-procedure regeneration on a background thread and checks ASP.NET registration with
' IIS. Start resets the shared result flags, marks a build in progress and launches
' AlterPrepToMigrate. That method walks each linked table, runs its .sql scripts in GO-separated
' batches through InstallTableProcedures, and reports through Report and Callback. It then clears
' the running flags and sets the caller's AutoResetEvent. Cancel only raises a flag read before
' each script, and since all state is Shared, a new Start overwrites the previous run's results.
' CheckIisRegistration is independent: it registers ASP.NET, scriptmaps and client scripts as
' needed behind a wait dialog.
Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace DesignerUI


Partial Friend Class RegenerationManager

    ' Handle the signal indicating that the regeneration has completed
    Friend Shared CompletionSignal As AutoResetEvent

    ''' <summary>
    ''' Outcome flags of the last run, all reset by Start. ErrorOccurred follows an exception,
    ''' Pending with IsStopped follows a cancel, and Regenerated follows success or a run with no
    ''' tables. The no-stored-procedures exit leaves all of them False.
    ''' </summary>
    Friend Shared ErrorOccurred As Boolean
    Friend Shared Pending As Boolean
    Friend Shared Regenerated As Boolean

    ''' <summary>
    ''' Holds the user-facing summary. It is Nothing from Start until the worker reaches an outcome.
    ''' </summary>
    Friend Shared StatusMessage As String

    ''' <summary>
    ''' Cleared by the worker as its first step, so only a Cancel made after the worker has begun
    ''' stops the run.
    ''' </summary>
    Friend Shared Cancelled As Boolean
    Friend Shared IsStopped As Boolean
    ''' <summary>
    ''' Set in the worker's Finally, so it becomes True on every outcome.
    ''' </summary>
    Friend Shared ResultLogged As Boolean

    ''' <summary>
    ''' When this is Nothing, Report falls back to Post.
    ''' </summary>
    Friend Shared ProgressReporter As Designer.SectionHandler
    ''' <summary>
    ''' Called once per installed script when it is not Nothing.
    ''' </summary>
    Friend Shared Callback As Designer.BuildProgressForm.IncrementHandler
    Friend Shared WorkerThread As Thread
    Friend Shared Regenerator As Designer.BuildProgressForm

    ''' <summary>
    ''' Set and cleared by the worker and exposed as InProgress. Start does not set it, so it can
    ''' still read False just after Start returns.
    ''' </summary>
    Friend Shared IsRunning As Boolean = False
    Friend Shared AutoStart As Boolean = True

    ''' <summary>
    ''' Cleared by Start. The worker appends the full path of each script whose batches all ran.
    ''' </summary>
    Friend Shared LogEntries As ArrayList = New ArrayList

#Region " Public Interface: Module Accessors "

    Friend Shared Property InProgress() As Boolean
        Get
            Return IsRunning
        End Get
        Set(ByVal Value As Boolean)
            IsRunning = Value
        End Set
    End Property

    Friend Shared Property MigrationThread() As Thread
        Get
            Return WorkerThread
        End Get
        Set(ByVal Value As Thread)
            WorkerThread = Value
        End Set
    End Property

    Friend Shared ReadOnly Property SingletonMigrationSyncher() As Designer.BuildProgressForm
        Get
            Return Regenerator
        End Get
    End Property

    ''' <summary>
    ''' Stops the running build (its compiler is ended) and the stored procedure regeneration
    ''' (the Cancel button of the build dialog, Build > Cancel).
    ''' </summary>
    Friend Shared Sub Cancel()
        ' The flag is set first. InstallTableProcedures checks it only before each script, so the
        ' script being run completes all its batches.
        Cancelled = True
        EndCompiler()
    End Sub


#End Region

    ' Begin a new thread that does the work behind the wizard
    Friend Shared Sub Start(ByVal eventToSignalWhenComplete As AutoResetEvent, ByVal sectionHandler As Designer.SectionHandler, ByVal progressHandler As Designer.BuildProgressForm.IncrementHandler)

        ' Sets BuildProgressNotifier's shared DialogsSuppressed flag, through
        ' AllowEventsInSameThread, before the run starts.
        BuildProgressNotifier.AllowEventsInSameThread = True

        ' Each outcome field is reset so the previous run's results do not carry into this one.
        ' Cancelled and IsRunning are left for the worker to reset.
        CompletionSignal = eventToSignalWhenComplete
        IsStopped = False
        ErrorOccurred = False
        Pending = False
        Regenerated = False

        StatusMessage = Nothing

        ResultLogged = False
        ProgressReporter = sectionHandler
        Callback = progressHandler

        WorkerThread = New Thread(New ThreadStart(AddressOf AlterPrepToMigrate))
        ' Each thread gets a numbered name from NextCallNumber, so successive runs can be told
        ' apart.
        WorkerThread.Name = "StartStoredProceduredRegeneration" & CStr(Designer.DesignerUtilities.NextCallNumber(False))

        LogEntries.Clear()

        ' Marked before the thread starts so the busy state is visible at once; the worker's
        ' Finally clears it.
        Designer.DesignerCache.BuildInProgress = True
        WorkerThread.Start()

    End Sub

    ''' <summary>
    ''' The worker of Start (Build, Regenerate Stored Procedures): installs again, in the database of
    ''' each linked table, the stored procedures generated for it (the .sql files of the
    ''' application's StoredProcedures\table folder). Regenerated is set when every script ran;
    ''' ErrorOccurred and StatusMessage tell of a failure; IsStopped and Pending of a cancelled run,
    ''' with scripts left to run. CompletionSignal is set when it ends, however it ends.
    ''' </summary>
    Private Shared Sub AlterPrepToMigrate()
        IsRunning = True
        Cancelled = False
        Try
            ' Returning here still runs Finally, so the caller's event is set, but Regenerated
            ' stays False and no error is flagged.
            If Not Designer.DesignerContext.ShouldGenerateAnyStoredProcedures() Then
                StatusMessage = "This application does not use stored procedures."
                Report(Designer.MessageHub.MessageLevel.Information, StatusMessage)
                Return
            End If
            Report(Designer.MessageHub.MessageLevel.Information, "Regenerating stored procedures...")
            Dim tables As Designer.Schema.TableDefinition2() = Designer.DesignerContext.GetLinkedTables()
            ' A Nothing table list is treated as empty and counts as success.
            If Not IsNothing(tables) Then
                For Each table As Designer.Schema.TableDefinition2 In tables
                    ' False means a cancel was seen. Tables after this one are not touched, while
                    ' scripts already run stay installed.
                    If Not InstallTableProcedures(table) Then
                        IsStopped = True
                        Pending = True
                        StatusMessage = "The stored procedure regeneration was cancelled."
                        Report(Designer.MessageHub.MessageLevel.Warning, StatusMessage)
                        Return
                    End If
                Next
            End If
            Regenerated = True
            StatusMessage = "Stored procedures regenerated successfully."
            Report(Designer.MessageHub.MessageLevel.Success, StatusMessage)
        Catch ex As ThreadAbortException
            IsStopped = True
            Pending = True
            StatusMessage = "The stored procedure regeneration was cancelled."
        Catch ex As Exception
            ' Any other exception, including one from ExecuteSql in a single batch, ends the whole
            ' run; earlier scripts stay installed.
            ErrorOccurred = True
            StatusMessage = ex.Message
            Report(Designer.MessageHub.MessageLevel.Warning, "Stored procedure regeneration failed: " & ex.Message)
        Finally
            ' All flags are settled before CompletionSignal.Set, so a thread woken by the event
            ' reads final values.
            ResultLogged = True
            Designer.DesignerCache.BuildInProgress = False
            IsRunning = False
            If Not IsNothing(CompletionSignal) Then
                CompletionSignal.Set()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the table's scripts on its connection, each GO-separated batch as one command.
    ''' Returns False when cancelled before the last one.
    ''' </summary>
    Private Shared Function InstallTableProcedures(ByVal table As Designer.Schema.TableDefinition2) As Boolean
        Dim folder As String = Designer.DesignerUtilities.GetStoredProceduresPath(table.GetTableName(), Nothing)
        ' A table without a script folder or without a connection is skipped and counts as
        ' success.
        If Not Directory.Exists(folder) OrElse IsNothing(table.Connection) Then
            Return True
        End If
        Dim scripts As String() = Directory.GetFiles(folder, "*.sql")
        ' Sorted by full path with the default string comparer, so scripts run in name order:
        ' 01_Insert.sql runs before 02_Update.sql.
        Array.Sort(scripts)
        For Each script As String In scripts
            If Cancelled Then
                Return False
            End If
            Report(Designer.MessageHub.MessageLevel.Information, "Installing " & Path.GetFileNameWithoutExtension(script))
            ' Multiline makes ^ and $ match at each line, so only a line holding GO alone, in any
            ' case and with optional surrounding whitespace, splits the file. CREATE PROC a, then
            ' a GO line, then CREATE PROC b gives two batches. A line starting GOTO does not
            ' split, because only whitespace may follow GO before the line ends.
            For Each batch As String In Regex.Split(File.ReadAllText(script), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                ' Blank pieces, such as the one after a trailing GO line, are not sent.
                If batch.Trim() <> "" Then
                    Designer.CodeGenerator.StoredProcedureInstaller.ExecuteSql(batch, table.Connection.ConnectionName)
                End If
            Next
            ' Recorded only after every batch of the script ran without an exception.
            LogEntries.Add(script)
            If Not IsNothing(Callback) Then
                Callback(Designer.BuildProgressForm.Increment.StoreProcedure)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Messages go to ProgressReporter, with a Nothing sender and High priority, when one was
    ''' passed to Start; otherwise they go to Post.
    ''' </summary>
    Private Shared Sub Report(ByVal level As Designer.MessageHub.MessageLevel, ByVal message As String)
        If IsNothing(ProgressReporter) Then
            Post(level, message)
        Else
            ProgressReporter(Nothing, New Designer.StatusMessageEventArgs(message, level, Designer.MessageHub.MessagePriority.High))
        End If
    End Sub

    Friend Shared Sub DisableLeaseTime()
        ' A zero lease time makes remoting leases created afterwards never expire.
        System.Runtime.Remoting.Lifetime.LifetimeServices.LeaseTime = TimeSpan.Zero
    End Sub

    ''' <summary>
    ''' Returns True when ASP.NET is not in use or when the registration and scriptmap checks pass.
    ''' Returns False when registration or scriptmap repair fails, or when the virtual directory or
    ''' application folder is unknown. A wait dialog opens the first time any repair is needed and
    ''' is closed before returning.
    ''' </summary>
    Friend Shared Function CheckIisRegistration() As Boolean

        If Not Designer.DesignerMode.UseAspnet() Then
            ' Thats all folks, since we arent using aspnet
            Return True
        End If

        Dim appDirName As String
        Dim virtDirName As String
        Dim aspnetRegIISReturnCode As Integer
        ' Fixed at Net20 and used only for the IsVersionCorrect check.
        Dim iisVersion As Designer.DesignerSettings.WhichFrameworkVersion = Designer.DesignerSettings.WhichFrameworkVersion.Net20
        Dim doesukExist As Boolean
        Dim message As String

        ' Setup a flag which tells the end that the wait dialog was opened and we need to call Close again
        Dim haveCalledOpenAlready As Boolean = False

        Dim regIISOption As Designer.DesignerMode.AspNetRegIISOption
        Dim iis_virt_dir As String
        Dim aspnetdirstr As String
        Dim waitdialog As ProgressDialog

        ' Registration runs only when the settings do not mark it as checked and
        ' IsAspNetRegistered reports False. AndAlso skips the registry check entirely once the
        ' setting is True.
        If Not Designer.DesignerSettings.Current.AspnetRegistrationChecked AndAlso Not Designer.DesignerMode.IsAspNetRegistered(doesukExist) Then
            waitdialog = Nothing
            MenuStateManager.WaitOpen(waitdialog)
            haveCalledOpenAlready = True
            regIISOption = Designer.DesignerMode.AspNetRegIISOption.InstallAndUpdateScriptmaps
            ' The register-only option replaces the default install-and-update-scriptmaps option
            ' when IsRegisterOnlyRequired reports True.
            If Designer.DesignerMode.IsRegisterOnlyRequired() Then
                regIISOption = Designer.DesignerMode.AspNetRegIISOption.InstallRegisterOnly
            End If
            Designer.DesignerMode.RegisterASPNET(regIISOption, Nothing, True, aspnetRegIISReturnCode, False)
            ' A non-zero return code from RegisterASPNET counts as failure, here and in the later
            ' calls.
            If aspnetRegIISReturnCode <> 0 Then
                message = "Unable to register ASP.NET with IIS.  Please check the .NET Framework documentation for ""aspnet_regiis.exe -i"" and try running this by hand in a command window."
                Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.Warning, message, Designer.MessageHub.MessagePriority.High, False)
                If haveCalledOpenAlready = True Then
                    MenuStateManager.WaitClose()
                End If
                Return False
            End If
        End If

        virtDirName = Designer.DesignerContext.GetAppVirtualDirectory()

        appDirName = Designer.SharedUtils.GetApplicationDirectory()

        ' Check if scriptmaps are consistent with what is expected.
        ' if not, register the scriptmaps using aspnet_regiis and
        ' check one more time.

        If virtDirName IsNot Nothing AndAlso appDirName IsNot Nothing Then
            If Not Designer.DesignerMode.CheckScriptmapConsistency(virtDirName, appDirName) Then
                ' The wait dialog is opened lazily, only if the registration step above has not
                ' already opened it.
                If haveCalledOpenAlready = False Then
                    waitdialog = Nothing
                    MenuStateManager.WaitOpen(waitdialog)
                    haveCalledOpenAlready = True
                End If
                aspnetdirstr = Designer.DesignerMode.ASPNETDirectory()
                iis_virt_dir = Designer.VirtualDirectoryManager.GetIISPath(aspnetdirstr, "1", Designer.DesignerContext.GetAppVirtualDirectory())
                ' The virtDirName is the full path '/LM/W3SVC/.....'.  aspnet_regiis obviously doesn't need the /LM/W3SVC part so doesn't know what to do with it,
                ' so let's chop it off.
                iis_virt_dir = iis_virt_dir.Substring(iis_virt_dir.IndexOf("W3SVC"))
                ' For example, an IIS path of /LM/W3SVC/1/Root/Shop is passed on as
                ' W3SVC/1/Root/Shop.
                Designer.DesignerMode.RegisterASPNET(Designer.DesignerMode.AspNetRegIISOption.InstallScriptmaps, iis_virt_dir, True, aspnetRegIISReturnCode, False)
                If aspnetRegIISReturnCode <> 0 Then
                    ' try again without the -norecurse argument. This is because that argument is not supported on some
                    ' copies of XP.
                    Designer.DesignerMode.RegisterASPNET(Designer.DesignerMode.AspNetRegIISOption.InstallScriptmaps, iis_virt_dir, True, aspnetRegIISReturnCode, True)
                End If
                ' Reached only after both attempts failed. The advice is posted as three messages
                ' before returning False.
                If aspnetRegIISReturnCode <> 0 Then
                    message = "This may be caused by a number of reasons including:"
                    Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.Warning, message, Designer.MessageHub.MessagePriority.High, False)
                    message = "1. Microsoft IIS is not running properly.  Please restart or start Microsoft IIS."
                    Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.Information, message, Designer.MessageHub.MessagePriority.High, False)
                    message = "2. Microsoft .NET Framework is not registered properly with Microsoft IIS.  Reregister ASP.NET with IIS by selecting Build, Register ASP.NET with IIS."
                    Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.Information, message, Designer.MessageHub.MessagePriority.High, False)

                    If haveCalledOpenAlready = True Then
                        MenuStateManager.WaitClose()
                    End If

                    Return False

                End If
            End If
        Else
            ' Reached when either name is Nothing; no scriptmap check is possible, so the method
            ' returns False.
            message = "The virtual directory name and application name are invalid. Unable to verify that IIS scriptmaps are valid."
            Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.Warning, message, Designer.MessageHub.MessagePriority.High, False)
            If haveCalledOpenAlready = True Then
                MenuStateManager.WaitClose()
            End If
            Return False
        End If

        If Not Designer.DesignerMode.IsVersionCorrect(iisVersion) Then
            If haveCalledOpenAlready = False Then
                waitdialog = Nothing
                MenuStateManager.WaitOpen(waitdialog)
                haveCalledOpenAlready = True
            End If

            ' Set the client script files to be the right one.
            Designer.DesignerMode.RegisterASPNET(Designer.DesignerMode.AspNetRegIISOption.InstallClientScripts, Nothing, True, aspnetRegIISReturnCode, False)
            ' A client-script failure only posts a warning; execution continues and the method
            ' still returns True.
            If aspnetRegIISReturnCode <> 0 Then
                message = "Unable to install the ASP.NET client script files.  Please check the .NET Framework documentation for ""aspnet_regiis.exe -c"" and try running this by hand in a command window. Your application may not run correctly without the necessary client script files."
                Designer.MessageHub.PostMessage(Designer.MessageHub.MessageLevel.Warning, message, Designer.MessageHub.MessagePriority.High, False)
                If haveCalledOpenAlready = True Then
                    MenuStateManager.WaitClose()
                End If
            End If
        End If

        ' Closes the wait dialog if any of the steps above opened it.
        If haveCalledOpenAlready = True Then
            MenuStateManager.WaitClose()
        End If
        Return True
    End Function

    Friend Delegate Sub ProgressCallback()

End Class ' Class RegenerationManager

End Namespace
