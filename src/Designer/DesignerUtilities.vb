' Shared helpers for the designer. They include folder and file-name constants, event-log and
' trace writing, a locked call counter, and HTML and JavaScript snippets for dialogs. They also
' build application and designer paths, detect installed .NET Framework versions from the registry
' and install folders, and search control trees. Most members are stateless; CallCounter is the
' shared state and is changed only under [SyncLock]. Path builders choose folders by the project
' file format and code language from ApplicationProjectBuilder and AppInfoSettings. The
' IsNet*Installed checks and the service-pack check all locate folders through
' GetFrameworkInstallPath.
Imports System.Text.RegularExpressions
Imports BaseClasses
Imports ButtonActionTypes = GalvaVik.Designer.ButtonActionCatalog.ButtonActionTypes

Namespace Designer
Partial Friend Class DesignerUtilities

#Region "Constants"

    Friend Const UserTableName As String = "User"
    Friend Const UserAppName As String = "User_App"
    Friend Const UserNameLabel As String = "User Name"

    ''' <summary>
    ''' Folder and file names used when building or checking application folders.
    ''' IsReservedFolderName compares BaseClassesFolder, BinFolder and GlobalResourcesFolder without
    ''' regard to case, and GetResourceFilePath puts the .resx file in one of the last two.
    ''' </summary>
    Friend Const BaseClassesFolder As String = "BaseClasses"
    Friend Const BaseClassesDllFile As String = "BaseClasses.dll"
    Friend Const ReportDllFile As String = "Report.dll"

    Friend Const BaseClassesPdbFile As String = "BaseClasses.pdb"
    Friend Const BaseClassesResxFile As String = "BaseClasses.resx"

    Friend Const BinFolder As String = "bin"
    Friend Const GlobalResourcesFolder As String = "App_GlobalResources"

    Friend Const InstallerDllFile As String = "ApplicationInstaller.dll"
    Friend Const MySqlDataDllFile As String = "MySql.Data.dll"

#End Region

#Region "Shared Properties and Member Variables"

    Friend Shared HttpUtilityInstance As System.Web.HttpUtility

#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' Markup and script snippets that call top.ScrollWindow on the page's ContentsDiv element.
    ''' SpacerScrollHtml runs it from a blank image's onload, so the scroll happens once that image
    ''' has loaded.
    ''' </summary>
    Friend Const SpacerScrollHtml As String = "&nbsp;&nbsp;<img src=""/Designer/images/Blank.gif"" onload=""JavaScript:top.ScrollWindow(document, document.all.ContentsDiv);"">&nbsp;&nbsp;"
    Friend Const ScrollWindowScript As String = "top.ScrollWindow(document, document.all.ContentsDiv);"
    Friend Const ScrollOnLoadAttribute As String = "onload=""JavaScript:top.ScrollWindow(document, document.all.ContentsDiv);"""

#Region "Logging Utilities"

    ''' <summary>
    ''' Shared by every caller in the process; it is read and changed only inside NextCallNumber
    ''' while [SyncLock] is held. The lock object's name is bracketed because SyncLock is a keyword.
    ''' </summary>
    Friend Shared CallCounter As Long = 0
    Friend Shared [SyncLock] As Object = New Object()
    ''' <summary>
    ''' GetLogFilePath returns this value whatever arguments it receives.
    ''' </summary>
    Friend Shared LogFilePath As String = "c:\MyLogfile.txt"

    '
    ' Write Event Log
    '
    Friend Shared Sub WriteEventLog(ByVal strShortDescription As String, ByVal strDetails As String, _
        ByVal strLocation As String, ByVal e As Exception, _
        Optional ByVal EntryType As System.Diagnostics.EventLogEntryType = Nothing)
        ' Builds one text block with CRLF line ends. It holds the short description, "Details:"
        ' and "Location:" lines when non-empty (Len of Nothing is 0, so Nothing parts are
        ' skipped), then the exception and its inner exception. The block, with the assembly name
        ' and full version on a new line, goes to Utils.MiscUtils.LogApplicationEvent with the
        ' given entry type. The trace copy below leaves out that assembly line.
        Const NL As String = vbCrLf
        '
        Dim sb As New System.Text.StringBuilder(1024)

        If Len(strShortDescription) > 0 Then
            sb.Append(strShortDescription)
            sb.Append(NL)
        End If

        ' AppendFormat puts the text in {1} and the line break in {0}, so details "x" produce
        ' "Details: x" followed by CRLF.
        If Len(strDetails) > 0 Then sb.AppendFormat("Details: {1}{0}", NL, strDetails)
        If Len(strLocation) > 0 Then sb.AppendFormat("Location: {1}{0}", NL, strLocation)
        '
        If Not IsNothing(e) Then
            ' Exception.ToString includes the exception type, message and stack trace. The leading
            ' line break leaves a blank line between it and the parts above.
            sb.AppendFormat("{0}Exception Details:{0}{1}{0}", NL, e.ToString)
            '
            Dim InnerException As Exception = e.InnerException
            If Not IsNothing(InnerException) Then
                sb.AppendFormat("{0}Inner Exception Details:{0}{1}{0}", NL, InnerException.ToString)
            End If
        End If

        Utils.MiscUtils.LogApplicationEvent(sb.ToString & vbNewLine & SharedUtils.GetAssemblyName & ", version " & SharedUtils.GetVersionFull, EntryType, False)

        ' Errors always go on to the designer's trace (TracingUtils), and warnings only when an exception is
        ' attached. The default EntryType of Nothing is zero, matches neither case and reaches
        ' only the event log.
        Select Case EntryType
            Case System.Diagnostics.EventLogEntryType.Error
                GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage(sb.ToString, True)
            Case System.Diagnostics.EventLogEntryType.Warning
                If Not IsNothing(e) Then
                    GalvaVik.Designer.Logging.TracingUtils.LogTracingMessage(sb.ToString, False)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Fixed description, with the entry type chosen by the caller. An e of Nothing simply leaves
    ''' out the exception sections.
    ''' </summary>
    Friend Shared Sub LogCaughtException(ByVal e As Exception, ByVal strDetails As String, _
        ByVal strLocation As String, Optional ByVal EntryType As System.Diagnostics.EventLogEntryType = Nothing)
        WriteEventLog("Caught exception in page.", strDetails, strLocation, e, EntryType)
    End Sub

    ''' <summary>
    ''' Does nothing for Nothing. The entry is logged as Error, so it also reaches tracing as well
    ''' as the event log.
    ''' </summary>
    Friend Shared Sub LogUnhandledException(ByVal e As Exception)
        If Not IsNothing(e) Then
            WriteEventLog("Unhandled exception in page.", Nothing, Nothing, e, System.Diagnostics.EventLogEntryType.Error)
        End If
    End Sub

#End Region

#Region "Log Page Request Information"

    ''' <summary>
    ''' With bNoIncrement the current value is read without changing it, which is 0 before any
    ''' increment. Both paths run under the lock, so two threads never receive the same new number.
    ''' </summary>
    Friend Shared Function NextCallNumber(Optional ByVal bNoIncrement As Boolean = False) As Long
        SyncLock [SyncLock]
            If Not bNoIncrement Then
                CallCounter += 1
            End If
            Return CallCounter
        End SyncLock
    End Function

    ''' <summary>
    ''' Returns the shared LogFilePath; strLogFilePath, strFileName and bFileExists do not affect
    ''' the result.
    ''' </summary>
    Friend Shared Function GetLogFilePath(ByVal strLogFilePath As String, ByVal strFileName As String, _
        Optional ByVal bFileExists As Boolean = False) As String
        Return LogFilePath
    End Function

    ''' <summary>
    ''' Checks whether LogFilePath exists and passes that on; the returned path is the same either
    ''' way.
    ''' </summary>
    Friend Shared Function GetExistingLogFilePath(ByVal strFileName As String) As String
        Dim bFileExists As Boolean
        Dim strLogFilePath As String = LogFilePath
        bFileExists = System.IO.File.Exists(strLogFilePath)
        Return GetLogFilePath(strLogFilePath, strFileName, bFileExists)
    End Function

#End Region

#End Region

    ''' <summary>
    ''' True only when the "MenuType" option under "NewAppOptions/MenuControls" equals "Multi-level"
    ''' (ignoring case) and the edition offers MultiLevelMenu. Unlike AndAlso, And evaluates the
    ''' feature check even when the option does not match.
    ''' </summary>
    Friend Shared Function IsMultiLevelMenuEnabled() As Boolean
        If Utils.StringUtils.InvariantUCase(AppInfoSettings.Current.GetOptionString("MenuType", "NewAppOptions/MenuControls", "")).Equals(Utils.StringUtils.InvariantUCase("Multi-level")) And EditionManager.IsFeatureAvailable(EditionManager.Features.MultiLevelMenu) Then
            Return True
        End If
        Return False
    End Function

#Region "Shared Dialog Methods"

    ''' <summary>
    ''' Makes text fit inside a double-quoted JavaScript literal. Backslashes are doubled first, so
    ''' the escapes added afterwards are not doubled too. CRLF is replaced before lone CR and LF, so
    ''' a Windows line break becomes one "\n" rather than two. Example: a"b followed by CRLF becomes
    ''' a\"b\n. Single quotes are left as they are, and Nothing returns "".
    ''' </summary>
    Friend Shared Function EscapeJavaScriptString(ByVal sHtml As String) As String
        Dim sResult As String = sHtml
        If IsNothing(sHtml) Then
            '
            ' Avoid creating a string with value nothing
            '
            sResult = ""
        Else
            sResult = sResult.Replace("\", "\\")
            sResult = sResult.Replace(vbCrLf, "\n")
            sResult = sResult.Replace(vbCr, "\n")
            sResult = sResult.Replace(vbLf, "\n")
            sResult = sResult.Replace("""", "\""")
        End If

        Return sResult
    End Function

    ''' <summary>
    ''' Opens a three-level nested table layout with a title row (icon plus strTitle) and leaves a
    ''' body cell open. BuildDialogFooter closes exactly the nine tags left open, so the two must be
    ''' used as a pair with the dialog body between them. strTitle and strWidth are inserted as
    ''' given, without HTML encoding.
    ''' </summary>
    Friend Shared Function BuildDialogHeader(ByVal strTitle As String, ByVal strWidth As String) As String
        Dim sHtml As String = ""
        sHtml = sHtml & "<table border='1' cellpadding='1' cellspacing='0' bordercolorlight='#950407' bordercolordark='#FFFFFF' width='" & strWidth & "'>" & vbCrLf
        sHtml &= "  <tr>" & vbCrLf
        sHtml &= "    <td>" & vbCrLf
        sHtml &= "      <table align='center' border='0' cellpadding='0' cellspacing='0' width='100%'>" & vbCrLf
        sHtml &= "        <tr>" & vbCrLf
        sHtml &= "          <td>" & vbCrLf
        sHtml &= "            <table width='100%' border='0' cellpadding='0' cellspacing='0'>" & vbCrLf
        sHtml &= "              <tr class='dialogTitle'>" & vbCrLf
        sHtml &= "                <td height='20' valign='center' align='middle' width='20'>" & vbCrLf
        sHtml &= "                  <img src='/Designer/Images/DesignerIcon.gif'>" & vbCrLf
        sHtml &= "                </td>" & vbCrLf
        sHtml &= "                <td height='20' nowrap>" & vbCrLf
        sHtml = sHtml & strTitle & vbCrLf
        sHtml &= "                </td>" & vbCrLf
        sHtml &= "              </tr>" & vbCrLf
        sHtml &= "            </table>" & vbCrLf
        sHtml &= "          </td>" & vbCrLf
        sHtml &= "        </tr>" & vbCrLf
        sHtml &= "        <tr>" & vbCrLf
        sHtml &= "          <td>" & vbCrLf
        sHtml &= "            <table width='100%' border='0' cellpadding='0' cellspacing='5'>" & vbCrLf
        sHtml &= "              <tr>" & vbCrLf
        sHtml &= "                <td align='Left' class='bodyText'>" & vbCrLf
        Return sHtml
    End Function

    ''' <summary>
    ''' Closes, innermost first, the cell, row and table tags that BuildDialogHeader leaves open.
    ''' </summary>
    Friend Shared Function BuildDialogFooter() As String
        Dim sHtml As String = ""
        sHtml &= "                </td>" & vbCrLf
        sHtml &= "              </tr>" & vbCrLf
        sHtml &= "            </table>" & vbCrLf
        sHtml &= "          </td>" & vbCrLf
        sHtml &= "        </tr>" & vbCrLf
        sHtml &= "      </table>" & vbCrLf
        sHtml &= "    </td>" & vbCrLf
        sHtml &= "  </tr>" & vbCrLf
        sHtml &= "</table>" & vbCrLf
        Return sHtml
    End Function

    ''' <summary>
    ''' Assigns document.onkeypress for the whole page, replacing any earlier handler. Key code 13
    ''' (Enter) clicks document.&lt;form&gt;.&lt;button&gt; and returns false so the browser does
    ''' not act on the key itself; any other key returns true. The key comes from window.event where
    ''' document.all exists, and from evt.which otherwise. The form and button names are inserted
    ''' unescaped, so they must be valid script member names.
    ''' </summary>
    Friend Shared Function BuildEnterKeyScript(ByVal strFormName As String, ByVal strButtonName As String) As String
        Dim sScript As String = ""
        sScript &= "<script language=""javascript"" type=""text/javascript"">" & vbCrLf
        sScript &= "  document.onkeypress = pressNext;" & vbCrLf
        sScript &= "  function pressNext(evt) {" & vbCrLf
        sScript &= "    var key;" & vbCrLf
        sScript &= "    if (document.all) {" & vbCrLf
        sScript &= "      key = window.event.keyCode;" & vbCrLf
        sScript &= "    } else {" & vbCrLf
        sScript &= "      key = evt.which;" & vbCrLf
        sScript &= "    }" & vbCrLf
        sScript &= "    // If press enter" & vbCrLf
        sScript &= "    if ( key == 13 ) {" & vbCrLf
        sScript = sScript & "      document." & strFormName & "." & strButtonName & ".click();" & vbCrLf
        sScript &= "      return false;" & vbCrLf
        sScript &= "    }" & vbCrLf
        sScript &= "    return true;" & vbCrLf
        sScript &= "  }" & vbCrLf
        sScript &= "</script>" & vbCrLf
        Return sScript
    End Function

#End Region

#Region "Shared Path Methods"

    Friend Shared Function ToDisplayPath(ByVal strPath As String) As String
        Return DesignerCache.ReadCachedFile(strPath)
    End Function

#Region "Physical Paths"

    ''' <summary>
    ''' The folder is everything up to and including the last backslash, and it is created if
    ''' missing. If MigrationHelpers.CheckIfSaveSuccess returns False, the method returns without
    ''' writing. FileMode.Create truncates an existing file, and Finally closes the stream even when
    ''' Write throws. After the write, the path is removed from CodeFileManager's cache and from
    ''' DesignerCache. Only errors from the DesignerCache removal are swallowed.
    ''' </summary>
    Friend Shared Sub SaveBytesToFile(ByVal FilePath As String, ByRef bytesFileBytes() As Byte, _
                                     Optional ByVal UpdateDependencies As Boolean = False)
        Dim sFileFolder As String = Left(FilePath, InStrRev(FilePath, "\"))
        If Not System.IO.Directory.Exists(sFileFolder) Then System.IO.Directory.CreateDirectory(sFileFolder)

        ' Create or overwrite the file 
        If Not GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(FilePath, False, True, "saved") Then
            Return
        End If

        Dim myFileStream As New System.IO.FileStream(FilePath, IO.FileMode.Create)
        Try
            myFileStream.Write(bytesFileBytes, 0, bytesFileBytes.Length)
        Finally
            myFileStream.Close()
        End Try

        GalvaVik.DesignerUI.CodeFileManager.RemoveFromCache(FilePath)

        Try
            DesignerCache.RemoveCachedFile(FilePath)
        Catch ex As Exception
            ' Do nothing.
        End Try
    End Sub

#End Region

    Friend Shared Function GetLongCodePath() As String
        Return SharedUtils.GetLongFilename(SharedUtils.GetCodePath)
    End Function

#Region "Hyperlink Paths"

    ''' <summary>
    ''' Joins the two parts with "/" only when both are present. Nothing or "" parts are dropped, so
    ''' ("reports", "a.xml") gives "reports/a.xml", ("", "a.xml") gives "a.xml", and two empty parts
    ''' give "".
    ''' </summary>
    Friend Shared Function CombinePath(ByVal subfolder As String, ByVal filename As String) As String
        Dim strFullPath As String

        strFullPath = ""
        If Not IsNothing(subfolder) AndAlso subfolder <> "" Then
            strFullPath = strFullPath & subfolder
        End If

        If Not IsNothing(filename) AndAlso filename <> "" Then
            If strFullPath.Length > 0 Then
                strFullPath = strFullPath & "/"
            End If
            strFullPath = strFullPath & filename
        End If

        CombinePath = strFullPath
    End Function

#End Region

#Region "Application Paths"

    ''' <summary>
    ''' A subfolder that is Nothing, empty or only spaces resolves to the StoredProcedures folder
    ''' itself. Otherwise the subfolder is appended after a backslash.
    ''' </summary>
    Friend Shared Function GetStoredProceduresPath(ByVal subfolder As String, ByVal filename As String) As String
        If subfolder Is Nothing OrElse subfolder.Trim() = "" Then
            Return SharedUtils.GetApplicationPath("StoredProcedures", filename)
        End If
        Return SharedUtils.GetApplicationPath("StoredProcedures\" & subfolder, filename)
    End Function

    ''' <summary>
    ''' The folder depends on the project file format: DataAccess for the two older formats,
    ''' App_Code\Data Access Layer for the two newer ones. subfolder is appended as given, so ""
    ''' leaves a trailing backslash. Any other format throws.
    ''' </summary>
    Friend Shared Function GetDataAccessPath(ByVal subfolder As String, ByVal filename As String) As String
        Select Case ApplicationProjectBuilder.GetProjectFileFormat()
            Case ApplicationProjectBuilder.ProjectFileFormatValue.VS2002, ApplicationProjectBuilder.ProjectFileFormatValue.VS2003
                Return SharedUtils.GetApplicationPath("DataAccess\" & subfolder, filename)
            Case ApplicationProjectBuilder.ProjectFileFormatValue.VS2005, ApplicationProjectBuilder.ProjectFileFormatValue.VS2008
                Return SharedUtils.GetApplicationPath("App_Code\Data Access Layer\" & subfolder, filename)
            Case Else
                Throw New System.Exception("Cannot get the DataAccess directory bath. Invalid visual studio version.")
        End Select
    End Function

    ''' <summary>
    ''' The file name up to its first dot becomes the base name. "C:\App\Orders\Orders.aspx.vb" asks
    ''' GetApplicationPath for folder App_Code\Orders\ (the file's parent folder name) and file
    ''' Orders.controls., then appends the extension. A path without a dot gives an empty base name.
    ''' The extension is "cs" for C# and "vb" for any other language.
    ''' </summary>
    Friend Shared Function GetCustomControlsPath(ByVal strFilePath As String) As String
        Dim CodeLanguageIs As System.Management.CodeLanguage
        Dim strName As String = ""
        Dim strPath As String
        If strFilePath.Contains(".") Then
            Dim fileInfo As New System.IO.FileInfo(strFilePath)
            strName = fileInfo.Name.Substring(0, fileInfo.Name.IndexOf(".", System.StringComparison.InvariantCulture))
        End If
        strPath = SharedUtils.GetApplicationPath("App_Code\" & System.IO.Directory.GetParent(strFilePath).Name & "\", strName & ".controls.")
        CodeLanguageIs = AppInfoSettings.Current.GetCodeLanguageFromString()
        If CodeLanguageIs = System.Management.CodeLanguage.CSharp Then
            strPath &= "cs"
        Else
            strPath &= "vb"
        End If
        Return strPath
    End Function

    ''' <summary>
    ''' The two older formats keep business classes in the data access folder and defer to
    ''' GetDataAccessPath; the newer formats use App_Code\Business Layer.
    ''' </summary>
    Friend Shared Function GetBusinessLayerPath(ByVal subfolder As String, ByVal filename As String) As String
        Select Case ApplicationProjectBuilder.GetProjectFileFormat()
            Case ApplicationProjectBuilder.ProjectFileFormatValue.VS2002, ApplicationProjectBuilder.ProjectFileFormatValue.VS2003
                Return GetDataAccessPath(subfolder, filename)
            Case ApplicationProjectBuilder.ProjectFileFormatValue.VS2005, ApplicationProjectBuilder.ProjectFileFormatValue.VS2008
                Return SharedUtils.GetApplicationPath("App_Code\Business Layer\" & subfolder, filename)
            Case Else
                Throw New System.Exception("Cannot get the Business Layer directory bath. Invalid visual studio version.")
        End Select
    End Function

    ''' <summary>
    ''' Combines the data access root with the definition file name NameFormatter gives for strName,
    ''' then passes the result through ToDisplayPath.
    ''' </summary>
    Friend Shared Function GetProjectSubPath(ByVal strName As String) As String
        Dim strPath As String = GetDataAccessPath("", NameFormatter.GetDefinitionFileName(strName))
        Return ToDisplayPath(strPath)
    End Function

    ''' <summary>
    ''' A relative URL: "grid" gives "../Images/grid", and Nothing or "" gives "../Images".
    ''' </summary>
    Friend Shared Function GetImagesPath(ByVal subfolder As String) As String
        Dim strPath As String = "../Images"
        If Not IsNothing(subfolder) AndAlso subfolder <> "" Then
            strPath = strPath & "/" & subfolder
        End If
        Return strPath
    End Function

    ''' <summary>
    ''' A root-relative URL with empty or Nothing parts skipped, so ("images", "x.gif") gives
    ''' "/Designer/images/x.gif" and ("", "x.gif") gives "/Designer/x.gif".
    ''' </summary>
    Friend Shared Function GetDesignerUrl(ByVal subfolder As String, ByVal filename As String) As String
        Dim strPath As String = "/Designer"
        If Not IsNothing(subfolder) AndAlso subfolder <> "" Then
            strPath = strPath & "/" & subfolder
        End If
        If Not IsNothing(filename) AndAlso filename <> "" Then
            strPath = strPath & "/" & filename
        End If
        Return strPath
    End Function

    ''' <summary>
    ''' These helpers hand a fixed top folder and their arguments to SharedUtils.GetCombinedPath.
    ''' GetLanguageGrammarPath and GetPageDefinitionsPath pass "" in place of subfolder, so their
    ''' subfolder argument has no effect.
    ''' </summary>
    Friend Shared Function GetMainPath(ByVal subfolder As String, ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("Main", subfolder, filename)
    End Function
    Friend Shared Function GetLanguageGrammarPath(ByVal subfolder As String, ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("LanguageGrammar", "", filename)
    End Function
    Friend Shared Function GetToolboxControlsPath(ByVal subfolder As String, ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("Toolbox Controls", subfolder, filename)
    End Function
    Friend Shared Function GetReportsPath(ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("Reports", "", filename)
    End Function
    Friend Shared Function GetPageDefinitionsPath(ByVal subfolder As String, ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("Page Definitions", "", filename)
    End Function
    ''' <summary>
    ''' Page templates are looked up in a fixed CodeGenerator\PageTemplates subfolder under
    ''' Designer.
    ''' </summary>
    Friend Shared Function GetPageTemplatesPath(ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("Designer", "CodeGenerator\PageTemplates", filename)
    End Function
    Friend Shared Function GetCodeCustomizationsPath(ByVal subfolder As String, ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("Code Customizations", subfolder, filename)
    End Function

    Friend Shared Function GetBaseClassesPath(ByVal subfolder As String, ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("BaseClasses", subfolder, filename)
    End Function
    Friend Shared Function GetReportPath(ByVal subfolder As String, ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("Report", subfolder, filename)
    End Function
    Friend Shared Function GetBaseClassesCSharpPath(ByVal subfolder As String, ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("BaseClassesCS", subfolder, filename)
    End Function
    Friend Shared Function GetInstallerPath(ByVal subfolder As String, ByVal filename As String) As String
        Return SharedUtils.GetCombinedPath("ApplicationInstaller", subfolder, filename)
    End Function
    Friend Shared Function GetCodeTemplatesPath() As String
        Return SharedUtils.GetDesignerPath("\CodeGenerator\Templates", "")
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Returns "" when no file was posted, its name is empty or it holds no bytes. Or, unlike
    ''' OrElse, evaluates both tests. StreamReader honours a byte-order mark and otherwise reads
    ''' UTF-8.
    ''' </summary>
    Friend Shared Function ReadUploadedFileText(ByVal File As System.Web.HttpPostedFile) As String

        Dim FileContents As String

        If File Is Nothing Then Return ""

        If File.FileName = "" Or File.ContentLength < 1 Then
            ' No file uploaded
            Return ""
        End If

        Dim fileReader As New System.IO.StreamReader(File.InputStream)

        FileContents = fileReader.ReadToEnd

        Return FileContents
    End Function

#Region "ToValidIdentifier"

    ''' <summary>
    ''' Splitting on the listed punctuation and the space, then joining with "", deletes those
    ''' characters, so "Order Details (2)" becomes "OrderDetails2". Characters outside that set,
    ''' such as "-", pass through. A name left empty becomes "Component". A leading digit gets
    ''' "Number" in front, so "2nd Item" gives "Number2ndItem". A Nothing argument fails at Split.
    ''' </summary>
    Friend Shared Function ToValidIdentifier(ByVal componentName As String) As String
        Dim strClean As String

        Dim separator As String = ""
        Dim splitStrings As String()
        splitStrings = componentName.Split("~!@#$%^&*()_+{}|:""<>?[]\;',./ ".ToCharArray())
        strClean = String.Join(separator, splitStrings)

        If (strClean = "") Then
            strClean = "Component"
        End If

        If IsNumeric(strClean.Chars(0)) Then
            strClean = "Number" + strClean
        End If

        Return strClean
    End Function

#End Region

    ''' <summary>
    ''' Every ".html" or ".HTML" in the name is replaced, wherever it occurs; mixed casings such as
    ''' ".Html" are left unchanged.
    ''' </summary>
    Friend Shared Function ReplaceHtmlExtension(ByVal sHTMLFileName As String) As String

        Return sHTMLFileName.Replace(".html", ".xml").Replace(".HTML", ".xml")

    End Function

#Region "File Name and Path Checking Utils"

    ''' <summary>
    ''' Returns False when dirName, ignoring case, is one of the listed folders, and True for any
    ''' other name. A True result therefore marks a folder outside this list. Comparisons use
    ''' invariant lower case, so "BIN" and "Bin" both match BinFolder.
    ''' </summary>
    Friend Shared Function IsReservedFolderName(ByVal dirName As String) As Boolean
        ' There are some directories we don't want to delete in user app directory.
        ' Therefore, we are checking the directory name with the list of directories to exclude.

        Select Case Utils.StringUtils.InvariantLCase(dirName)
            Case Utils.StringUtils.InvariantLCase(BaseClassesFolder), _
            Utils.StringUtils.InvariantLCase(BinFolder), _
            Utils.StringUtils.InvariantLCase("DataAccess"), _
            Utils.StringUtils.InvariantLCase("Data Access Layer"), _
            Utils.StringUtils.InvariantLCase("doc"), _
            Utils.StringUtils.InvariantLCase("Images"), _
            Utils.StringUtils.InvariantLCase("Styles"), _
            Utils.StringUtils.InvariantLCase("StoredProcedures"), _
            Utils.StringUtils.InvariantLCase("_vti_cnf"), _
            Utils.StringUtils.InvariantLCase("Web References"), _
            Utils.StringUtils.InvariantLCase("TestConfiguration"), _
            Utils.StringUtils.InvariantLCase("Troubleshooting"), _
            Utils.StringUtils.InvariantLCase(GlobalResourcesFolder) : Return False
                ' Does not match any Special Folder
            Case Else : Return True
        End Select

    End Function

#End Region

#Region " Username - db "
    ''' <summary>
    ''' Only the exact marker "%ISD_DEFAULT%" is resolved; any other defValue is returned untouched.
    ''' When strUserNameApp equals the VIRTUAL table type name (ignoring case), strUserNameField
    ''' goes in front of fxn with a space. The combined text is then turned into a label by
    ''' FormatDisplayName. A Nothing strUserNameApp fails at ToUpper when the marker is present.
    ''' </summary>
    Friend Shared Function ResolveDefaultValue(ByVal fxn As String, ByVal defValue As String, ByVal strUserNameField As String, ByVal strUserNameApp As String) As String
        If defValue = "%ISD_DEFAULT%" Then
            Dim fxnDBUserNameRole As String = fxn
            If strUserNameApp.ToUpper(System.Globalization.CultureInfo.InvariantCulture).Equals(TableDefinition2.TABLETYPES.VIRTUAL.ToString().ToUpper(System.Globalization.CultureInfo.InvariantCulture)) Then
                fxnDBUserNameRole = strUserNameField & " " & fxnDBUserNameRole
            End If
            Return FormatDisplayName(fxnDBUserNameRole)
        Else
            Return defValue
        End If
    End Function

#End Region

    ''' <summary>
    ''' The key is "ISDRunning" followed by the node name; a Nothing name gives just "ISDRunning".
    ''' </summary>
    Friend Shared Function GetIsdRunningKey(ByVal NodeName As String) As String
        Return "ISDRunning" & NodeName
    End Function

#Region "Encoding Special Characters in the URL"

    Friend Shared Function EncodeUrlPath(ByVal strPath As String) As String
        Dim strFirstChar As String
        Dim i As Integer
        Dim strProtocol As String = ""
        If strPath.ToLower(System.Globalization.CultureInfo.InvariantCulture).StartsWith("file:///") Then
            strProtocol = "file:///"
            strPath = strPath.Substring(strProtocol.Length)
        ElseIf strPath.ToLower(System.Globalization.CultureInfo.InvariantCulture).StartsWith("http://") Then
            strProtocol = "http://"
            strPath = strPath.Substring(strProtocol.Length)
        ElseIf strPath.ToLower(System.Globalization.CultureInfo.InvariantCulture).StartsWith("https://") Then
            strProtocol = "https://"
            strPath = strPath.Substring(strProtocol.Length)
        End If

        Dim strResult As String = strPath.Replace("\", "/")
        Dim strPart As String
        Dim parts() As String = strResult.Split("/".ToCharArray())
        strPart = ""
        strResult = ""
        strFirstChar = ""
        If strPath.Length > 0 Then
            strFirstChar = strPath.Substring(0, 1)
        End If

        For i = 0 To parts.Length - 1
            strPart = parts(i)
            If strResult <> "" Then
                strResult &= "/"
            End If
            ' The first segment, which is the host for web URLs and a drive or first folder
            ' otherwise, is copied without encoding.
            If i = 0 Then
                strResult &= strPart
            ElseIf strProtocol = "file:///" Then
                ' File paths are path-encoded twice through the current request's Server object.
                ' This needs an HttpContext, so a call outside a request fails here.
                strResult &= System.Web.HttpContext.Current.Server.UrlPathEncode(System.Web.HttpContext.Current.Server.UrlPathEncode(strPart))
            Else
                strResult &= System.Web.HttpUtility.UrlEncode(strPart)
            End If
        Next

        ' UrlEncode writes a space as "+" and a literal plus as "%2b". For http, https and
        ' root-relative paths the "+" signs become "%20", so "a b.htm" ends as "a%20b.htm" while
        ' an encoded plus stays as it is.
        If strProtocol = "file:///" Then
            strResult = strResult.Replace("%2b", "%20")
        ElseIf strFirstChar = "/" Or strProtocol = "http://" Or strProtocol = "https://" Then
            strResult = strResult.Replace("+", "%20")
        End If

        ' Paths with no scheme and no leading slash get their backslashes back, and keep
        ' UrlEncode's "+": "docs\a b.htm" returns "docs\a+b.htm".
        If Not (strFirstChar = "/") And Not (strProtocol = "file:///") And Not (strProtocol = "http://") And Not (strProtocol = "https://") Then
            strResult = strResult.Replace("/", "\")
        End If

        strResult = strProtocol & strResult
        Return strResult
    End Function

#End Region

#Region "Determining .NET Version"

    ''' <summary>
    ''' Relies on enum member names of the form letter, digits and underscores: V2_0 becomes "V2.0",
    ''' and dropping the first character gives "2.0".
    ''' </summary>
    Friend Shared Function GetFrameworkVersionString(ByVal ver As DesignerSettings.WhichFrameworkVersion) As String
        Return ver.ToString().Replace("_", ".").Substring(1)
    End Function

    ''' <summary>
    ''' Starts from the InstallRoot value under the framework key in HKEY_LOCAL_MACHINE and moves it
    ''' to the 32-bit or 64-bit framework folder as asked. It then returns the full path of a
    ''' version folder whose name starts with the version prefix; for V2_0 the prefix "v2.0" matches
    ''' a folder such as "v2.0.50727". Returns Nothing if the root folder does not exist or no
    ''' folder matches, which the IsNet*Installed checks treat as not installed.
    ''' </summary>
    Friend Shared Function GetFrameworkInstallPath(ByVal ver As DesignerSettings.WhichFrameworkVersion, Optional ByVal x64 As Boolean = False) As String

        Dim regPath As String = "Software\Microsoft\.NetFramework"
        Dim dotNetFrameworkRoot As String
        'Sample outputs:
        'C:\Windows\Microsoft.NET\Framework    (WinXP 32-Bit)
        'C:\Windows\Microsoft.NET\Framework64  (WinXP 64-Bit)
        Dim frameworkRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regPath, False)
        dotNetFrameworkRoot = frameworkRegKey.GetValue("InstallRoot").ToString()
        Dim frameworkPath As String = ""
        Dim indx As Integer = dotNetFrameworkRoot.ToLower(System.Globalization.CultureInfo.InvariantCulture).IndexOf("\framework64")
        If indx >= 0 Then
            ' String contains Framework64 folder, are we interested in 64 or 32 bit?
            Dim relativePath As String = ""
            ' Trace for a root "C:\Windows\Microsoft.NET\Framework64\": indx points at
            ' "\Framework64", and indx + 10 + 2 lands just after "64". relativePath is "\", and
            ' frameworkPath becomes "C:\Windows\Microsoft.NET\Framework\". The 32-bit folder is
            ' used only when x64 is False and that folder exists; with x64 True the 64-bit root is
            ' kept.
            If dotNetFrameworkRoot.Length > indx + "\framework".Length + 2 Then
                relativePath = dotNetFrameworkRoot.Substring(indx + "\framework".Length + 2)
            End If
            frameworkPath = dotNetFrameworkRoot.Substring(0, indx + "\framework".Length) & relativePath
            If System.IO.Directory.Exists(frameworkPath) Then
                If Not x64 Then
                    dotNetFrameworkRoot = frameworkPath
                End If
            End If
        End If
        ' The reverse case: a 32-bit root "...\Framework\" gets "64" inserted after "\Framework",
        ' giving "...\Framework64\". The folder's existence is not checked here; the
        ' Directory.Exists test below decides.
        If x64 AndAlso indx = -1 Then
            ' String DOESN'T contains Framework64 folder, but we want 64 bit
            indx = dotNetFrameworkRoot.ToLower(System.Globalization.CultureInfo.InvariantCulture).IndexOf("\framework")
            Dim relativePath As String = ""
            If dotNetFrameworkRoot.Length > indx + "\framework".Length Then
                relativePath = dotNetFrameworkRoot.Substring(indx + "\framework".Length)
            End If
            dotNetFrameworkRoot = dotNetFrameworkRoot.Substring(0, indx + "\framework".Length) & "64" & relativePath
        End If

        Dim verString As String = ""
        Select Case ver
            Case DesignerSettings.WhichFrameworkVersion.V1_0
                verString = "v1.0"
            Case DesignerSettings.WhichFrameworkVersion.V1_1
                verString = "v1.1"
            Case DesignerSettings.WhichFrameworkVersion.V2_0
                verString = "v2.0"
            Case DesignerSettings.WhichFrameworkVersion.V3_5
                verString = "v3.5"
        End Select

        'We need to get the latest build (revision actually) of the .net framework installed
        If System.IO.Directory.Exists(dotNetFrameworkRoot) Then
            Dim frameworkVersions() As String = System.IO.Directory.GetDirectories(dotNetFrameworkRoot)
            Dim i As Integer = 0
            Dim j As Integer = 0
            For i = 0 To frameworkVersions.Length - 1
                Dim di As New System.IO.DirectoryInfo(frameworkVersions(i))
                If di.Name.StartsWith(verString) Then
                    Dim lastMatch As Integer = i
                    For j = i To frameworkVersions.Length - 1
                        Dim dii As New System.IO.DirectoryInfo(frameworkVersions(j))
                        If dii.Name.StartsWith(verString) Then lastMatch = j
                    Next
                    Return frameworkVersions(lastMatch)
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' True when GetFrameworkInstallPath finds a v1.0 folder; for this version no setup key or file
    ''' is checked.
    ''' </summary>
    Friend Shared Function IsNet10Installed() As Boolean
        Dim netfx10path As String = GetFrameworkInstallPath(DesignerSettings.WhichFrameworkVersion.V1_0, False)
        If Not netfx10path Is Nothing AndAlso netfx10path.Trim <> "" Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Three conditions must hold: a version folder is found, the setup key for this version opens
    ''' (OpenSubKey returns Nothing when it is absent), and mscorlib.dll exists in the folder.
    ''' winfxAssembly is built before the Nothing test. Concatenating Nothing just yields
    ''' "\mscorlib.dll", and the test returns False before that value is used.
    ''' </summary>
    Friend Shared Function IsNet11Installed() As Boolean
        Dim regPath As String = "Software\Microsoft\NET Framework Setup\NDP\v1.1.4322"
        Dim winfxRegRoot As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regPath)
        Dim winfxPath As String = GetFrameworkInstallPath(DesignerSettings.WhichFrameworkVersion.V1_1, False)
        Dim winfxAssembly As String = winfxPath & "\mscorlib.dll"
        If winfxPath Is Nothing Then
            Return False
        Else
            If winfxPath.Trim <> "" Then
                If Not winfxRegRoot Is Nothing Then
                    If System.IO.File.Exists(winfxAssembly) Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same three checks as IsNet11Installed, applied to the v2.0 folder and its setup key.
    ''' </summary>
    Friend Shared Function IsNet20Installed() As Boolean
        Dim regPath As String = "Software\Microsoft\NET Framework Setup\NDP\v2.0.50727"
        Dim winfxRegRoot As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regPath)
        Dim winfxPath As String = GetFrameworkInstallPath(DesignerSettings.WhichFrameworkVersion.V2_0, False)
        Dim winfxAssembly As String = winfxPath & "\mscorlib.dll"
        If winfxPath Is Nothing Then
            Return False
        Else
            If winfxPath.Trim <> "" Then
                If Not winfxRegRoot Is Nothing Then
                    If System.IO.File.Exists(winfxAssembly) Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same checks again for v3.5, except that the file looked for is msbuild.exe.config.
    ''' </summary>
    Friend Shared Function IsNet35Installed() As Boolean
        Dim regPath As String = "Software\Microsoft\NET Framework Setup\NDP\v3.5"
        Dim winfxRegRoot As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regPath)
        Dim winfxPath As String = GetFrameworkInstallPath(DesignerSettings.WhichFrameworkVersion.V3_5, False)
        Dim winfxAssembly As String = winfxPath & "\msbuild.exe.config"
        If winfxPath Is Nothing Then
            Return False
        Else
            If winfxPath.Trim <> "" Then
                If Not winfxRegRoot Is Nothing Then
                    If System.IO.File.Exists(winfxAssembly) Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' True if the Deployment registry key shown can be opened; none of its values are read.
    ''' IsVs2008DeploymentInstalled runs the same test on the 9.0 key.
    ''' </summary>
    Friend Shared Function IsVs2005DeploymentInstalled() As Boolean
        Dim regPath As String = "SOFTWARE\Microsoft\VisualStudio\8.0\Deployment"
        Dim vs2005RegRoot As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regPath)
        If Not vs2005RegRoot Is Nothing Then
            Return True
        End If
        Return False
    End Function

    Friend Shared Function IsVs2008DeploymentInstalled() As Boolean
        Dim regPath As String = "SOFTWARE\Microsoft\VisualStudio\9.0\Deployment"
        Dim vs2008RegRoot As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(regPath)
        If Not vs2008RegRoot Is Nothing Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads mscorlib.dll's ProductVersion from the v2.0 folder. Build 50727 with revision 42 or
    ''' higher counts, and so does any later build. "2.0.50727.42" and "2.0.50727.1433" return True,
    ''' and "2.0.50727.0" returns False. A missing folder or file returns False.
    ''' </summary>
    Friend Shared Function IsNet20ServicePackInstalled() As Boolean
        Dim winfxPath As String = GetFrameworkInstallPath(DesignerSettings.WhichFrameworkVersion.V2_0, False)
        If Not winfxPath Is Nothing AndAlso winfxPath.Trim <> "" Then
            Dim winfxAssembly As String = winfxPath & "\mscorlib.dll"
            If System.IO.File.Exists(winfxAssembly) Then
                Dim verInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(winfxAssembly)
                Dim ver As System.Version = New System.Version(verInfo.ProductVersion)
                If (ver.Build = 50727 AndAlso ver.Revision >= 42) OrElse ver.Build > 50727 Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function
#End Region

#Region "File&directory management"

    ''' <summary>
    ''' Builds the path from ProgramFilesDir in the registry plus MSBuild\Microsoft\WebDeployment\,
    ''' then "v8.0" when the application's framework is V2_0 and "v9.0" for any other. Returns
    ''' Nothing if the registry key or value is missing or the folder does not exist.
    ''' IsWebDeploymentInstalled treats that Nothing as not installed.
    ''' </summary>
    Friend Shared Function GetWebDeploymentPath() As String
        Const PROG_FILES_REG_KEY_ROOT As String = "Software\Microsoft\Windows\CurrentVersion"
        Const PROG_FILES_REG_KEY_VALUE As String = "ProgramFilesDir"
        Dim regRoot As Microsoft.Win32.RegistryKey
        regRoot = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(PROG_FILES_REG_KEY_ROOT, False)
        If Not IsNothing(regRoot) AndAlso Not IsNothing(regRoot.GetValue(PROG_FILES_REG_KEY_VALUE)) Then
            Dim progFilesFolder As String
            progFilesFolder = regRoot.GetValue(PROG_FILES_REG_KEY_VALUE).ToString()
            Dim path As String
            path = progFilesFolder & "\MSBuild\Microsoft\WebDeployment\"

            Dim framework As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
            If framework = DesignerSettings.WhichFrameworkVersion.V2_0 Then
                path = path & "v8.0"
            Else
                path = path & "v9.0"
            End If

            If System.IO.Directory.Exists(path) Then
                Return path
            End If
        End If

        Return Nothing
    End Function

    Friend Shared Function IsWebDeploymentInstalled() As Boolean
        Return Not IsNothing(GetWebDeploymentPath())
    End Function

    ''' <summary>
    ''' The key string is first parsed into an EditionManager feature, then checked for
    ''' availability.
    ''' </summary>
    Friend Shared Function IsFeatureEnabled(ByVal sFeatureKey As String) As Boolean
        Dim feature As EditionManager.Features = EditionManager.ParseFeature(sFeatureKey)
        Return EditionManager.IsFeatureAvailable(feature)
    End Function

#Region "Currently Logged On User"

    Friend Shared Function GetCurrentUserName() As String

        Dim identity As System.Security.Principal.IIdentity
        Try
            identity = System.Security.Principal.WindowsIdentity.GetCurrent
        Catch ex As Exception
            Return ""
        End Try
        Return identity.Name

    End Function

#End Region

#Region "Gets path of the directory where actual DesignerDB is stored"

    Friend Shared Function GetDesignerDatabasePath() As String

        Return SharedUtils.GetDesignerPath("DesignerDB", "Designer.mdb")

    End Function

#End Region

    ''' <summary>
    ''' Without the recursive flag, Directory.Delete removes only an empty folder and throws
    ''' IOException otherwise. A folder that does not exist is skipped.
    ''' </summary>
    Friend Shared Sub DeleteDirectory(ByVal fullpath As String)
        If System.IO.Directory.Exists(fullpath) Then
            System.IO.Directory.Delete(fullpath)
        End If
    End Sub

#End Region

#Region " GetCodeLanguageExtension "

    ''' <summary>
    ''' C#, VB and JScript map to "cs", "vb" and "js". Any other language returns "", which
    ''' GetProjectTemplatePath then uses as the last folder name.
    ''' </summary>
    Friend Shared Function GetCodeLanguageExtension(ByVal language As System.Management.CodeLanguage) As String

        Dim strExtension As String = ""

        '
        ' Get the source code extension
        '
        Select Case language
            Case System.Management.CodeLanguage.CSharp : strExtension = "cs"
            Case System.Management.CodeLanguage.VB : strExtension = "vb"
            Case System.Management.CodeLanguage.JScript : strExtension = "js"
        End Select

        Return strExtension
    End Function

    ''' <summary>
    ''' JScript throws ArgumentException; languages not listed return "".
    ''' </summary>
    Friend Shared Function GetProjectExtension(ByVal language As System.Management.CodeLanguage) As String

        Dim strExtension As String = ""

        '
        ' Get the project file extension
        '
        Select Case language
            Case System.Management.CodeLanguage.CSharp : strExtension = "csproj"
            Case System.Management.CodeLanguage.VB : strExtension = "vbproj"
            Case System.Management.CodeLanguage.JScript
                ' Javascript projects are not supported currently.
                Throw New System.ArgumentException
        End Select

        Return strExtension
    End Function

    ''' <summary>
    ''' Returns the full template path, see GetProjectTemplatePath, for the language and project
    ''' file format currently set for the application.
    ''' </summary>
    Friend Shared Function GetProjectTemplateFolderName() As String

        Dim UserCodeLanguageIs As System.Management.CodeLanguage
        Dim UserFileFormatIs As ApplicationProjectBuilder.ProjectFileFormatValue

        UserCodeLanguageIs = AppInfoSettings.Current.GetCodeLanguageFromString()
        UserFileFormatIs = ApplicationProjectBuilder.GetProjectFileFormat()

        Return GetProjectTemplatePath(UserCodeLanguageIs, UserFileFormatIs)
    End Function

    ''' <summary>
    ''' For applications targeting V2_0 or V3_5 the .resx file goes in App_GlobalResources, and
    ''' otherwise in bin. It is named after the "Name" option, so an application named Orders gets
    ''' Orders.resx.
    ''' </summary>
    Friend Shared Function GetResourceFilePath() As String

        Dim framework As DesignerSettings.WhichFrameworkVersion

        framework = AppInfoSettings.Current.GetFrameworkFromString()

        If (framework = DesignerSettings.WhichFrameworkVersion.V3_5 OrElse framework = DesignerSettings.WhichFrameworkVersion.V2_0) Then
            Return SharedUtils.GetApplicationPath(GlobalResourcesFolder, AppInfoSettings.Current.GetOptionString("Name", Nothing, "") & ".resx")
        End If

        Return SharedUtils.GetApplicationPath(BinFolder, AppInfoSettings.Current.GetOptionString("Name", Nothing, "") & ".resx")

    End Function

    ''' <summary>
    ''' Value.Type is compared with the name "ref" from PassThroughValueType. Such values are
    ''' resolved through ResourceHelper.GetLocalizedString when isBuilder is True. Otherwise they go
    ''' through ResourceHelper.BuildResourceExpression with an empty Hashtable. Any other type
    ''' returns Value.Value unchanged.
    ''' </summary>
    Friend Shared Function GetPassthroughValue(ByVal Value As ComponentDefinitions.PassthroughValue, ByVal isBuilder As Boolean) As String

        Dim strValue As String = Value.Value
        Dim strOutput As String
        If Value.Type = System.Enum.GetName(GetType(ComponentDefinitions.Generated.PassThroughValueType), ComponentDefinitions.Generated.PassThroughValueType.ref) Then
            'Then we need to resolve the value.
            If (isBuilder) Then
                strOutput = GalvaVik.Designer.X.ResourceHelper.GetLocalizedString(strValue)
            Else
                strOutput = GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression(strValue, New Hashtable)
            End If
        Else
            strOutput = strValue
        End If
        Return strOutput
    End Function

#End Region

#Region " Child Control Tree Traversal "

    ''' <summary>
    ''' Searches depth-first in Controls order, and a focused child is returned before its own
    ''' children are searched. ctrl itself is never tested. Returns Nothing for a Nothing argument
    ''' or when no descendant reports Focused.
    ''' </summary>
    Friend Shared Function FindFocusedControl(ByVal ctrl As Control) As Control

        '
        ' This function does a depth-first traversal of the childrens to find the lowest child
        ' whose focused property returns True
        '
        Dim ctrlChild As Control

        '
        ' If the control is nothing, there is no possibility for finding the child control.
        ' Exit function
        '
        If ctrl Is Nothing Then Return Nothing

        For Each ctrlChild In ctrl.Controls

            If ctrlChild.Focused Then
                Return ctrlChild ' This is it. return from here
            End If

            Dim ctrlDescendant As Control
            ctrlDescendant = FindFocusedControl(ctrlChild)

            If Not IsNothing(ctrlDescendant) Then Return ctrlDescendant

        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the tree in the same order as FindFocusedControl, calls Focus on the first descendant
    ''' whose CanFocus is True and returns it. ctrl itself is never focused. When no descendant can
    ''' take focus, nothing is focused and Nothing is returned.
    ''' </summary>
    Friend Shared Function FocusFirstControl(ByVal ctrl As Control) As Control
        '
        ' This function does a depth-first traversal of the childrens to find the first child
        ' that can take the focus, and gives it the focus
        '
        Dim ctrlDescendant As Control
        '
        ' If the control is nothing, there is no possibility for finding the child control.
        ' Exit function
        '
        If ctrl Is Nothing Then Return Nothing

        Dim ctrlChild As Control
        For Each ctrlChild In ctrl.Controls
            If ctrlChild.CanFocus Then
                ctrlChild.Focus()
                Return ctrlChild
            End If

            ctrlDescendant = FocusFirstControl(ctrlChild)
            If Not IsNothing(ctrlDescendant) Then Return ctrlDescendant

        Next
        Return Nothing
    End Function

#End Region

#Region " Get ProjectFile with Code Language and ProjectFormat as imput parameters"

    ''' <summary>
    ''' String.Format writes the enum member name of ProjectFormat. The result has the form &lt;code
    ''' path&gt;\ProjectTemplates\&lt;format name&gt;\&lt;extension&gt;, for example
    ''' ...\ProjectTemplates\VS2005\vb.
    ''' </summary>
    Friend Shared Function GetProjectTemplatePath(ByVal language As System.Management.CodeLanguage, ByVal ProjectFormat As ApplicationProjectBuilder.ProjectFileFormatValue) As String

        Dim strFileExtension As String = GetCodeLanguageExtension(language)
        Return String.Format("{0}\ProjectTemplates\{1}\{2}", SharedUtils.GetCodePath(), ProjectFormat, strFileExtension)

    End Function

    ''' <summary>
    ''' Same folder layout as GetProjectTemplatePath, with the fixed name from
    ''' GetDeploymentFolderName in place of the language extension.
    ''' </summary>
    Friend Shared Function GetDeploymentTemplatePath() As String

        Dim UserFileFormatIs As ApplicationProjectBuilder.ProjectFileFormatValue
        Dim strFilename As String
        UserFileFormatIs = ApplicationProjectBuilder.GetProjectFileFormat()

        strFilename = GetDeploymentFolderName()
        Return String.Format("{0}\ProjectTemplates\{1}\{2}", SharedUtils.GetCodePath(), UserFileFormatIs, strFilename)

    End Function

#End Region

#Region " Get deployment Template and Project Name "

    Friend Shared Function GetDeploymentFolderName() As String

        Return "deployment"

    End Function

    ''' <summary>
    ''' Folder names are built from the application's short name plus a "_deploy" or "_setup"
    ''' suffix.
    ''' </summary>
    Friend Shared Function GetDeployFolderName() As String

        Return DesignerContext.GetApplicationShortName() & "_deploy"

    End Function

    Friend Shared Function GetSetupFolderName() As String

        Return DesignerContext.GetApplicationShortName() & "_setup"

    End Function

    ''' <summary>
    ''' Lowers each listed small word only where it appears in Title case with a space on both
    ''' sides. The Do While repeats Replace because neighbouring matches share a space, as in " Of
    ''' Of ". The result is then trimmed and its first character capitalized. The first character of
    ''' the last word is also capitalized when that word has at least two characters. "Bill To The
    ''' Customer" becomes "Bill to the Customer"; a word at either end of unpadded input is never
    ''' lowered.
    ''' </summary>
    Private Shared Function CapitalizeTitle(ByVal originalstring As String) As String
        Dim word As String
        Dim result As String
        Dim firstLetter As Char
        Dim firstSpace As Integer
        Dim firstChar As Char
        Dim i As Integer

        result = originalstring
        For i = 0 To (PrepositionsAndConjunctions.Length - 1)
            word = PrepositionsAndConjunctions(i)

            ' If the string does not contain the preposition, then continue looking
            Do While result.IndexOf(word, System.StringComparison.InvariantCulture) >= 0
                result = result.Replace(word, word.ToLower(System.Globalization.CultureInfo.InvariantCulture))
            Loop
        Next

        result = result.Trim()
        If result.Length >= 1 Then
            firstLetter = result.Chars(0)
            If Char.IsLower(firstLetter) Then
                result = Char.ToUpper(firstLetter) & result.Substring(1)
            End If

            firstSpace = result.LastIndexOf(" ", System.StringComparison.InvariantCulture)
            If firstSpace >= 0 AndAlso firstSpace + 2 < result.Length Then
                firstChar = result.Chars(firstSpace + 1)
                If Char.IsLower(firstChar) Then
                    result = result.Substring(0, firstSpace + 1) & Char.ToUpper(firstChar) & result.Substring(firstSpace + 2)
                End If
            End If
        End If

        CapitalizeTitle = result
    End Function

#End Region

    ''' <summary>
    ''' Framework V1_1 gets ":" and every other framework "$".
    ''' </summary>
    Friend Shared Function GetFrameworkVariablePrefix() As String
        Dim version As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
        If version = DesignerSettings.WhichFrameworkVersion.V1_1 Then
            Return ":"
        Else
            Return "$"
        End If
    End Function

#Region " Identifying the Control "

    ''' <summary>
    ''' Upper-cases imgIcon and tests, in the fixed order below, whether it contains each
    ''' ButtonActionTypes member name. The first hit is returned as that name, and the string
    ''' "false" when none match. Order matters where one name contains another. EditButton,
    ''' NewButton and ViewButton are skipped when RowEditButton, SaveAndNewButton or RowViewButton
    ''' is present, so "RowEditButton.gif" falls through to RowEditButton. And evaluates both tests
    ''' in those branches.
    ''' </summary>
    Friend Shared Function GetButtonActionType(ByVal imgIcon As String) As String
        Dim ImgIconCaseInsensitive As String
        ImgIconCaseInsensitive = Utils.StringUtils.InvariantUCase(imgIcon)

        If ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.AddButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.AddButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.CancelButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.CancelButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.DeleteButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.DeleteButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.EditButton.ToString), System.StringComparison.InvariantCulture) >= 0 And _
                ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.RowEditButton.ToString), System.StringComparison.InvariantCulture) < 0 Then
            Return ButtonActionTypes.EditButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.ExportButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.ExportButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.NewButton.ToString), System.StringComparison.InvariantCulture) >= 0 And _
                ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.SaveAndNewButton.ToString), System.StringComparison.InvariantCulture) < 0 Then
            Return ButtonActionTypes.NewButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.OKButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.OKButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.SaveButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.SaveButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.SaveAndNewButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.SaveAndNewButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.ViewButton.ToString), System.StringComparison.InvariantCulture) >= 0 And _
                ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.RowViewButton.ToString), System.StringComparison.InvariantCulture) < 0 Then
            Return ButtonActionTypes.ViewButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.RowEditButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.RowEditButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.RowViewButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.RowViewButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.RowExpandCollapseRowButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.RowExpandCollapseRowButton.ToString
        ElseIf ImgIconCaseInsensitive.IndexOf(Utils.StringUtils.InvariantUCase(ButtonActionTypes.RowUpdatePanelsButton.ToString), System.StringComparison.InvariantCulture) >= 0 Then
            Return ButtonActionTypes.RowUpdatePanelsButton.ToString
        Else
            Return "false"
        End If
    End Function

#End Region

    ''' <summary>
    ''' Follows Parent links upward, one recursive call per level, and returns True as soon as a
    ''' parent Equals Parent. A control is not its own ancestor. Nothing for either argument, or
    ''' reaching the top of the tree, returns False.
    ''' </summary>
    Friend Shared Function IsAncestorControl(ByVal Parent As Control, ByVal ThisChild As Control) As Boolean

        If IsNothing(Parent) OrElse IsNothing(ThisChild) Then

            Return False

        ElseIf Not (IsNothing(ThisChild.Parent)) Then

            Dim capo As Control = ThisChild.Parent

            If capo.Equals(Parent) Then
                Return True
            Else
                Return IsAncestorControl(Parent, capo)
            End If

        End If

        Return False
    End Function

    ''' <summary>
    ''' Tests ctlParent's own Name first, then searches each child's subtree in Controls order and
    ''' returns the first match. A match in an earlier sibling's subtree therefore wins over any
    ''' later sibling.
    ''' </summary>
    Friend Shared Function FindControlByName(ByVal ctlParent As Control, ByVal ControlName As String) As Control

        '
        ' This function does a depth-first traversal of the childrens to find the first control
        ' whose name matches ControlName
        '
        Dim ctrlDescendant As Control

        ' Check if the name of the current control is the same.
        If ctlParent.Name = ControlName Then
            Return ctlParent
        End If

        '
        ' If the parent is nothing, there is no possibility for finding the child control.
        ' Exit function
        '
        If IsNothing(ctlParent) Then Return Nothing

        '
        ' If the control does not have any other controls, then there is no possibility of having a child control.
        ' Exit function.
        '
        If ctlParent.Controls.Count = 0 Then Return Nothing

        ' try to find in children if not already returned
        For Each ctlChild As Control In ctlParent.Controls

            ctrlDescendant = FindControlByName(ctlChild, ControlName)

            If Not IsNothing(ctrlDescendant) Then
                Return ctrlDescendant
            End If

        Next

        Return Nothing

    End Function

    '
    ' Collects all the controls with the given Name.
    '
    Friend Shared Function FindAllControlsByName(ByVal ctlParent As Control, ByVal ControlName As String) As ArrayList

        ' The function recursively searches controls for ControlName.
        ' ControlFound collects all controls with that name.
        Dim ControlFound As New ArrayList
        ' ArrayList that stores the matching children controls.
        Dim ChildOfControl As ArrayList
        ' Every call starts its own ArrayList, adds ctlParent if its Name matches, then appends
        ' each child's result. The list is therefore in pre-order (the control, then each child's
        ' subtree in Controls order). It is empty, not Nothing, when no control matches.
        If ctlParent.Name = ControlName Then
            ControlFound.Add(ctlParent)
            'If the current control is the one we're looking to find, 
            'we add the control to ControlFound ArrayList.
        End If

        For Each ctlChild As Control In ctlParent.Controls
            ChildOfControl = FindAllControlsByName(ctlChild, ControlName)
            If Not ChildOfControl Is Nothing Then
                ControlFound.AddRange(ChildOfControl)
                'We add the returned child controls to the ControlFound
                'Arraylist.
            End If
        Next
        ' When all the controls have been searched, ControlFound
        ' contains the controls with the name you specified.

        Return ControlFound

    End Function

End Class
End Namespace
