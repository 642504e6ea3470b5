Imports System.IO

Namespace DesignerUI.Main

    ''' <summary>
    ''' Which web servers can run the generated application on this machine: IIS and the
    ''' development web server. The Build menu keeps RunUsingIIS on a server that is there.
    ''' </summary>
    Friend NotInheritable Class StartupServers

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when IIS is installed: its setup key HKLM\Software\Microsoft\InetStp exists. A
        ''' registry that cannot be read counts as no IIS.
        ''' </summary>
        Friend Shared Function IsIisInstalled() As Boolean
            Try
                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Microsoft\InetStp", False)
                    Return key IsNot Nothing
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' True when the development web server that DesignerMode.StartWebServer starts is there:
        ''' WebDev.WebServer.exe in the framework folder or beside the designer, or else xsp4 on
        ''' the PATH.
        ''' </summary>
        Friend Shared Function IsDevelopmentServerPresent() As Boolean
            Try
                If Designer.DesignerMode.DevelopmentServerPath() IsNot Nothing Then Return True

                Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
                If searchPath Is Nothing Then Return False
                For Each folder As String In searchPath.Split(Path.PathSeparator)
                    If folder <> "" AndAlso File.Exists(Path.Combine(folder, "xsp4")) Then Return True
                Next
            Catch ex As Exception
            End Try
            Return False
        End Function

    End Class

End Namespace
