' Checks that a folder holds a designer application and then imports it. ImportApplication first
' runs ValidateFolder, which throws an Exception with a user-facing message at the first failed
' check. It then reads the name, virtual directory and version from AppInfo.xml. For a positive
' version it updates the roles-table option from the data-access table definitions, checks each
' database connection and makes sure the virtual directories exist. ImportTables and
' VerifyConnections catch their own errors and report them through MessageHub instead of throwing.
' AppInfo.xml and Web.config are accepted either in a Source subfolder or in the folder itself.
Imports System.IO
Imports System.Xml
Imports System.Globalization
Imports BaseClasses.Utils
Imports BaseClasses.Configuration

Namespace Designer
    Friend Class ApplicationImporter

        Friend AppName As String
        Friend IsImported As Boolean = False
        Friend ImportCount As Integer
        Friend ApplicationFolder As String

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Full validation, including the scan of every descendant folder for a nested application.
        ''' </summary>
        Friend Shared Sub ValidateFolder(ByVal folder As String)
            ValidateApplicationFolder(folder, True)
        End Sub

        ''' <summary>
        ''' The checks run in a fixed order and throw at the first failure, so the message names
        ''' only that one problem. The data-access layer may be either a DataAccess folder or
        ''' App_Code\Data Access Layer.
        ''' </summary>
        Friend Shared Sub ValidateApplicationFolder(ByVal folder As String, ByVal checkSubfolders As Boolean)
            If Not Directory.Exists(folder) Then
                Throw New Exception("The folder " & folder & " does not exist.")
            End If
            If Not File.Exists(folder & "\Source\AppInfo.xml") AndAlso Not File.Exists(folder & "\AppInfo.xml") Then
                Throw New Exception(folder & " does not contain an GalvaVik Designer application. The AppInfo.xml file is missing.  Please choose a folder that contains an GalvaVik Designer application.")
            End If
            If Not File.Exists(folder & "\Source\Web.config") AndAlso Not File.Exists(folder & "\Web.config") Then
                Throw New Exception(folder & " does not contain an GalvaVik Designer application. The Web.config file is missing.  Please choose a folder that contains an GalvaVik Designer application.")
            End If
            ' Having Custom, Library and App together marks the older 1.3.x layout, which is
            ' rejected even when every earlier check passed.
            If Directory.Exists(folder & "\Custom") AndAlso Directory.Exists(folder & "\Library") AndAlso Directory.Exists(folder & "\App") Then
                Throw New Exception(folder & " contains an GalvaVik Designer 1.3.x application and cannot be opened with the current version.")
            End If
            If Not Directory.Exists(folder & "\Bin") Then
                Throw New Exception(folder & " does not contain an GalvaVik Designer application. The Bin folder is missing.  Please choose a folder that contains an GalvaVik Designer application.")
            End If
            If Not Directory.Exists(folder & "\DataAccess") AndAlso Not Directory.Exists(folder & "\App_Code\Data Access Layer") Then
                Throw New Exception(folder & " does not contain an GalvaVik Designer application. The DataAccess folder is missing.  Please choose a folder that contains an GalvaVik Designer application.")
            End If
            ' App_Code and its Business Layer are only required when App_GlobalResources exists,
            ' so a folder without App_GlobalResources passes both checks.
            If Not Directory.Exists(folder & "\App_Code") AndAlso Directory.Exists(folder & "\App_GlobalResources") Then
                Throw New Exception(folder & " does not contain an GalvaVik Designer application. The App_Code folder is missing.  Please choose a folder that contains an GalvaVik Designer application.")
            End If
            If Not Directory.Exists(folder & "\App_Code\Business Layer") AndAlso Directory.Exists(folder & "\App_GlobalResources") Then
                Throw New Exception(folder & " does not contain an GalvaVik Designer application. The Business Layer folder is missing.  Please choose a folder that contains an GalvaVik Designer application.")
            End If
            If Not DesignerUtilities2.CanWriteToDirectory(folder) Then
                Throw New Exception("GalvaVik Designer is unable to gain necessary write access to the folder " & folder & ".  You may need to grant write permissions on the folder and remove the read-only attribute.")
            End If

            ' Every descendant folder is scanned, at any depth. Only the exact path folder &
            ' "\Source" is exempt, compared case-insensitively, so folders below Source are still
            ' checked. For example, C:\App\Old\AppInfo.xml under C:\App makes validation throw.
            If checkSubfolders Then
                Dim subfolders As New ArrayList()
                CollectSubfolders(folder, subfolders)
                For Each subfolder As String In subfolders
                    If StringUtils.InvariantUCase(subfolder) <> StringUtils.InvariantUCase(folder & "\Source") Then
                        Dim message As String = "The application at " & folder & " contains a subfolder with another GalvaVik Designer application at " & subfolder & ". GalvaVik Designer cannot open applications that contain other applications. Please move the application at " & subfolder & " to another location."
                        If Not IsNotApplicationFolder(subfolder) Then
                            Throw New Exception(message)
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns True for a missing folder or one with no AppInfo.xml in itself or its Source
        ''' subfolder, so callers test Not IsNotApplicationFolder to detect an application.
        ''' </summary>
        Friend Shared Function IsNotApplicationFolder(ByVal folder As String) As Boolean
            If Not Directory.Exists(folder) Then
                Return True
            End If
            If File.Exists(folder & "\Source\AppInfo.xml") OrElse File.Exists(folder & "\AppInfo.xml") Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Depth-first, with each folder added before its own descendants, e.g. A\B, A\B\C, A\D.
        ''' With a Nothing list nothing is added and there is no recursion.
        ''' </summary>
        Friend Shared Sub CollectSubfolders(ByVal folder As String, ByRef folders As ArrayList)
            For Each subfolder As String In Directory.GetDirectories(folder)
                If Not IsNothing(folders) Then
                    folders.Add(subfolder)
                    CollectSubfolders(subfolder, folders)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the application name on success, or Nothing when Version does not read as a
        ''' number above zero. It throws when validation fails or AppInfo.xml has no Name.
        ''' </summary>
        Friend Shared Function ImportApplication(ByVal folder As String) As String
            ValidateFolder(folder)
            Dim root As XmlElement
            ' The Source copy wins when both copies exist.
            Dim appInfoPath As String = folder & "\Source\AppInfo.xml"
            If Not File.Exists(appInfoPath) Then
                appInfoPath = folder & "\AppInfo.xml"
            End If
            Dim appName As String = Nothing
            Dim virtualDirectory As String = Nothing
            Dim doc As New XmlDocument()
            doc.LoadXml(DesignerCache.ReadCachedFile(appInfoPath))
            root = doc.DocumentElement
            If Not IsNothing(root("Name")) Then
                appName = root("Name").InnerText
            End If
            If Not IsNothing(root("VirtualDirectory")) Then
                virtualDirectory = root("VirtualDirectory").InnerText
            End If
            If IsNothing(appName) OrElse appName.Length = 0 Then
                Throw New Exception("Error reading " & appInfoPath & ".  No application name found in file.")
            End If
            ' An empty or missing VirtualDirectory falls back to the name: Name Sales with no
            ' VirtualDirectory gives a virtual directory Sales.
            If IsNothing(virtualDirectory) OrElse virtualDirectory.Length = 0 Then
                virtualDirectory = appName
            End If
            MessageHub.PostMessage(MessageHub.MessageLevel.Information, "Importing " & folder, MessageHub.MessagePriority.Trace, False)
            Dim version As String = Nothing
            If Not IsNothing(root("Version")) Then
                version = root("Version").InnerText
            End If
            ' Val reads the leading number, so "3.0" gives 3 and the import runs. A Version of "0"
            ' or text with no leading digits gives 0, and the import is aborted.
            If Val(version) > 0 Then
                ImportTables(version, appName)
                VerifyConnections(folder)
                ' Both the VirtualDirectory value and the name are ensured, so two virtual
                ' directories can result. When the two are equal, the same name is checked twice.
                If Not DesignerMode.VirtualDirectoryExists(virtualDirectory, folder) Then
                    DesignerMode.CreateVirtualDirectory(virtualDirectory, folder, "", "", "")
                End If
                If Not DesignerMode.VirtualDirectoryExists(appName, folder) Then
                    DesignerMode.CreateVirtualDirectory(appName, folder, "", "", "")
                End If
                Return appName
            End If
            MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, "Application import aborted.", MessageHub.MessagePriority.Trace, False)
            Return Nothing
        End Function

        Private Shared Function ImportTables(ByVal version As String, ByVal appName As String) As Boolean
            ' The transaction is fetched by name. It is committed on success and rolled back on an
            ' outer failure, and Release in the Finally block runs on every path.
            Dim transaction As BaseClasses.Data.SqlProvider.SqlTransaction = BaseClasses.Data.SqlProvider.SqlTransaction.GetOrCreateTransaction("EnsureTablesInImportedAppAreInDesigner")
            Try
                Try
                    ' The Source\DataAccess folder is used when Source\AppInfo.xml exists at the
                    ' application path; otherwise DesignerUtilities supplies the data-access path.
                    Dim appInfoPath As String = SharedUtils.GetApplicationPath("Source", "AppInfo.xml")
                    Dim dataAccessPath As String
                    If File.Exists(appInfoPath) Then
                        dataAccessPath = SharedUtils.GetApplicationPath("Source", "DataAccess")
                    Else
                        dataAccessPath = DesignerUtilities.GetDataAccessPath("", "")
                    End If
                    Dim dataAccessFolder As New DirectoryInfo(dataAccessPath)
                    ' A missing folder means no files are read, but the transaction is still
                    ' committed and True is returned.
                    If dataAccessFolder.Exists Then
                        Dim files As FileInfo() = dataAccessFolder.GetFiles("*.xml")
                        For Each tableFile As FileInfo In files
                            ' A file that fails to read or parse is reported at High priority and
                            ' skipped. The remaining files continue, and the transaction is not
                            ' rolled back for it.
                            Try
                                Dim xmlText As String = FileUtils.ReadTextFile(tableFile.FullName, False)
                                ' Lower-cased with ".xml" removed, e.g. Users.XML gives users.
                                Dim tableName As String = tableFile.Name.ToLower(CultureInfo.InvariantCulture).Replace(".xml", "")
                                Dim hasSecurity As Boolean = DesignerContext.HasSecurityProviderSetting()
                                ' Re-read from DesignerContext for every file, so setting it to
                                ' True below does not carry over to the next file.
                                Dim hasRolesTable As Boolean = DesignerContext.HasRolesTableOption(appName)
                                Dim tableDef As New BaseClasses.Data.XmlTableDefinition(xmlText)
                                ' The RolesTable option is set only when a security provider is
                                ' configured, no roles table is set yet, the table type is a user
                                ' type, and the definition is marked as a role table.
                                If hasSecurity AndAlso Not hasRolesTable AndAlso BaseClasses.Data.XmlTableDefinition.IsUserType(tableDef.GetTableType()) AndAlso tableDef.GetIsRoleTable() Then
                                    Dim rolesTable As String = tableName
                                    If rolesTable <> "" Then
                                        AppInfoSettings.Current.SetOptionValue("RolesTable", rolesTable, Nothing)
                                    End If
                                    hasRolesTable = True
                                End If
                            Catch parseError As Exception
                                MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, "Error parsing table definition file [" & tableFile.FullName & "]. The table definition will not be loaded in the GalvaVik Designer database." & parseError.Message, MessageHub.MessagePriority.High, False)
                            End Try
                        Next
                    End If
                    transaction.Commit()
                    MessageHub.PostMessage(MessageHub.MessageLevel.Success, "Updated tables in GalvaVik Designer database.", MessageHub.MessagePriority.Trace, False)
                    Return True
                Catch ex As Exception
                    MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, "Error updating tables in GalvaVik Designer database.  " & ex.Message, MessageHub.MessagePriority.High, False)
                    DesignerUtilities.LogCaughtException(ex, "Error updating tables in GalvaVik Designer database.", "ProcessImportApplication.ImportTables()", EventLogEntryType.Warning)
                    If transaction IsNot Nothing Then
                        transaction.RollBack()
                    End If
                    Return False
                End Try
            Finally
                transaction.Release()
            End Try
        End Function

        Private Shared Function VerifyConnections(ByVal folder As String) As Boolean
            Dim result As Boolean
            Try
                Dim connectionManager As New DatabaseConnectionManager(folder, DatabaseConnectionManager.RetrievalType.ByDirectory)
                Dim connections As ArrayList = connectionManager.GetConnections()
                Dim enumerator As IEnumerator = connections.GetEnumerator()
                If connections.Count > 0 Then
                    MessageHub.PostMessage(MessageHub.MessageLevel.Information, "Verifying database connections.", MessageHub.MessagePriority.Trace, False)
                End If
                While enumerator.MoveNext()
                    Dim connection As DatabaseConnection = CType(enumerator.Current, DatabaseConnection)
                    Dim errorMessage As String = ""
                    ' CanConnect is tried only after VerifyConnection succeeds. Each failure posts
                    ' the error text from that check and the loop goes on. The result stays True
                    ' even if connections fail, and is False only when an exception escapes.
                    If Not SchemaLookup.VerifyConnection(connection, errorMessage, True) Then
                        MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, errorMessage, MessageHub.MessagePriority.High, False)
                    ElseIf Not SchemaLookup.CanConnect(connection, errorMessage) Then
                        MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, errorMessage, MessageHub.MessagePriority.High, False)
                    End If
                End While
                If connections.Count > 0 Then
                    MessageHub.PostMessage(MessageHub.MessageLevel.Information, "Verifying database connections.", MessageHub.MessagePriority.Trace, False)
                End If
                result = True
            Catch ex As Exception
                MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, "Error during linked table configuration.  " & ex.Message, MessageHub.MessagePriority.High, False)
                DesignerUtilities.LogCaughtException(ex, "Could not set up table linking configuration", "ProcessImportApplication.EnsureTablesAreLinked()", EventLogEntryType.Warning)
                result = False
            End Try
            Return result
        End Function

    End Class
End Namespace
