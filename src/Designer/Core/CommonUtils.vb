Imports System.IO

Namespace Designer

    ''' <summary>
    ''' The paths, version and file helpers of SharedUtils under the name most of the designer
    ''' user interface calls them by, and a few more.
    ''' </summary>
    Friend Class CommonUtils
        Inherits SharedUtils

        ''' <summary>
        ''' The whole text of a file.
        ''' </summary>
        Friend Shared Function ReadTextFile(ByVal filename As String) As String
            SyncLock FileAccessLock
                Return File.ReadAllText(filename)
            End SyncLock
        End Function

        ''' <summary>
        ''' The component definition file of a page or control template: the file of the same
        ''' name beside it, with the extension .xml ("Orders\Edit.html" gives "Orders\Edit.xml").
        ''' </summary>
        Friend Shared Function GetCDFNameFromTemplateName(ByVal templatePath As String) As String
            Return Path.ChangeExtension(templatePath, ".xml")
        End Function

        ''' <summary>
        ''' True when Visual Studio .NET 2003 (version 7.1) is registered on this machine.
        ''' </summary>
        Friend Shared ReadOnly Property IsVS2003Installed() As Boolean
            Get
                Try
                    Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\VisualStudio\7.1")
                        Return key IsNot Nothing AndAlso key.GetValue("InstallDir") IsNot Nothing
                    End Using
                Catch ex As System.Security.SecurityException
                    Return False
                End Try
            End Get
        End Property

    End Class

End Namespace
