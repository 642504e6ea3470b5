' Opens URLs in a browser and launches the troubleshooting page. Browse first hands the URL to the
' shell. Only if that throws does it read the registry for the open command of .htm files, split
' that command into program and arguments, and start the program with the quoted URL. The registry
' lookup runs once, and its result, including the fallback, is cached in a shared field.
Imports System.IO
Imports GalvaVik.Designer

Namespace DesignerUI
	Friend Class WebBrowserUtils

		''' <summary>
		''' Nothing means the lookup has not run yet; once set, the value is never recomputed.
		''' </summary>
		Private Shared _defaultBrowserCommand As String = Nothing
		Private Shared Function GetDefaultBrowserCommand() As String
			If Not IsNothing(_defaultBrowserCommand) Then Return _defaultBrowserCommand
			Dim localMachine As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
			Dim classKey As Microsoft.Win32.RegistryKey = Nothing
			Dim commandKey As Microsoft.Win32.RegistryKey = Nothing
			Dim extensionKey As Microsoft.Win32.RegistryKey = Nothing
			Dim newDefaultBrowserCommand As String
			Try
				newDefaultBrowserCommand = "IExplore.exe"
				' Each missing key, and any exception, leaves the command at IExplore.exe. The
				' .htm default value falls back to htmlfile when it is absent.
				extensionKey = localMachine.OpenSubKey("Software\Classes\.htm")

				If Not IsNothing(extensionKey) Then
					Dim defaultProgram As String = CType(extensionKey.GetValue("", "htmlfile"), String)
					classKey = localMachine.OpenSubKey("Software\Classes\" & defaultProgram)
					If Not IsNothing(classKey) Then
						commandKey = classKey.OpenSubKey("shell\open\command")
						If Not IsNothing(commandKey) Then
							newDefaultBrowserCommand = CType(commandKey.GetValue("", "IExplore.exe"), String)
						End If
					End If
				End If
			Catch ex As Exception
				newDefaultBrowserCommand = "IExplore.exe"
			Finally
				' Keys are closed in reverse order of opening, whether or not the lookup failed.
				If Not IsNothing(commandKey) Then commandKey.Close()
				If Not IsNothing(classKey) Then classKey.Close()
				If Not IsNothing(extensionKey) Then extensionKey.Close()
			End Try

			' if there is " in the command name for some reason, then remove it before proceeding
			newDefaultBrowserCommand = newDefaultBrowserCommand.Replace("""", "")
			_defaultBrowserCommand = newDefaultBrowserCommand
			Return _defaultBrowserCommand

		End Function

		Friend Shared Sub Browse(ByVal url As String)
			Try
				System.Diagnostics.Process.Start(url)
			Catch e As Exception
				'if an error the do some fancy work to figure out the default browser and use it to open the url
				Try
					Dim programName As String = GetDefaultBrowserCommand()
					Dim arguments As String
					Dim fileInfo As FileInfo = Nothing
					Dim workingDirectory As String = ""
					' Splits at the first ".exe " found regardless of case. For c:\apps\b.exe
					' -nohome %1, the program is c:\apps\b.exe and the arguments are " -nohome
					' %1", with the leading space kept. A command without ".exe " is taken whole
					' as the program, with no arguments.
					Dim index As Integer = BaseClasses.Utils.StringUtils.InvariantLCase(programName).IndexOf(".exe ")
					If index >= 0 Then
						arguments = programName.Substring(index + 4)
						programName = programName.Substring(0, index + 4)
					Else
						arguments = ""
					End If
					' The working directory is set only when the program path names an existing
					' file; otherwise it stays empty.
					If File.Exists(programName) Then
						fileInfo = New FileInfo(programName)
						workingDirectory = fileInfo.DirectoryName
					End If

					' Quotes inside the URL become %22, so the added quotes keep it a single
					' argument. The URL then replaces a %1 placeholder, or is appended after a
					' space if there is none.
					Dim quotedUrl As String = """" & url.Replace("""", "%22") & """"
					If arguments.IndexOf("%1") <> -1 Then
						arguments = arguments.Replace("%1", quotedUrl)
					Else
						arguments = arguments & " " & quotedUrl
					End If

					Dim process As New System.Diagnostics.Process()
					process.StartInfo.RedirectStandardOutput = False
					process.StartInfo.UseShellExecute = False
					process.StartInfo.WindowStyle = ProcessWindowStyle.Normal
					process.StartInfo.WorkingDirectory = workingDirectory
					process.StartInfo.FileName = programName
					process.StartInfo.Arguments = arguments
					process.Start()
					' The process object is disposed right after starting; the browser keeps
					' running on its own.
					process.Dispose()
				Catch ex As Exception
					' The message shows both errors, from the shell attempt and from the fallback
					' attempt.
					MessageBox.Show("Error navigating to " & url & ".  Please try navigating to this URL by hand using your web browser.  The errors were: " & vbCrLf & vbCrLf & e.Message & vbCrLf & vbCrLf & ex.Message, "Browser Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
				End Try
			End Try
		End Sub

		Friend Shared Sub RunTroubleShootingWizard()

			' Validate if layout authority is available
			If (Not DesignerMode.IsWebServerRunning()) AndAlso (Not DesignerMode.IsWebServerStarting()) Then
				' StartWebServer is called only when the server is neither running nor starting.
				DesignerMode.StartWebServer(False)
			End If
			' End: Validate if layout authority available

			Dim troubleShootLocStr As String = SharedUtils.GetApplicationDirectory() & "\Troubleshooting\default.html"

			Dim url As String = DesignerContext.BuildPageUrl(troubleShootLocStr, False)
			' check for url not empty so that the browser doesn't have to display some weird page (which is trouble shooting wizard failed to locate .html file
			If Not IsNothing(url) AndAlso url.Length > 0 Then
				Browse(url)
			End If
		End Sub
	End Class
End Namespace
