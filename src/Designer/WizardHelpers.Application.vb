' Shared helpers for the designer's application and page wizards. Validators turn a candidate
' name, namespace, folder, virtual directory or language choice into an error message, where empty
' or Nothing means valid. Other helpers build unique application and page names and copy a theme's
' images, HTML, style sheets and report templates into an application folder. The copy routines
' share a getListOnly mode: no file is copied, and each destination for which
' MigrationHelpers.CheckIfSaveSuccess returns False is collected and returned, so one call can
' list blocked files before a second call copies. CopyThemeFiles hands off to
' CollectLanguageDirectionFiles after a real style-sheet copy, and ExecuteAndSignal, exposed
' through ApplyDelegate, runs ProcessApplication and then sets the caller's AutoResetEvent.
#Region "Imports statements"

Option Explicit On

Imports System.Xml
Imports System.Management
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports System.Threading

Imports BaseClasses.Configuration
Imports BaseClasses.Utils

Imports GalvaVik.DesignerUI.Editing

#End Region

Namespace Designer
Partial Friend Class WizardHelpers

#Region "Validation"

    ''' <summary>
    ''' Tries MyApp1, MyApp2 and so on, and returns the first name whose folder under the default
    ''' directory does not exist yet. For example, if C:\Apps\MyApp1 and C:\Apps\MyApp2 exist, the
    ''' result is MyApp3. The loop has no upper bound, so it ends only when a free folder name is
    ''' found.
    ''' </summary>
    Friend Shared Function GenerateUniqueAppName() As String
        Dim index As Integer
        Dim appName As String
        Dim usedNames As New Hashtable(100, 0.75F)
        index = 1
        Do
            appName = "MyApp" & CStr(index)
            ' The directory is re-read on every pass. It comes from the AppInfo option
            ' Defaultdirectory, or from DesignerSettings when that option is Nothing or blank.
            Dim appDir As String = CStr(AppInfoSettings.Current.GetOptionValue("Defaultdirectory", Nothing))
            If appDir Is Nothing OrElse appDir.Trim() = "" Then
                appDir = DesignerSettings.Current.Defaultdirectory
            End If
            ' Built with a plain backslash join, so a directory setting that already ends in a
            ' backslash gives a doubled separator, which Directory.Exists still resolves.
            appDir = appDir & "\" & appName
            If Not usedNames.ContainsKey(appName.ToUpper(CultureInfo.InvariantCulture)) AndAlso Not Directory.Exists(appDir) Then
                Exit Do
            End If
            index = index + 1
        Loop
        Return appName
    End Function

    ''' <summary>
    ''' Returns an empty string when appName is acceptable, otherwise the message of the first
    ''' failed check, in order: required, too long, one of six reserved names compared
    ''' case-insensitively, then the pattern. The reserved names are tested before the pattern so
    ''' that a name such as signin, which the pattern alone would accept, is rejected with a
    ''' specific message.
    ''' </summary>
    Friend Shared Function ValidateApplicationName(ByVal appName As String) As String
        Dim message As String = ""
        ' One ASCII letter followed by up to 29 ASCII letters or digits; underscores, spaces and
        ' all punctuation fail. Because the length test above runs first with
        ' MaxApplicationNameLength, any name longer than that constant is rejected before the
        ' pattern is tried.
        Dim nameRegex As New Regex("^[a-zA-Z]{1}[a-zA-Z0-9]{0,29}$")
        ' Nothing, empty and whitespace-only names all give the required message; OrElse keeps
        ' Trim from being called on Nothing.
        If appName Is Nothing OrElse appName.Trim() = "" Then
            message = "The application name is required."
        ElseIf appName.Length > MaxApplicationNameLength Then
            message = "Application names must not exceed " & CStr(MaxApplicationNameLength) & " characters."
        ElseIf appName.ToUpper(CultureInfo.InvariantCulture) = "BASECLASSES" Then
            message = "The name BaseClasses is a reserved name."
        ElseIf appName.ToUpper(CultureInfo.InvariantCulture) = "DESIGNER" Then
            message = "The name Designer is a reserved name."
        ElseIf appName.ToUpper(CultureInfo.InvariantCulture) = "IMLPARSER" Then
            message = "The name ImlParser is a reserved name."
        ElseIf appName.ToUpper(CultureInfo.InvariantCulture) = "INTEROP.SQLDMO" Then
            message = "The name INTEROP.SQLDMO is a reserved name."
        ElseIf appName.ToUpper(CultureInfo.InvariantCulture) = "SIGNIN" Then
            message = "The name SignIn is a reserved name."
        ElseIf appName.ToUpper(CultureInfo.InvariantCulture) = "SIGNOUT" Then
            message = "The name SignOut is a reserved name."
        ElseIf Not nameRegex.IsMatch(appName) Then
            message = "Application names must start with an alphabetic character, not contain spaces or punctuation, and must be no longer than 20 characters."
        End If
        Return message
    End Function

    ''' <summary>
    ''' Wraps ValidateApplicationFolder for display. An empty result passes through unchanged.
    ''' Otherwise every &lt;dir&gt; placeholder is replaced by the folder the user entered, even
    ''' when the match was found in an ancestor or a subfolder, and a blank line plus a general
    ''' explanation is appended.
    ''' </summary>
    Friend Shared Function BuildFolderErrorMessage(ByVal folder As String, ByVal isEditMode As Boolean) As String
        Dim message As String = ValidateApplicationFolder(folder, isEditMode)
        If message = "" Then
            Return ""
        End If
        message = message.Replace("<dir>", folder)
        message &= vbCrLf
        message &= vbCrLf
        message &= "Applications cannot be created in either parent folders or subfolders of other applications.  Please select a folder that is not a parent folder or subfolder of another application."
        Return message
    End Function

    ''' <summary>
    ''' Checks the folder's format, then walks every ancestor looking for an existing web or
    ''' designer application, then, outside edit mode, recurses into each existing subfolder. The first non-empty
    ''' message is returned, and an empty string means the folder may be used.
    ''' </summary>
    Private Shared Function ValidateApplicationFolder(ByVal folder As String, ByVal isEditMode As Boolean) As String
        Dim message As String = ""
        ' A drive letter and colon, then zero or more segments, each a backslash followed by
        ' characters other than backslash, slash, colon, asterisk, question mark, double quote,
        ' angle brackets and pipe. For example, C:\Apps\Shop matches, while C:Apps and
        ' C:\Apps/Shop do not. Empty segments are allowed, so C:\Apps\\Shop passes the pattern and
        ' is caught by the double-backslash test further down.
        Dim folderRegex As New Regex("^[a-zA-Z][:]([\\][^\\/\:\*\?\""\<\>\|]*){0,}$")
        If folder Is Nothing OrElse folder.Trim() = "" Then
            message = "The application folder is required."
        ElseIf folder.EndsWith(":") Or folder.EndsWith(":\") Then
            message = "Creating an application in a root folder is not allowed."
        ElseIf folder <> folder.Trim() OrElse folder.IndexOf("\ ", StringComparison.InvariantCulture) >= 0 OrElse folder.IndexOf(" \", StringComparison.InvariantCulture) >= 0 OrElse folder.IndexOf(" /", StringComparison.InvariantCulture) >= 0 OrElse folder.IndexOf(" /", StringComparison.InvariantCulture) >= 0 Then
            message = "The application folder cannot have preceding or trailing spaces."
        ElseIf Not folderRegex.IsMatch(folder) Then
            message = "This folder path has an invalid format.  Please enter a folder path of the form C:\MyDir\MySubdir"
        ElseIf folder.IndexOf("\\", StringComparison.InvariantCulture) >= 0 Then
            message = "This folder path has an invalid format; double slashes are not allowed.  Please enter a folder path of the form C:\MyDir\MySubdir"
        Else
            ' Reached only when every format test passed. The folder need not exist yet; only its
            ' path is used to walk upward.
            Dim folderInfo As New DirectoryInfo(folder)
            Dim parentInfo As DirectoryInfo = folderInfo.Parent
            ' Walks from the immediate parent up to the drive root and stops at the first pass
            ' that produces a message, or when Parent returns Nothing above the root.
            While Not IsNothing(parentInfo) AndAlso message = ""
                Dim parentGlobalAsax As String = parentInfo.FullName & "\Global.asax"
                ' A Global.asax directly in an ancestor marks an existing web application. The
                ' designer-application test below runs in the same pass and replaces this message
                ' when it also matches.
                If File.Exists(parentGlobalAsax) Then
                    message = "There already appears to be an ASP.NET web application in <dir>. "
                End If
                Dim parentSourceAppInfo As String = parentInfo.FullName & "\Source\AppInfo.xml"
                Dim parentSourceGlobalAsax As String = parentInfo.FullName & "\Source\Global.asax"
                Dim parentAppInfo As String = parentInfo.FullName & "\AppInfo.xml"
                Dim parentAppGlobalAsax As String = parentInfo.FullName & "\Global.asax"
                ' A designer application is recognised in two ways: Source\AppInfo.xml without
                ' Source\Global.asax, or AppInfo.xml together with Global.asax at the top level.
                ' For example, an ancestor holding both AppInfo.xml and Global.asax ends up with
                ' the designer message, not the plain web one.
                If (File.Exists(parentSourceAppInfo) AndAlso Not File.Exists(parentSourceGlobalAsax)) OrElse (File.Exists(parentAppInfo) AndAlso File.Exists(parentAppGlobalAsax)) Then
                    message = "There already appears to be an GalvaVik Designer application in <dir>. "
                End If
                Dim folderSourceAppInfo As String = folderInfo.FullName & "\Source\AppInfo.xml"
                Dim folderSourceGlobalAsax As String = folderInfo.FullName & "\Source\Global.asax"
                Dim folderAppInfo As String = folderInfo.FullName & "\AppInfo.xml"
                Dim folderGlobalAsax As String = folderInfo.FullName & "\Global.asax"
                ' Outside edit mode, the folder itself is tested on every pass with the same result each time. It
                ' only ends the loop earlier when it matches.
                If Not isEditMode AndAlso ((File.Exists(folderSourceAppInfo) AndAlso Not File.Exists(folderSourceGlobalAsax)) OrElse (File.Exists(folderAppInfo) AndAlso File.Exists(folderGlobalAsax))) Then
                    message = "There already appears to be an GalvaVik Designer application in <dir>. "
                End If
                ' Moving to the next ancestor happens even after a match, but the While condition
                ' then ends the loop because message is no longer empty.
                parentInfo = parentInfo.Parent
            End While
        End If

        ' Runs on every call when the path exists, including after a failed format test.
        ' Subfolders are scanned only while nothing has been found and outside edit mode.
        If Directory.Exists(folder) Then
            Dim subFolders() As String = Directory.GetDirectories(folder)
            If message = "" AndAlso Not isEditMode Then
                ' Each existing subfolder goes through this same function, so the whole tree below
                ' is walked depth-first. Each level re-tests every ancestor up to the root, and
                ' the first message found anywhere is returned unchanged. The recursive call also
                ' applies the format tests to subfolder paths, so a subfolder whose name ends with
                ' a space makes the selected folder fail.
                For Each subFolder As String In subFolders
                    message = ValidateApplicationFolder(subFolder, isEditMode)
                    If message <> "" Then
                        Return message
                    End If
                Next
            End If
        End If
        Return message
    End Function

    ''' <summary>
    ''' Unlike the other validators, this returns Nothing when the namespace is acceptable.
    ''' Otherwise it returns the first failed check, in order: required, pattern, five reserved root
    ''' words, ContainsReservedWord, then duplicate nodes. The parameter is typed Object, and Trim
    ''' and ToUpper on it are resolved at run time because this file does not turn Option Strict on,
    ''' so the argument must be a String.
    ''' </summary>
    Friend Shared Function ValidateNamespace(ByVal appNameSpace As Object) As String
        Dim message As String = Nothing
        ' A single identifier: one Unicode letter or letter number, followed by letters, letter
        ' numbers, decimal digits or formatting characters, with no separators.
        Dim simpleNamespaceRegex As New Regex("^[\p{Lu}\p{Ll}\p{Lt}\p{Lm}\p{Lo}\p{Nl}][\p{Lu}\p{Ll}\p{Lt}\p{Lm}\p{Lo}\p{Nl}\p{Nd}\p{Cf}]*$", RegexOptions.IgnoreCase)
        ' Up to six identifier nodes joined by at most five separators. Each separator is one
        ' underscore, period, combining mark or connector character and must be followed directly
        ' by a letter. For example, MyCompany.Sales_App matches, while My..App, My.1App and a
        ' trailing period all fail.
        Dim dottedNamespaceRegex As New Regex("^[\p{Lu}\p{Ll}\p{Lt}\p{Lm}\p{Lo}\p{Nl}][\p{Lu}\p{Ll}\p{Lt}\p{Lm}\p{Lo}\p{Nl}\p{Nd}\p{Cf}]{0,}([_\.\p{Mn}\p{Mc}\p{Pc}]{0,1}[\p{Lu}\p{Ll}\p{Lt}\p{Lm}\p{Lo}\p{Nl}][\p{Lu}\p{Ll}\p{Lt}\p{Lm}\p{Lo}\p{Nl}\p{Nd}\p{Cf}]{0,}){0,5}$", RegexOptions.IgnoreCase)
        If appNameSpace Is Nothing OrElse appNameSpace.Trim() = "" Then
            message = "The application namespace is required."
        ElseIf Not simpleNamespaceRegex.Match(CStr(appNameSpace)).Success AndAlso Not dottedNamespaceRegex.Match(CStr(appNameSpace)).Success Then
            message = CStr("The entered namespace, " & appNameSpace & ", is not valid. Please enter an alphanumeric namespace that starts with an alphabetic character.  You may use underscores and/or periods as separators, but be sure to always immediately follow these separators with an alphabetic character.  A namespace may have up to five separators.  An example namespace would be: MyCompany.MyDepartment.MyApplication")
        ElseIf IsReservedPrefix(CStr(appNameSpace.ToUpper(CultureInfo.InvariantCulture)), "SYSTEM") Then
            message = "The application namespace cannot be the reserved word System."
        ElseIf IsReservedPrefix(CStr(appNameSpace.ToUpper(CultureInfo.InvariantCulture)), "MICROSOFT") Then
            message = "The application namespace cannot be the reserved word Microsoft."
        ElseIf IsReservedPrefix(CStr(appNameSpace.ToUpper(CultureInfo.InvariantCulture)), "BASECLASSES") Then
            message = "The application namespace cannot be the reserved word Baseclasses."
        ElseIf IsReservedPrefix(CStr(appNameSpace.ToUpper(CultureInfo.InvariantCulture)), "GALVAVIK") Then
            message = "The application namespace cannot be the reserved word Galvavik."
        ElseIf IsReservedPrefix(CStr(appNameSpace.ToUpper(CultureInfo.InvariantCulture)), "RESOURCES") Then
            message = "The application namespace cannot be the reserved word Resources."
        ElseIf ContainsReservedWord(CStr(appNameSpace)) Then
            message = "The application namespace contains a reserved word."
        ElseIf HasDuplicateNamespaceNodes(CStr(appNameSpace)) Then
            message = "The application namespace contains duplicate nodes."
        End If
        Return message
    End Function

    ''' <summary>
    ''' Same shape as ValidateApplicationName without reserved names: required, at most
    ''' MaxVirtualDirectoryNameLength characters, then one ASCII letter followed by up to 49 letters
    ''' or digits. Returns an empty string when valid.
    ''' </summary>
    Friend Shared Function ValidateVirtualDirectoryName(ByVal virtualDir As String) As String
        Dim message As String = ""
        Dim nameRegex As New Regex("^[a-zA-Z]{1}[a-zA-Z0-9]{0,49}$")
        If virtualDir Is Nothing OrElse virtualDir.Trim() = "" Then
            message = "A virtual directory name is required."
        ElseIf virtualDir.Length > MaxVirtualDirectoryNameLength Then
            message = "Virtual directory names must not exceed " & CStr(MaxVirtualDirectoryNameLength) & " characters."
        ElseIf Not nameRegex.IsMatch(virtualDir) Then
            message = "Virtual directory names must start with an alphabetic character, not contain spaces or punctuation, and must be no longer than 50 characters."
        End If
        Return message
    End Function

    ''' <summary>
    ''' A value equal to the row of dashes is rejected exactly like a blank or Nothing value.
    ''' Returns an empty string when a real choice was made.
    ''' </summary>
    Friend Shared Function ValidateLanguageFormat(ByVal formatting As String) As String
        Dim message As String = ""
        If formatting Is Nothing OrElse formatting = "--------------------------------------------------------------------" OrElse formatting.Trim() = "" Then
            message = "Please pick a valid language and country for formatting."
        End If
        Return message
    End Function

    ''' <summary>
    ''' Same rule as ValidateLanguageFormat, applied to the language list; only the message differs.
    ''' </summary>
    Friend Shared Function ValidateLanguageSelection(ByVal languages As String) As String
        Dim message As String = ""
        If languages Is Nothing OrElse languages = "--------------------------------------------------------------------" OrElse languages.Trim() = "" Then
            message = "Please select one or more languages."
        End If
        Return message
    End Function

    ''' <summary>
    ''' Treats underscores as separators, like periods, splits the value into nodes and compares
    ''' every ordered pair of different positions after InvariantLCase. For example, Sales.App_sales
    ''' yields Sales, App and sales and returns True. The value must not be Nothing, because Replace
    ''' is called on it directly.
    ''' </summary>
    Friend Shared Function HasDuplicateNamespaceNodes(ByVal appNameSpace As String) As Boolean
        Dim normalized As String = appNameSpace.Replace("_", ".")
        Dim i, j As Integer
        Dim nodes() As String
        nodes = normalized.Split("."c)
        For i = 0 To nodes.Length - 1
            For j = 0 To nodes.Length - 1
                If j <> i AndAlso StringUtils.InvariantLCase(nodes(i)) = StringUtils.InvariantLCase(nodes(j)) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when value equals reservedWord, or begins with it followed by a period or an
    ''' underscore. The comparisons are case-sensitive, so callers pass an upper-cased value and an
    ''' upper-case word. expected is always True, so each If simply tests its condition. For
    ''' example, RESOURCES and RESOURCES.UI return True, and RESOURCESX.UI returns False.
    ''' </summary>
    Private Shared Function IsReservedPrefix(ByVal value As String, ByVal reservedWord As String) As Boolean
        Dim expected As Boolean = True
        If expected = (value = reservedWord) Then
            Return True
        End If
        If expected = value.StartsWith(reservedWord & ".") Then
            Return True
        End If
        If expected = value.StartsWith(reservedWord & "_") Then
            Return True
        End If
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Lists the databases reachable through a connection built from dbDefault with its database
    ''' name cleared, and returns one DatabaseConnection per name found, each with DatabaseName set
    ''' to that name. When VerifyConnection fails, the result is an empty array. Any exception
    ''' inside the Try is replaced by a new Exception whose message names the server.
    ''' </summary>
    Friend Shared Function GetUserDatabaseConnections(ByVal dbDefault As DatabaseConnection, ByVal addSysTables As Boolean) As DatabaseConnection()

        ' Names are bracketed so that IndexOf matches whole names only. A database called sys
        ' matches [sys], while one called sysdata does not, because [sysdata] is not in the list.
        Dim configurationTables As String = "[master][model][msdb][mssqlweb][tempdb][sys][system][ctxsys][mdsys][olapsys][ordsys][wksys][wmsys][outln][xdb][information_schema][mysql]"
        ' Created before the Try, so a failure here propagates as it is instead of being wrapped
        ' by the Catch below.
        Dim defaultConnection As New DatabaseConnection(dbDefault)
        defaultConnection.DatabaseName = ""

        Dim dbConnListForDefaultConnStringAL As ArrayList
        Dim addConnToList As DatabaseConnection
        Dim dd As ArrayList = Nothing

        Try
            dbConnListForDefaultConnStringAL = New ArrayList(10)
            If Not defaultConnection Is Nothing Then
                Dim defaultConnString As String = ""
                Dim isConnectionReady As Boolean = False

                ' GetTableNames is called only after VerifyConnection returns True; otherwise the
                ' name list stays Nothing and the loop is skipped.
                If SchemaLookup.VerifyConnection(defaultConnection, defaultConnString, isConnectionReady) Then
                    dd = SchemaLookup.GetTableNames(defaultConnection)
                End If

                If Not IsNothing(dd) Then
                    For Each databaseName As String In dd
                        ' Lower-cased with the current culture before the lookup. When
                        ' addSysTables is True, the system names are kept as well.
                        If configurationTables.IndexOf("[" & databaseName.ToLower() & "]", StringComparison.InvariantCulture) < 0 OrElse addSysTables Then
                            addConnToList = New DatabaseConnection(defaultConnection)
                            addConnToList.DatabaseName = databaseName
                            dbConnListForDefaultConnStringAL.Add(addConnToList)
                        End If
                    Next
                End If
            End If

            ' ToArray with the element type yields a typed DatabaseConnection array, which is
            ' empty when no name was added.
            GetUserDatabaseConnections = CType(dbConnListForDefaultConnStringAL.ToArray(GetType(DatabaseConnection)), DatabaseConnection())
        Catch caught As Exception

            Dim customMessage As String
            customMessage = "Failed to connect to the database server " & defaultConnection.DatabaseServer
            If defaultConnection.DatabaseName <> "" Then
                customMessage = customMessage & " and database " & defaultConnection.DatabaseName
            End If
            customMessage = customMessage & "."
            ' Every failure in the Try, whether from verifying, looking up or copying connections,
            ' reaches the caller as this generic Exception.
            Throw New Exception(customMessage)
        End Try

    End Function

#Region "Theme Methods"
    ''' <summary>
    ''' True unless theme is exactly one of the three design-theme paths for Shared, Styles or
    ''' Images. The comparison is a plain case-sensitive string equality, so the same path with
    ''' different case or a trailing backslash counts as custom.
    ''' </summary>
    Friend Shared Function IsCustomThemeFolder(ByVal theme As String) As Boolean

        'Put any conditions under which applied themes cannot be changed.
        If theme <> SharedUtils.GetDesignThemesPath("Shared", "") AndAlso theme <> SharedUtils.GetDesignThemesPath("Styles", "") AndAlso theme <> SharedUtils.GetDesignThemesPath("Images", "") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Picks a base name and then makes it unique against the keys of topLevelPageSteps. The
    ''' default is MyPage. A non-blank helpText template replaces it with {TABLE_NAME} filled in.
    ''' The Sign In and Sign Out steps override both with fixed names. For example, a Sign In step
    ''' yields SignInPage, or SignInPage2 when SIGNINPAGE is already a key.
    ''' </summary>
    Friend Shared Function BuildUniquePageName(ByVal topLevelPageStep As String, ByVal helpText As String, ByVal tableName As String, ByVal type As String, ByVal topLevelPageSteps As SortedList) As String

        Dim filePath As String = "MyPage"

        If Not helpText Is Nothing AndAlso Not helpText.Trim = "" Then
            filePath = GetPageNameFromTemplate(helpText, tableName)
        End If

        Select Case topLevelPageStep
            Case "Sign In"
                filePath = GetSignInPageName()
            Case "Sign Out"
                filePath = GetSignOutPageName()
        End Select

        Return MakeUniquePageName(filePath, type, topLevelPageSteps)
    End Function

    'helpText is expected to contain {TABLE_NAME}.
    'This method returns the page name after replacing the {TABLE_NAME} by the table class name.
    Friend Shared Function GetPageNameFromTemplate(ByVal helpText As String, ByVal tableName As String) As String

        ' Any exception from Replace or from the class-name lookup, including a Nothing helpText,
        ' yields the default name MyPage.
        Try
            Return helpText.Replace("{TABLE_NAME}", NameFormatter.GetClassName(tableName))
        Catch caught As Exception
            Return "MyPage"
        End Try

    End Function

    Friend Shared Function GetSignInPageName() As String

        Return "SignInPage"

    End Function

    Friend Shared Function GetSignOutPageName() As String

        Return "SignOutPage"

    End Function

    ''' <summary>
    ''' The candidate is upper-cased invariantly before each lookup, so the keys of
    ''' topLevelPageSteps must be stored in invariant upper case. The returned name keeps its
    ''' original case. Suffixes start at 2: with MYPAGE and MYPAGE2 present, MyPage becomes MyPage3.
    ''' </summary>
    Private Shared Function MakeUniquePageName(ByVal filePath As String, ByVal topLevelPage As String, ByVal topLevelPageSteps As SortedList) As String

        Dim index As Integer = 2
        Dim newFilePath As String = filePath

        While topLevelPageSteps.ContainsKey(StringUtils.InvariantUCase(newFilePath))
            newFilePath = filePath & CStr(index)
            index = index + 1
        End While

        Return newFilePath

    End Function

    ''' <summary>
    ''' Uses the same base-name rules and probing as BuildUniquePageName, but returns only the
    ''' number that would be appended. For example, it returns 3 when MYPAGE and MYPAGE2 are taken.
    ''' When the base name is already free, suffix stays Nothing and CStr(Nothing) is returned.
    ''' </summary>
    Friend Shared Function GetUniquePageSuffix(ByVal topLevelPageStep As String, ByVal helpText As String, ByVal tableName As String, ByVal type As String, ByVal topLevelPageStepFileNames As SortedList) As String

        Dim index As Integer
        Dim filePath As String = "MyPage"

        If Not helpText Is Nothing AndAlso Not helpText.Trim = "" Then
            filePath = GetPageNameFromTemplate(helpText, tableName)
        End If

        Dim newFilePath As String
        Dim suffix As Object = Nothing

        Select Case topLevelPageStep
            Case "Sign In"
                filePath = GetSignInPageName()
            Case "Sign Out"
                filePath = GetSignOutPageName()
        End Select

        index = 2
        newFilePath = filePath
        ' suffix always holds the last index tried, which is the number on the free name the loop
        ' stops at.
        While topLevelPageStepFileNames.ContainsKey(StringUtils.InvariantUCase(newFilePath))
            newFilePath = filePath & CStr(index)
            suffix = index
            index = index + 1
        End While

        Return CStr(suffix)
    End Function

#End Region

    ''' <summary>
    ''' True only when addEditMultiRecordPage is exactly one of the three step labels, compared with
    ''' case-sensitive Equals, and IsAddRecordNode accepts nodeType. A Nothing
    ''' addEditMultiRecordPage throws, because Equals is called on it.
    ''' </summary>
    Friend Shared Function IsRecordEditAction(ByVal nodeType As Schema.ColumnDefinition, ByVal addEditMultiRecordPage As String) As Boolean

        ' Make sure that add and edit multiple record pages are added as given in the xml file in edit mode.
        If addEditMultiRecordPage.Equals("Add One Record") OrElse _
            addEditMultiRecordPage.Equals("Edit One Record") OrElse _
            addEditMultiRecordPage.Equals("Edit Multiple Records") Then

            If IsAddRecordNode(nodeType) Then
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Switches the calling thread's CurrentCulture to the culture named in the session key
    ''' DesignerCulture, and that culture stays in force after the function returns. The short date
    ''' pattern loses its single quotes and is lower-cased, so en-US M/d/yyyy becomes m/d/yyyy. The
    ''' pattern is then embedded as a quoted argument of a client-side DateFormat call.
    ''' </summary>
    Friend Shared Function GetDateFormatScript() As String

        Thread.CurrentThread.CurrentCulture = New CultureInfo(CStr(SessionState.Item("DesignerCulture")))

        ' Get the local format string.
        Dim formatString As String = Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern.Replace("'", "").ToLower()

        ' Set up the date format function.
        Dim dateFormatFuncStr As String = "DateFormat(this, this.value, event.keyCode, '" & formatString & "')"

        Return dateFormatFuncStr

    End Function

    ' This function gets the menu image name based on the theme name
    Friend Shared Function GetMenuImageUrl(ByVal theme As String) As String
        ' Fills MenuImageFormat with the theme name, so theme Blue gives Menu - Blue.gif.
        Dim imgName As String = String.Format(MenuImageFormat, theme)

        Dim imgPath As String = SharedUtils.GetDesignThemesPath("Menus", imgName)
        'Ensure that the image exists in the design directory
        If Not File.Exists(imgPath) Then
            ' When the image is missing, only the bare file name is returned, not a designer URL
            ' like the one built on the normal path.
            imgName = "NoImageAvailable.gif"
            Return imgName
        End If

        Return DesignerUtilities.GetDesignerUrl("Design Themes/Menus", imgName)
    End Function

    ''' <summary>
    ''' Forwards to GetTablePropertiesList with the fourth argument fixed to False; all other
    ''' arguments pass through unchanged.
    ''' </summary>
    Friend Shared Function BuildTablePropertiesList(ByVal tableDefinition As Schema.TableDefinition2, ByVal buttonActions As ButtonActionCatalog, ByVal columnInfo As Schema.ColumnInfo, ByVal addDefaults As Boolean, ByVal dataCache As Schema.ApplicationDataCache) As TablePropertiesList
        Return GetTablePropertiesList(tableDefinition, buttonActions, columnInfo, False, addDefaults, dataCache)
    End Function

#Region "For the wizards"

    ''' <summary>
    ''' Exact, case-sensitive match on the data-type display name. Any other value, including
    ''' Nothing, gives False.
    ''' </summary>
    Friend Shared Function IsNumericFormat(ByVal dataTypeEnum As String) As Boolean

        Select Case dataTypeEnum
            Case "Currency", "Number", "Percentage"
                Return True
            Case Else
                Return False

        End Select
    End Function

    ''' <summary>
    ''' True only for Credit Card Date and Date. Credit Card Number is not counted as a date.
    ''' </summary>
    Friend Shared Function IsDateFormat(ByVal dataTypeEnum As String) As Boolean

        Select Case dataTypeEnum
            Case "Credit Card Date", "Date"
                Return True
            Case Else
                Return False

        End Select
    End Function

    ''' <summary>
    ''' The nine single-line text types. The only difference from IsTextFieldIncludingLargeString is
    ''' that Very Large String is left out here.
    ''' </summary>
    Friend Shared Function IsSimpleTextFieldType(ByVal dataTypeEnum As String) As Boolean

        Select Case dataTypeEnum

            Case "Credit Card Number", "Country", "Email", "String", "USA Phone Number", "USA State", "USA Zip Code", "Web Url", "Password"

                Return True
            Case Else
                Return False

        End Select
    End Function

    ''' <summary>
    ''' The same set as IsSimpleTextFieldType plus Very Large String.
    ''' </summary>
    Friend Shared Function IsTextFieldIncludingLargeString(ByVal dataTypeEnum As String) As Boolean

        Select Case dataTypeEnum

            Case "Credit Card Number", "Country", "Email", "String", "USA Phone Number", "USA State", "USA Zip Code", "Web Url", "Very Large String", "Password"

                Return True
            Case Else
                Return False

        End Select
    End Function

    ''' <summary>
    ''' An exclusion test, so every name outside Binary, Image, File, Very Large String and
    ''' Password, including unknown names and Nothing, returns True.
    ''' </summary>
    Friend Shared Function IsNonBinaryNonPasswordType(ByVal dataTypeEnum As String) As Boolean

        Select Case dataTypeEnum
            Case "Binary", "Image", "File", "Very Large String", "Password"
                Return False
            Case Else
                Return True

        End Select
    End Function

    ''' <summary>
    ''' Like IsNonBinaryNonPasswordType, except that Very Large String returns True here.
    ''' </summary>
    Friend Shared Function IsNotBinaryImageOrFile(ByVal dataTypeEnum As String) As Boolean

        Select Case dataTypeEnum
            Case "Binary", "Image", "File", "Password"
                Return False
            Case Else
                Return True

        End Select
    End Function

    ''' <summary>
    ''' Excludes the same five names as IsNonBinaryNonPasswordType, so the two return the same
    ''' result for every input.
    ''' </summary>
    Friend Shared Function IsNonBinaryNonPasswordValue(ByVal dataTypeEnum As String) As Boolean

        Select Case dataTypeEnum
            Case "Binary", "Image", "File", "Very Large String", "Password"
                Return False
            Case Else
                Return True

        End Select
    End Function

    ''' <summary>
    ''' Also excludes the same five names, so this gives the same result as
    ''' IsNonBinaryNonPasswordType and IsNonBinaryNonPasswordValue.
    ''' </summary>
    Friend Shared Function IsNonBinaryNonPasswordColumn(ByVal dataTypeEnum As String) As Boolean

        Select Case dataTypeEnum
            Case "Binary", "Image", "File", "Very Large String", "Password"
                Return False
            Case Else
                Return True

        End Select
    End Function

    ''' <summary>
    ''' Excludes Binary, Image, File and Very Large String but not Password, so Password returns
    ''' True here.
    ''' </summary>
    Friend Shared Function IsNonBinaryStorableType(ByVal dataTypeEnum As String) As Boolean

        Select Case dataTypeEnum
            Case "Binary", "Image", "File", "Very Large String"
                Return False
            Case Else
                Return True

        End Select
    End Function

    ''' <summary>
    ''' Returns the menu image directory.
    ''' </summary>
    Friend Shared Function GetDefaultMenuLocation() As String
        Dim menuLocation As String = CStr(AppInfoSettings.Current.GetOptionValue("DefaultMenuLocation", Nothing))
        ' A missing or blank DefaultMenuLocation option yields an empty string. Any other value is
        ' resolved against the application directory, so a relative setting becomes a full path.
        If menuLocation Is Nothing OrElse menuLocation.Trim = "" Then
            Return ""
        End If

        Return FileUtils.GetFullPathFromRelativePath(SharedUtils.GetApplicationDirectory(), menuLocation)
    End Function

    ''' <summary>
    ''' Keeps the folder and swaps the extension for .sitemap, so C:\Apps\Shop\Menu.xml gives
    ''' C:\Apps\Shop\Menu.sitemap. Nothing or an empty name gives an empty string.
    ''' </summary>
    Friend Shared Function GetSitemapPath(ByVal appFileName As String) As String
        If appFileName Is Nothing Or appFileName = "" Then
            Return ""
        End If

        Dim appFileDir As String = IO.Path.GetDirectoryName(appFileName)
        Dim appFileNameNoExt As String = IO.Path.GetFileNameWithoutExtension(appFileName)

        Return appFileDir + "\" + appFileNameNoExt + ".sitemap"
    End Function

    ''' <summary>
    ''' Calls CopyThemeFiles with header/footer and shared files included, logo protection on and no
    ''' forced right-to-left. With getListOnly True, no file is copied, and only the destinations
    ''' that cannot be saved are gathered.
    ''' </summary>
    Friend Shared Function GetThemeFilesForCopy(ByVal appImageDirPath As String, ByVal theme As String, ByVal force As Boolean, Optional ByVal getListOnly As Boolean = False) As List(Of String)
        Return CopyThemeFiles(appImageDirPath, theme, False, force, True, False, Nothing, False, getListOnly)
    End Function

    'Get the shared image files and copy to the corresponding files if newly added or forced.
    'Returns the list of image files which are read only and not copied
    Friend Shared Function CopyThemeFiles(ByVal appImageDirPath As String, ByVal theme As String, ByVal noHeaderAndFooter As Boolean, ByVal force As Boolean, ByVal addLogo As Boolean, _
        Optional ByVal noShared As Boolean = False, Optional ByVal frameworkVersion As System.Version = Nothing, Optional ByVal forceRightToLeft As Boolean = False, _
        Optional ByVal getListOnly As Boolean = False) As List(Of String)

        ' Collects destinations only in list-only mode. After a real copy the list stays empty
        ' unless the helpers called at the end add entries.
        Dim out As New List(Of String)

        ' Each source folder is taken from the design theme and each destination from
        ' appImageDirPath. A folder is processed only when the theme has it, and a missing
        ' destination folder is created even in list-only mode.
        Dim strDesignImagesDirPath As String = SharedUtils.GetDesignThemesPath(theme & "\Images", "")
        Dim sharedImagesDirPath As String = appImageDirPath & "\Images"
        Dim logoFiles() As String = New String() {}

        Dim rightToLeftDirection As Boolean

        ' logoFiles stays empty when addLogo is False, and then logo.gif is treated like any other
        ' image and is overwritten when force is set.
        If addLogo = True Then
            Dim logoFileList() As String = New String() {"logo.gif"}

            logoFiles = logoFileList
        End If

        ' Matched against the lower-cased file name in the Shared pass below, so these two HTML
        ' files are never copied, whatever force is.
        Dim dontCopyList() As String = New String() {"signin.html", "signout.html"}

        If Directory.Exists(strDesignImagesDirPath) Then

            If Not Directory.Exists(sharedImagesDirPath) Then
                Directory.CreateDirectory(sharedImagesDirPath)
            End If

            Dim aImageFiles() As String = Directory.GetFiles(strDesignImagesDirPath)

            For Each imageFile As String In aImageFiles
                ' Starts from the caller's force value, which is then turned off for protected
                ' logo files only.
                Dim force_file As Boolean = force

                Dim fileName As String = Path.GetFileName(imageFile)

                'Don't overwrite these files (logo.gif)
                If Array.IndexOf(logoFiles, StringUtils.InvariantLCase(fileName)) >= 0 Then
                    force_file = False
                End If

                ' Copies when the destination is missing or forcing applies. In list-only mode the
                ' destination is added to out only if CheckIfSaveSuccess returns False.
                If Not File.Exists(sharedImagesDirPath & "\" & fileName) OrElse force_file Then
                    Dim shimImageFile As String = sharedImagesDirPath & "\" & Path.GetFileName(fileName)

                    If getListOnly Then
                        If MigrationHelpers.CheckIfSaveSuccess(shimImageFile, False, False, "saved") = False Then
                            out.Add(shimImageFile)
                        End If
                    Else
                        MigrationHelpers.TryCopyFile(imageFile, shimImageFile, True, False)
                    End If
                End If

            Next
        End If

        ' The header/footer pass takes only *.html files and has no logo protection or skip list.
        If noHeaderAndFooter = False Then
            Dim strDesignHandFDirPath As String = SharedUtils.GetDesignThemesPath(theme & "\Header and Footer", "")
            Dim sharedHFDirPath As String = appImageDirPath & "\Header and Footer"

            If Directory.Exists(strDesignHandFDirPath) Then
                If Not Directory.Exists(sharedHFDirPath) Then
                    Directory.CreateDirectory(sharedHFDirPath)
                End If

                Dim aHTMLFiles() As String = Directory.GetFiles(strDesignHandFDirPath, "*.html")

                For Each imageFile As String In aHTMLFiles
                    Dim fileName As String = Path.GetFileName(imageFile)
                    If Not File.Exists(sharedHFDirPath & "\" & fileName) OrElse force Then
                        Dim shimImageFile As String = sharedHFDirPath & "\" & fileName

                        If getListOnly Then
                            If MigrationHelpers.CheckIfSaveSuccess(shimImageFile, False, False, "saved") = False Then
                                out.Add(shimImageFile)
                            End If
                        Else
                            MigrationHelpers.TryCopyFile(imageFile, shimImageFile, True, False)
                        End If

                    End If
                Next
            End If
        End If

        ' The Shared pass also takes only *.html files, skips dontCopyList, and adds one extra
        ' step for Pagination.html.
        If noShared = False Then
            Dim strDesignSharedDirPath As String = SharedUtils.GetDesignThemesPath(theme & "\Shared", "")
            Dim sharedSharedDirPath As String = appImageDirPath & "\Shared"

            If Directory.Exists(strDesignSharedDirPath) Then
                If Not Directory.Exists(sharedSharedDirPath) Then
                    Directory.CreateDirectory(sharedSharedDirPath)
                End If

                Dim aHTMLFiles() As String = Directory.GetFiles(strDesignSharedDirPath, "*.html")

                For Each imageFile As String In aHTMLFiles
                    Dim fileName As String = Path.GetFileName(imageFile)

                    If Array.IndexOf(dontCopyList, StringUtils.InvariantLCase(fileName)) >= 0 Then
                        Continue For
                    End If

                    If Not File.Exists(sharedSharedDirPath & "\" & fileName) OrElse force Then
                        Dim shimImageFile As String = sharedSharedDirPath & "\" & fileName

                        If getListOnly Then
                            If MigrationHelpers.CheckIfSaveSuccess(shimImageFile, False, False, "saved") = False Then
                                out.Add(shimImageFile)
                            End If
                        Else
                            MigrationHelpers.TryCopyFile(imageFile, shimImageFile, True, False)
                        End If

                        ' For framework 2.0 and 4.0, the text that DesignerUtilities.ToDisplayPath
                        ' returns for the destination file is searched.
                        ' FindControl("PageSizeButton") is rewritten to
                        ' FindControl("_PageSizeButton"), and the file is written back.
                        If shimImageFile.EndsWith("\Pagination.html") Then
                            Dim paginationContent As New StringBuilder(DesignerUtilities.ToDisplayPath(shimImageFile))
                            Dim paginationContentStr As String = paginationContent.ToString()

                            ' The framework is read from the current AppInfo settings, not from
                            ' the frameworkVersion parameter, which only feeds
                            ' IsAppThemeRightToLeft below.
                            Dim frameworkEnum As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
                            If frameworkEnum = DesignerSettings.WhichFrameworkVersion.Framework40 OrElse frameworkEnum = DesignerSettings.WhichFrameworkVersion.Framework20 Then
                                If paginationContentStr.IndexOf("FindControl(""PageSizeButton"")", StringComparison.InvariantCulture) >= 0 Then
                                    paginationContentStr = paginationContentStr.Replace("FindControl(""PageSizeButton"")", "FindControl(""_PageSizeButton"")")

                                    If getListOnly Then
                                        If MigrationHelpers.CheckIfSaveSuccess(shimImageFile, False, False, "saved") = False Then
                                            out.Add(shimImageFile)
                                        End If
                                    Else
                                        SharedUtils.WriteTextFile(shimImageFile, paginationContentStr, False, True)
                                    End If

                                End If
                            End If

                        End If
                    End If
                Next
            End If
        End If

        Dim foundJustifyRight As Integer

        ' forceRightToLeft short-circuits the theme lookup. The 0-or-1 integer only feeds the
        ' Boolean set below.
        If forceRightToLeft OrElse SharedUtils.IsAppThemeRightToLeft(appImageDirPath, frameworkVersion) Then
            foundJustifyRight = 1
        Else
            foundJustifyRight = 0
        End If
        rightToLeftDirection = (foundJustifyRight <> 0)

        ' Set only by an actual copy, never in list-only mode. As a result, the language-direction
        ' pass runs only after a real copy, and its files are never included in a listing call.
        Dim cssFileChanged As Boolean = False
        ' BaseStyles.css and both direction variants are copied. The direction pass that follows
        ' then overwrites BaseStyles.css with the variant that matches rightToLeftDirection.
        Dim baseCSSFileName As String = SharedUtils.GetDesignThemesPath(theme, "BaseStyles.css")
        Dim appstylesPath As String = appImageDirPath & "\Styles"
        Dim appBasePath As String = appstylesPath + "\BaseStyles.css"

        If File.Exists(baseCSSFileName) Then
            ' The Styles folder is created only when the theme has a BaseStyles.css; the two
            ' variant copies below rely on it already being there.
            If Not Directory.Exists(appstylesPath) Then
                Directory.CreateDirectory(appstylesPath)
            End If

            If Not File.Exists(appBasePath) OrElse force Then
                If getListOnly Then
                    If MigrationHelpers.CheckIfSaveSuccess(appBasePath, False, False, "saved") = False Then
                        out.Add(appBasePath)
                    End If
                Else
                    MigrationHelpers.TryCopyFile(baseCSSFileName, appBasePath, True, False)
                    cssFileChanged = True
                End If
            End If
        End If

        Dim leftSrc As String = SharedUtils.GetDesignThemesPath(theme, "BaseStyles.LeftToRight.css")
        Dim leftDst As String = appstylesPath + "\BaseStyles.LeftToRight.css"
        If File.Exists(leftSrc) Then
            If Not File.Exists(leftDst) OrElse force Then
                If getListOnly Then
                    If MigrationHelpers.CheckIfSaveSuccess(leftDst, False, False, "saved") = False Then
                        out.Add(leftDst)
                    End If
                Else
                    MigrationHelpers.TryCopyFile(leftSrc, leftDst, True, False)
                    cssFileChanged = True
                End If
            End If
        End If

        Dim rightSrc As String = SharedUtils.GetDesignThemesPath(theme, "BaseStyles.RightToLeft.css")
        Dim rightDst As String = appstylesPath + "\BaseStyles.RightToLeft.css"
        If File.Exists(rightSrc) Then
            If Not File.Exists(rightDst) OrElse force Then
                If getListOnly Then
                    If MigrationHelpers.CheckIfSaveSuccess(rightDst, False, False, "saved") = False Then
                        out.Add(rightDst)
                    End If
                Else
                    MigrationHelpers.TryCopyFile(rightSrc, rightDst, True, False)
                    cssFileChanged = True
                End If
            End If
        End If

        If cssFileChanged Then
            ' Copies the matching direction style sheet over BaseStyles.css and swaps the
            ' direction-specific images. userForced is False here.
            Dim listOfFiles As List(Of String) = CollectLanguageDirectionFiles(appImageDirPath, rightToLeftDirection, getListOnly, False)
            If Not listOfFiles Is Nothing AndAlso listOfFiles.Count > 0 Then
                out.AddRange(listOfFiles)
            End If
        End If

        ' The report files are processed whether or not any theme folder existed, and their
        ' results are appended after the theme files.
        Dim outList As List(Of String) = CopyPdfReportFile(appImageDirPath, theme, force, getListOnly)
        If Not outList Is Nothing AndAlso outList.Count > 0 Then
            out.AddRange(outList)
        End If

        outList = CopyWordReportFile(appImageDirPath, theme, force, getListOnly)
        If Not outList Is Nothing AndAlso outList.Count > 0 Then
            out.AddRange(outList)
        End If

        Return out
    End Function

    ''' <summary>
    ''' Gets PDF.report file from the theme and copies it to the application's Reports folder
    ''' </summary>
    Friend Shared Function CopyPdfReportFile(ByVal appImageDirPath As String, ByVal theme As String, ByVal force As Boolean, Optional ByVal getListOnly As Boolean = False) As List(Of String)
        Dim frameworkVersion As DesignerSettings.WhichFrameworkVersion
        Dim fullCreatedFiles As New List(Of String)

        frameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
        ' Only framework 2.0 and 4.0 settings get the PDF report. For any other framework, nothing
        ' is created, not even the Reports folder, and an empty list is returned.
        If frameworkVersion = DesignerSettings.WhichFrameworkVersion.Framework40 OrElse frameworkVersion = DesignerSettings.WhichFrameworkVersion.Framework20 Then
            Dim srcPDFStylesheet As String = SharedUtils.GetDesignThemesPath(theme, "PDF.report")
            Dim reportDir As String = appImageDirPath & "\Reports"
            Dim dstPDFStylesheet As String = reportDir & "\PDF.report"

            'Ensure the report directory exists
            If Not Directory.Exists(reportDir) Then
                ' In the framework branch, the folder is created even in list-only mode.
                Directory.CreateDirectory(reportDir)
            End If

            If File.Exists(srcPDFStylesheet) Then
                If Not File.Exists(dstPDFStylesheet) OrElse force Then
                    If getListOnly Then
                        If MigrationHelpers.CheckIfSaveSuccess(dstPDFStylesheet, False, False, "saved") = False Then
                            fullCreatedFiles.Add(dstPDFStylesheet)
                        End If
                    Else
                        MigrationHelpers.TryCopyFile(srcPDFStylesheet, dstPDFStylesheet, True, False)
                        ' After the copy, the destination's read-only flag is set to False,
                        ' whatever the attributes of the theme file were.
                        FileUtils.SetFileReadOnly(dstPDFStylesheet, False)
                    End If
                End If
            End If
        End If

        Return fullCreatedFiles
    End Function

    ''' <summary>
    ''' Gets WordReport.word file from the theme and copies it to the application's Reports folder
    ''' </summary>
    Friend Shared Function CopyWordReportFile(ByVal appImageDirPath As String, ByVal theme As String, ByVal force As Boolean, Optional ByVal getListOnly As Boolean = False) As List(Of String)
        ' Unlike CopyPdfReportFile, the Word report is handled for every framework, and the
        ' Reports folder is always created, even in list-only mode.
        Dim frameworkVersion As DesignerSettings.WhichFrameworkVersion
        Dim fullCreatedFiles As New List(Of String)

        frameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
        Dim srcWordStylesheet As String = SharedUtils.GetDesignThemesPath(theme, "WordReport.word")
        Dim reportDir As String = appImageDirPath & "\Reports"
        Dim dstWordStylesheet As String = reportDir & "\WordReport.word"

        'Ensure the report directory exists
        If Not Directory.Exists(reportDir) Then
            Directory.CreateDirectory(reportDir)
        End If

        If File.Exists(srcWordStylesheet) Then
            If Not File.Exists(dstWordStylesheet) OrElse force Then
                If getListOnly Then
                    If MigrationHelpers.CheckIfSaveSuccess(dstWordStylesheet, False, False, "saved") = False Then
                        fullCreatedFiles.Add(dstWordStylesheet)
                    End If
                Else
                    MigrationHelpers.TryCopyFile(srcWordStylesheet, dstWordStylesheet, True, False)
                    ' The copied file is made writable, as in CopyPdfReportFile.
                    FileUtils.SetFileReadOnly(dstWordStylesheet, False)
                End If
            End If
        End If

        Return fullCreatedFiles
    End Function

#End Region

#Region "Report related"

    ''' <summary>
    ''' Copies two PDF report templates from ProjectTemplates\Reports into the application's Reports
    ''' folder: one named after the full theme, and one named after the theme with each
    ''' hyphen-plus-word-characters run removed. For example, theme Blue-Wide gives
    ''' PDF.Blue-Wide.report and PDF.Blue.report. An existing destination is never replaced; force
    ''' only passes through to CheckIfSaveSuccess and TryCopyFile.
    ''' </summary>
    Friend Shared Function CopyPdfReportTemplates(ByVal theme As String, Optional ByVal getListOnly As Boolean = False, Optional ByVal force As Boolean = False) As List(Of String)
        Dim out As New List(Of String)

        ' For a theme without a hyphen, both names are the same. After a successful first copy,
        ' the second block then finds the file already present and skips it.
        Dim reportFileName As String = Regex.Replace(theme, "-\w*", "")

        Dim srcFileName As String = "PDF." & theme & ".report"
        Dim baseSrcFileName As String = "PDF." & reportFileName & ".report"
        Dim srcFilePath As String = SharedUtils.GetCombinedPath("ProjectTemplates", "Reports", srcFileName)
        Dim srcBaseFilePath As String = SharedUtils.GetCombinedPath("ProjectTemplates", "Reports", baseSrcFileName)
        Dim dstFilePathDir As String = SharedUtils.GetApplicationPath("Reports", "")
        Dim dstFilePath As String = SharedUtils.GetApplicationPath("Reports", srcFileName)
        Dim dstBaseFilePath As String = SharedUtils.GetApplicationPath("Reports", baseSrcFileName)

        'Ensure the report directory exists
        If Not Directory.Exists(dstFilePathDir) Then
            Directory.CreateDirectory(dstFilePathDir)
        End If

        ' And evaluates both sides. The destination test keeps any template already in the
        ' application untouched.
        If File.Exists(srcFilePath) And Not File.Exists(dstFilePath) Then
            If getListOnly Then
                If MigrationHelpers.CheckIfSaveSuccess(dstFilePath, False, force, "saved") = False Then
                    out.Add(dstFilePath)
                End If
            Else
                ' The copy is made writable only when TryCopyFile reports success.
                If MigrationHelpers.TryCopyFile(srcFilePath, dstFilePath, Not force, force) Then
                    FileUtils.SetFileReadOnly(dstFilePath, False)
                End If
            End If
        End If

        If File.Exists(srcBaseFilePath) And Not File.Exists(dstBaseFilePath) Then
            If getListOnly Then
                If MigrationHelpers.CheckIfSaveSuccess(dstBaseFilePath, False, force, "saved") = False Then
                    out.Add(dstBaseFilePath)
                End If
            Else
                If MigrationHelpers.TryCopyFile(srcBaseFilePath, dstBaseFilePath, Not force, force) Then
                    FileUtils.SetFileReadOnly(dstBaseFilePath, False)
                End If
            End If
        End If

        Return out
    End Function

    ''' <summary>
    ''' Same two-template scheme for Word reports. For example, theme Blue-Wide gives
    ''' WordReport.Blue-Wide.word and WordReport.Blue.word.
    ''' </summary>
    Friend Shared Function CopyWordReportTemplates(ByVal theme As String, Optional ByVal getListOnly As Boolean = False, Optional ByVal force As Boolean = False) As List(Of String)
        Dim out As New List(Of String)

        Dim reportFileName As String = Regex.Replace(theme, "-\w*", "")

        Dim srcFileName As String = "WordReport." & theme & ".word"
        Dim baseSrcFileName As String = "WordReport." & reportFileName & ".word"
        Dim srcFilePath As String = SharedUtils.GetCombinedPath("ProjectTemplates", "Reports", srcFileName)
        Dim srcBaseFilePath As String = SharedUtils.GetCombinedPath("ProjectTemplates", "Reports", baseSrcFileName)
        Dim dstFilePathDir As String = SharedUtils.GetApplicationPath("Reports", "")
        Dim dstFilePath As String = SharedUtils.GetApplicationPath("Reports", srcFileName)
        Dim dstBaseFilePath As String = SharedUtils.GetApplicationPath("Reports", baseSrcFileName)

        'Ensure the report directory exists
        If Not Directory.Exists(dstFilePathDir) Then
            Directory.CreateDirectory(dstFilePathDir)
        End If

        ' As for PDF, existing destination templates are never replaced, whatever force is.
        If File.Exists(srcFilePath) And Not File.Exists(dstFilePath) Then
            If getListOnly Then
                If MigrationHelpers.CheckIfSaveSuccess(dstFilePath, False, force, "saved") = False Then
                    out.Add(dstFilePath)
                End If
            Else
                If MigrationHelpers.TryCopyFile(srcFilePath, dstFilePath, Not force, force) Then
                    FileUtils.SetFileReadOnly(dstFilePath, False)
                End If
            End If
        End If

        If File.Exists(srcBaseFilePath) And Not File.Exists(dstBaseFilePath) Then
            If getListOnly Then
                If MigrationHelpers.CheckIfSaveSuccess(dstBaseFilePath, False, force, "saved") = False Then
                    out.Add(dstBaseFilePath)
                End If
            Else
                If MigrationHelpers.TryCopyFile(srcBaseFilePath, dstBaseFilePath, Not force, force) Then
                    FileUtils.SetFileReadOnly(dstBaseFilePath, False)
                End If
            End If
        End If

        Return out
    End Function

#End Region

#Region "Rendering Related"

    ''' <summary>
    ''' Returns False straight away for a limited edition that is neither professional nor
    ''' enterprise. Otherwise it returns what RegenerationManager.OpenOrCreateProject reports, and
    ''' any exception, from either step, becomes False.
    ''' </summary>
    Friend Shared Function CheckProjectSetup(ByVal appDir As String, ByVal appName As String, ByVal rebuildAll As Boolean) As Boolean
        Dim success As Boolean = True
        Try
            If DesignerMode.IsLimitedEdition() AndAlso Not DesignerMode.IsProfessionalEdition() AndAlso Not DesignerMode.IsEnterpriseEdition() Then
                Return False
            End If
            success = GalvaVik.DesignerUI.RegenerationManager.OpenOrCreateProject(False, rebuildAll, False, True, Nothing, False, Nothing, Nothing, Nothing, False, False)
        Catch ex As Exception
            success = False
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Each read creates a new WizardRunCallback bound to ExecuteAndSignal, whose signature matches
    ''' the delegate.
    ''' </summary>
    Friend Shared ReadOnly Property ApplyDelegate() As WizardRunCallback
        Get
            Return New WizardRunCallback(AddressOf ExecuteAndSignal)
        End Get
    End Property

    ''' <summary>
    ''' Set is called only after ProcessApplication returns normally. If ProcessApplication throws,
    ''' the event is not signalled and the exception leaves this method.
    ''' </summary>
    Friend Shared Sub ExecuteAndSignal(ByVal isEditMode As Boolean, ByVal appShortName As String, ByVal appNameSpace As String, ByVal appDir As String, ByVal appVirtualDir As String, ByVal appCodeLang As CodeLanguage, ByVal appTheme As String, ByVal formatting As String, ByVal messages As String, ByVal isRightToLeftLanguage As Boolean, ByVal frameworkVersion As DesignerSettings.WhichFrameworkVersion, ByVal compiler As DesignerSettings.WhichCompilerValue, ByVal generateStoredProcedures As Boolean, ByVal multiLingual As Boolean, ByVal selectedLanguages As ArrayList, ByRef done As AutoResetEvent, Optional ByVal aiSettings As AppInfoSettings = Nothing)
        ProcessApplication(isEditMode, appShortName, appNameSpace, appDir, appVirtualDir, appCodeLang, appTheme, formatting, messages, isRightToLeftLanguage, frameworkVersion, compiler, generateStoredProcedures, multiLingual, selectedLanguages, aiSettings)
        done.Set()
    End Sub

    ''' <summary>
    ''' Refreshes the application's ThemeButton.html from the current theme's Shared folder. It
    ''' builds a Button component definition whose LinkButton compositor passes through the CssClass
    ''' found in that markup, and saves the definition beside the markup when saving is allowed. It
    ''' then copies Pagination.html through ButtonLabelBuilder. When the theme has no
    ''' ThemeButton.html, only the pagination step runs.
    ''' </summary>
    Private Shared Sub UpdateThemeButtons()
        Dim paginationDst As String
        Dim paginationSrc As String
        Dim themeButtonSrc As String = SharedUtils.GetDesignThemesPath(CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing)) & "\Shared", "ThemeButton.html")
        If File.Exists(themeButtonSrc) Then
            Dim themeButtonDst As String = SharedUtils.GetApplicationPath("Shared", "ThemeButton.html")
            MigrationHelpers.TryCopyFile(themeButtonSrc, themeButtonDst, False, True)

            Dim controlName As String = Path.GetFileNameWithoutExtension(themeButtonSrc)
            Dim className As String = controlName
            Dim relativePath As String = GetRelativeApplicationPath(themeButtonDst)
            ' If the relative path is Shared\ThemeButton.html, folderName becomes Shared, and the
            ' definition path is ThemeButton.xml under that application folder.
            Dim folderName As String = Path.GetFileName(Path.GetDirectoryName(relativePath))
            Dim controlType As String = "Button"
            Dim description As String = "(Description)"
            Dim definitionPath As String = SharedUtils.GetApplicationPath(folderName, controlName & ".xml")
            Dim definition As ComponentDefinitions.ComponentDefinition = ButtonLabelBuilder.CreateButtonDefinition(controlName, className, relativePath, folderName, controlType, description)
            ' The compositor must exist on the definition before its CssClass pass-through is set
            ' below.
            CompositorHelper.EnsureCompositor("Button", "LinkButton", definition)

            ' The copied markup is loaded and serialized into an XmlNode. GEN is bound to the
            ' serializer's namespace URI so that the prefixed XPath in SelectGeneratedElement
            ' resolves.
            Dim loader As New GalvaVik.Designer.Y.MarkupLoader()
            Dim root As ImlParser.IsdRootElement = loader.LoadDocument(themeButtonDst)
            Dim serializer As New ImlParser.IsdXmlSerializer()
            Dim rootNode As XmlNode = CType(serializer.Visit(root), XmlNode)
            Dim nsManager As New XmlNamespaceManager(rootNode.OwnerDocument.NameTable)
            nsManager.AddNamespace("GEN", ImlParser.IsdXmlSerializer.NameSpaceUri)

            ' Finds the first LinkButton whose NAME is Button. Element and attribute names are
            ' queried in upper case, which is why CssClass is upper-cased for the attribute
            ' lookup.
            Dim linkButton As XmlElement = SelectGeneratedElement(rootNode, "LinkButton", "Button", nsManager)
            If linkButton IsNot Nothing Then
                Dim cssClass As String = "button_link"
                ' The class is read from the LinkButton's attribute, defaulting to button_link.
                Dim cssAttribute As XmlAttribute = linkButton.Attributes("GEN:" & StringUtils.InvariantUCase("CssClass"))
                If cssAttribute IsNot Nothing Then
                    cssClass = cssAttribute.InnerText
                End If
                CompositorHelper.SetCompositorPassThroughAttribute("Button", "CssClass", cssClass, definition)
            End If

            ' The definition file is written only when CheckIfSaveSuccess allows that path.
            If MigrationHelpers.CheckIfSaveSuccess(definitionPath, False, True, "saved") Then
                definition.PrintToFile(definitionPath)
            End If
        End If

        paginationSrc = SharedUtils.GetDesignThemesPath(CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing)) & "\Shared", "Pagination.html")
        paginationDst = SharedUtils.GetApplicationPath("Shared", "Pagination.html")
        ButtonLabelBuilder.CopyPaginationTemplate(paginationSrc, paginationDst)
    End Sub

    ''' <summary>
    ''' Strips the application path and the separator after it. With app path C:\Apps\Shop, the
    ''' input C:\Apps\Shop\Shared\ThemeButton.html gives Shared\ThemeButton.html. When the app path
    ''' already ends in a slash, only its length is skipped. The prefix is not checked, and a
    ''' fullPath shorter than the cut throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Function GetRelativeApplicationPath(ByVal fullPath As String) As String
        Dim appPath As String = SharedUtils.GetApplicationPath("", "")
        Dim startIndex As Integer = appPath.Length + 1
        If appPath.EndsWith("/") OrElse appPath.EndsWith("\") Then
            startIndex = appPath.Length
        End If
        Return fullPath.Substring(startIndex)
    End Function

    Friend Shared Function SelectGeneratedElement(ByVal node As XmlNode, ByVal elementName As String, ByVal controlName As String, ByVal nsManager As XmlNamespaceManager) As XmlElement
        Dim xpath As String = ".//GEN:" & StringUtils.InvariantUCase(elementName)
        If controlName IsNot Nothing AndAlso controlName.Trim() <> "" Then
            xpath = xpath & "[@GEN:NAME='" & controlName & "']"
        End If
        Return CType(node.SelectSingleNode(xpath, nsManager), XmlElement)
    End Function

    ''' <summary>
    ''' Runs GeneratePages with OnPageGenerated as the per-page callback. Any exception is posted as
    ''' a high-priority internal error, written to the event log, and turned into a False result, so
    ''' callers only see the Boolean.
    ''' </summary>
    Friend Shared Function GenerateTablePages(ByVal tables As Schema.TableDefinition2(), ByVal dataCache As Schema.ApplicationDataCache, ByVal fileChecksums As Checksums) As Boolean
        Dim success As Boolean = True
        Try
            GeneratePages(tables, dataCache, fileChecksums, New Schema.PageGenerator.GenerateCallback(AddressOf OnPageGenerated), False)
        Catch ex As Exception
            MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, ex.Message, MessageHub.MessagePriority.High, True)
            DesignerUtilities.WriteEventLog("New Page Wizard", ex.Message, "ProcessWizard.Process", ex, EventLogEntryType.Error)
            success = False
        End Try
        Return success
    End Function

    ''' <summary>
    ''' Upper-cases server and database invariantly and joins them with &lt;&gt;, so (srv1, Sales)
    ''' gives SRV1&lt;&gt;SALES and keys compare case-insensitively. This format differs from
    ''' BuildConnectionKey, which keeps case and uses ConnectionTableSeparator.
    ''' </summary>
    Friend Shared Function GetConnectionKey(ByVal dbConnection As DatabaseConnection) As String
        Dim server As String = dbConnection.DatabaseServer
        Dim database As String = dbConnection.DatabaseName
        Return StringUtils.InvariantUCase(server) & "<>" & StringUtils.InvariantUCase(database)
    End Function

    ''' <summary>
    ''' Looks up the project template for the language and project file format, then has
    ''' ApplicationProjectBuilder.CreateProject build dst from src with it. Any exception propagates
    ''' to the caller.
    ''' </summary>
    Private Shared Sub CopyFile(ByVal src As String, ByVal dst As String, ByVal remDirExt As String, ByVal codeLang As CodeLanguage, ByVal projectFileFormat As ApplicationProjectBuilder.ProjectFileFormatValue)
        Try
            Dim templatePath As String = DesignerUtilities.GetProjectTemplatePath(codeLang, projectFileFormat)
            ApplicationProjectBuilder.CreateProject(src, dst, codeLang, projectFileFormat, remDirExt, templatePath)

        Catch projectFileCopyException As Exception
            Throw projectFileCopyException
        End Try
    End Sub

    ''' <summary>
    ''' Creates newAppPath if needed and then confirms it exists and is writable. At the first
    ''' failure it posts trace messages and throws an Exception with a user-facing message. There
    ''' are three failure cases: creation raising an exception, the folder still missing afterwards,
    ''' and CanWriteToDirectory returning False.
    ''' </summary>
    Private Shared Sub CreateAppDirectory(ByVal newAppPath As String, ByVal appName As String)
        MessageHub.PostMessage(MessageHub.MessageLevel.Information, "Creating " & appName, MessageHub.MessagePriority.Trace, True)

        Dim appPath As String = Nothing
        Dim idex As Integer
        Try
            idex = newAppPath.LastIndexOf("\")
            If idex >= 0 Then
                appPath = newAppPath.Substring(0, idex)
            End If
        Catch ex As Exception
            Dim msg1 As String = "Could not set permissions on folder " & appPath
            DesignerUtilities.LogCaughtException(ex, msg1, "ProcessNewApplication.CreateAppDirectory()", EventLogEntryType.Warning)
            Throw New Exception(msg1)
        End Try

        Dim isAppDirectory As Boolean = False
        Try
            ' An existing folder is reused as it is; creation is attempted only when it is absent.
            If Not Directory.Exists(newAppPath) Then
                Directory.CreateDirectory(newAppPath)
            End If
            If Directory.Exists(newAppPath) Then
                isAppDirectory = True
                MessageHub.PostMessage(MessageHub.MessageLevel.Information, "Created application folder at " & newAppPath & ".", MessageHub.MessagePriority.Trace, True)
            End If
        Catch ex As Exception
            Dim msg As String = "Could not create the application folder " & newAppPath & ". The Error was " & ex.Message
            MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, msg, MessageHub.MessagePriority.Trace, True)
            DesignerUtilities.LogCaughtException(ex, msg, "ProcessNewApplication.CreateAppDirectory()", EventLogEntryType.Warning)
            Throw New Exception(msg)
        End Try

        ' Reached when creation returned without error but the folder is still absent. The three
        ' posted lines are repeated in the exception text.
        If Not isAppDirectory Then
            MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, "The folder """ & newAppPath & """ cannot be created.", MessageHub.MessagePriority.Trace, True)
            MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, "You may need to grant write permissions on the " & newAppPath & " folder to the logged in user or remove the read-only attribute.", MessageHub.MessagePriority.Trace, True)
            MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, "Alternatively, you may choose a different directory.", MessageHub.MessagePriority.Trace, True)
            Throw New Exception("The folder """ & newAppPath & """ cannot be created." & vbCrLf & "You may need to grant write permissions on the " & newAppPath & " folder to the logged in user or remove the read-only attribute." & vbCrLf & "Alternatively, you may choose a different folder.")
        End If

        ' Writability is tested even for a folder that existed before this call.
        If Not DesignerUtilities2.CanWriteToDirectory(newAppPath) Then
            Dim msg As String = "GalvaVik Designer is unable to gain necessary write access to the application's directory: """ & newAppPath & """." & _
                                "  You may need to grant write permissions on the " & newAppPath & " folder to the logged in user or remove the read-only attribute."
            MessageHub.PostMessage(MessageHub.MessageLevel.InternalError, msg, MessageHub.MessagePriority.Trace, True)
            Throw New Exception(msg)
        End If
    End Sub

    ''' <summary>
    ''' Writes the wizard's choices into an AppInfoSettings object, either the one passed in or
    ''' GetApplicationSettings' result, and saves it. Name, Short_Name, Namespace, Directory and
    ''' both version options are set only for a new application, so edit mode never changes them.
    ''' VirtualDirectory and Theme are written in both modes.
    ''' </summary>
    Private Shared Sub SaveNewApplication(ByVal isEditMode As Boolean, ByVal appShortName As String, ByVal appNameSpace As String, ByVal appDir As String, ByVal appVirtualDir As String, ByVal appTheme As String, Optional ByVal theAppInfo As AppInfoSettings = Nothing)

        Dim settings As AppInfoSettings
        If Not theAppInfo Is Nothing Then
            settings = theAppInfo
        Else
            settings = AppInfoSettings.GetApplicationSettings()
        End If

        Dim oldAppDir As String
        Dim version As String = SharedUtils.GetVersionMajorMinorBuild()

        If Not isEditMode Then
            settings.SetOptionValue("Name", appShortName, Nothing)
            settings.SetOptionValue("Short_Name", appShortName, Nothing)
            settings.SetOptionValue("Namespace", appNameSpace, Nothing)
            settings.SetOptionValue("Directory", appDir, Nothing)
            ' OriginalVersion and Version start out equal for a new application, both taken from
            ' the trimmed major.minor.build string.
            settings.SetOptionValue("OriginalVersion", Trim(version), Nothing)
            settings.SetOptionValue("Version", Trim(version), Nothing)
        End If
        settings.SetOptionValue("VirtualDirectory", appVirtualDir, Nothing)
        settings.SetOptionValue("Theme", appTheme, Nothing)

        oldAppDir = SharedUtils.GetApplicationDirectory()

        ' Saving is skipped only in one case: an application directory is known, its AppInfo file
        ' path is non-empty, and CheckIfSaveSuccess returns False for that path. In every other
        ' case SaveAppSettings runs.
        If Not oldAppDir Is Nothing AndAlso Not oldAppDir.Trim = "" Then
            Dim oldAPPInfoDirPath As String = AppInfoSettings.GetFilePath(oldAppDir)

            If Not oldAPPInfoDirPath Is Nothing AndAlso Not oldAPPInfoDirPath = "" Then
                If MigrationHelpers.CheckIfSaveSuccess(oldAPPInfoDirPath, False, True, "saved") Then
                    settings.SaveAppSettings()
                End If
            Else
                settings.SaveAppSettings()
            End If
        Else
            settings.SaveAppSettings()
        End If

        AppInfoSettings.GetApplicationSettings()

        If isEditMode Then
            ' The open application's virtual directory is read from the session (as an open sets it).
            SessionState.Item("AppVirtualDirectory") = appVirtualDir
            ' Track Changes
            MessageHub.PostMessage(MessageHub.MessageLevel.Information, "Updated application information file AppInfo.xml.", MessageHub.MessagePriority.Trace, True)
        Else
            ' Track Changes
            MessageHub.PostMessage(MessageHub.MessageLevel.Information, "Created application information file AppInfo.xml.", MessageHub.MessagePriority.Trace, True)
        End If
    End Sub

    ''' <summary>
    ''' Forwards all arguments unchanged to DesignerContext.GenerateFiles.
    ''' </summary>
    Private Shared Sub GenerateFiles(ByVal appDir As String, ByVal appNameSpace As String, ByVal supportingCode As Boolean, ByVal filesMovedArrayList As ArrayList, ByVal fileDropPanel As GalvaVik.Designer.X.FileDropPanel)
        DesignerContext.GenerateFiles(appDir, appNameSpace, supportingCode, filesMovedArrayList, fileDropPanel)
    End Sub

    ''' <summary>
    ''' True only when appDir has a DataAccess or Data Access Layer folder, a Shared folder, and
    ''' fileName with the VB or C# project extension at its top level. For example, appDir
    ''' C:\Apps\Shop with fileName Shop checks for C:\Apps\Shop\Shop plus each language's extension.
    ''' </summary>
    Friend Shared Function HasAppCodeFile(ByVal appDir As String, ByVal fileName As String) As Boolean
        If Directory.Exists(appDir & "\DataAccess") OrElse Directory.Exists(appDir & "\Data Access Layer") Then
            If Directory.Exists(appDir & "\Shared") Then
                If File.Exists(appDir & "\" & fileName & "." & DesignerUtilities.GetProjectExtension(CodeLanguage.VB)) OrElse _
                    File.Exists(appDir & "\" & fileName & "." & DesignerUtilities.GetProjectExtension(CodeLanguage.CSharp)) Then
                    Return True
                End If
                Return False
            End If
        End If
        Return False
    End Function

#End Region

#Region "Right to left culture"

    ''' <summary>
    ''' Makes the default-named files match the text direction. The RightToLeft or LeftToRight
    ''' BaseStyles variant is copied over BaseStyles.css. Each .rtl.gif or .ltr.gif image is copied
    ''' over its plain name, and the theme's menu thumbnails in the design folder are swapped as
    ''' well. The date selector's arrow references are exchanged when they are in the wrong order.
    ''' In list-only mode nothing is written, and the returned list holds the destinations reported
    ''' as not saveable.
    ''' </summary>
    Friend Shared Function CollectLanguageDirectionFiles(ByVal appImageDirPath As String, ByVal isRightToLeftText As Boolean, Optional ByVal getListOnly As Boolean = False, Optional ByVal userForced As Boolean = False) As List(Of String)
        Dim fullCreatedFiles As New List(Of String)

        ' Taken from the application directory rather than from appImageDirPath.
        Dim appDateSelectorFileHTML As String = SharedUtils.GetApplicationDirectory() & "\Shared\DateSelector.html"
        ' Each marker includes the slash before the name and the closing quote after it, so a
        ' match needs the image name to end a quoted path.
        Dim arrowBegin As String = "/arrow_beg.gif"""
        Dim arrowLeft As String = "/arrow_left.gif"""
        Dim arrowRight As String = "/arrow_right.gif"""
        Dim arrowEnd As String = "/arrow_end.gif"""
        Dim dateSelectorTextFound As Boolean
        ' Placeholder for a three-step swap: the first marker becomes the placeholder, the second
        ' becomes the first, and the placeholder becomes the second. This way every occurrence of
        ' the two markers trades places.
        Dim tempImageNameHTML As String = "ISD_TEMP_IMAGE"
        Dim appDateSelectorTextHTML As String = Nothing
        Dim appDateSelectorBuilderHTML As StringBuilder = Nothing
        dateSelectorTextFound = False

        ' Check whether the Date Selector uses next and previous buttons for navigation.
        If File.Exists(appDateSelectorFileHTML) Then
            appDateSelectorTextHTML = DesignerUtilities.ToDisplayPath(appDateSelectorFileHTML)
            appDateSelectorBuilderHTML = New StringBuilder(appDateSelectorTextHTML)
            dateSelectorTextFound = True
        End If

        ' The thumbnails sit in the current theme's design folder, chosen from AppInfoSettings
        ' rather than from a parameter, so this pass changes design-theme files too.
        Dim menuThumbnailsPath As String = SharedUtils.GetDesignThemesPath(CStr(AppInfoSettings.Current.GetOptionValue("Theme", Nothing)) & "\Menu Panels\Thumbnails", "")

        If isRightToLeftText Then
            Dim srcBaseCSSFileName As String = appImageDirPath & "\Styles\BaseStyles.RightToLeft.css"
            Dim dstBaseCSSFileName As String = appImageDirPath & "\Styles\BaseStyles.css"
            ' The right-to-left source must exist in every mode, including list-only. The
            ' left-to-right branch below demands its source only outside list-only mode.
            If Not File.Exists(srcBaseCSSFileName) Then
                Throw New InvalidOperationException("Unable to setup the language direction because the file [" & srcBaseCSSFileName & "] does not exist.")
            End If
            If getListOnly Then
                If MigrationHelpers.CheckIfSaveSuccess(dstBaseCSSFileName, False, False, "saved") = False Then
                    fullCreatedFiles.Add(dstBaseCSSFileName)
                End If
            Else
                MigrationHelpers.TryCopyFile(srcBaseCSSFileName, dstBaseCSSFileName, Not userForced, userForced)
            End If

            ' getListOnly is passed as CopyIfExistsInBothPlaces' overwrite argument, so in
            ' list-only mode it only checks saveability. A False result adds the plain-named
            ' destination to the list.
            If Not CopyIfExistsInBothPlaces(menuThumbnailsPath & "\HorizontalMultiLevelMenu.rtl.gif", menuThumbnailsPath & "\HorizontalMultiLevelMenu.gif", getListOnly, userForced) Then
                fullCreatedFiles.Add(menuThumbnailsPath & "\HorizontalMultiLevelMenu.gif")
            End If
            If Not CopyIfExistsInBothPlaces(menuThumbnailsPath & "\VerticalMultiLevelMenu.rtl.gif", menuThumbnailsPath & "\VerticalMultiLevelMenu.gif", getListOnly, userForced) Then
                fullCreatedFiles.Add(menuThumbnailsPath & "\VerticalMultiLevelMenu.gif")
            End If

            ' Copy the right to left images over the default ones.
            Dim appstylesName As String = appImageDirPath & "\Images"
            ' Every image pair below follows the same pattern and is skipped silently when either
            ' file is missing, so themes without direction variants keep their images.
            Dim srcImageName As String = appstylesName & "\ButtonBarEdgeR.rtl.gif"
            Dim dstImageName As String = appstylesName & "\ButtonBarEdgeR.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarEdgeL.rtl.gif"
            dstImageName = appstylesName & "\ButtonBarEdgeL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarFirst.rtl.gif"
            dstImageName = appstylesName & "\ButtonBarFirst.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarPrevious.rtl.gif"
            dstImageName = appstylesName & "\ButtonBarPrevious.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarNext.rtl.gif"
            dstImageName = appstylesName & "\ButtonBarNext.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarLast.rtl.gif"
            dstImageName = appstylesName & "\ButtonBarLast.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarFirstOver.rtl.gif"
            dstImageName = appstylesName & "\ButtonBarFirstOver.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarPreviousOver.rtl.gif"
            dstImageName = appstylesName & "\ButtonBarPreviousOver.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarNextOver.rtl.gif"
            dstImageName = appstylesName & "\ButtonBarNextOver.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarLastOver.rtl.gif"
            dstImageName = appstylesName & "\ButtonBarLastOver.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            'Get the Button bar background if ButtonBar is to the right of the screen
            srcImageName = appstylesName & "\ButtonBarBackground.gif"
            ' In the right-to-left set, the background image becomes the left divider and the
            ' divider image becomes the right one. The left-to-right branch assigns them the other
            ' way round.
            dstImageName = appstylesName & "\ButtonBarDividerL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarDivider.gif"
            dstImageName = appstylesName & "\ButtonBarDividerR.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            'Left arrow for menu
            srcImageName = appstylesName & "\menuEdgeL.rtl.gif"
            dstImageName = appstylesName & "\menuEdgeL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            'Right arrow for menu
            srcImageName = appstylesName & "\menuEdgeR.rtl.gif"
            dstImageName = appstylesName & "\menuEdgeR.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\paginationRowEdgeL.rtl.gif"
            dstImageName = appstylesName & "\paginationRowEdgeL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            'Pagination bar curve on the right
            srcImageName = appstylesName & "\paginationRowEdgeR.rtl.gif"
            dstImageName = appstylesName & "\paginationRowEdgeR.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            'Signin arrow image
            srcImageName = appstylesName & "\signInBarL.rtl.gif"
            dstImageName = appstylesName & "\signInBarL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\MLMBullet1.rtl.gif"
            dstImageName = appstylesName & "\MLMBullet1.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\MLMBullet2.rtl.gif"
            dstImageName = appstylesName & "\MLMBullet2.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            ' Handle date selector navigation.
            If dateSelectorTextFound Then
                ' Swaps when arrow_left first appears before arrow_right in the original text. For
                ' example, left at index 120 and right at 300 trigger the swap. When neither
                ' marker is present, both indexes are -1 and nothing changes.
                If appDateSelectorTextHTML.IndexOf(arrowLeft, StringComparison.InvariantCulture) < appDateSelectorTextHTML.IndexOf(arrowRight, StringComparison.InvariantCulture) Then
                    appDateSelectorBuilderHTML.Replace(arrowLeft, tempImageNameHTML)
                    appDateSelectorBuilderHTML.Replace(arrowRight, arrowLeft)
                    appDateSelectorBuilderHTML.Replace(tempImageNameHTML, arrowRight)
                End If
                ' Same test for the begin and end arrows. Positions come from the unmodified text,
                ' so the first swap does not affect this comparison.
                If appDateSelectorTextHTML.IndexOf(arrowBegin, StringComparison.InvariantCulture) < appDateSelectorTextHTML.IndexOf(arrowEnd, StringComparison.InvariantCulture) Then
                    appDateSelectorBuilderHTML.Replace(arrowBegin, tempImageNameHTML)
                    appDateSelectorBuilderHTML.Replace(arrowEnd, arrowBegin)
                    appDateSelectorBuilderHTML.Replace(tempImageNameHTML, arrowEnd)
                End If
            End If
        Else
            Dim srcBaseCSSFileName As String = appImageDirPath & "\Styles\BaseStyles.LeftToRight.css"
            Dim dstBaseCSSFileName As String = appImageDirPath & "\Styles\BaseStyles.css"
            If Not File.Exists(srcBaseCSSFileName) And Not getListOnly Then
                Throw New InvalidOperationException("Unable to setup the language direction because the file [" & srcBaseCSSFileName & "] does not exist.")
            End If
            If getListOnly Then
                If MigrationHelpers.CheckIfSaveSuccess(dstBaseCSSFileName, False, False, "saved") = False Then
                    fullCreatedFiles.Add(dstBaseCSSFileName)
                End If
            Else
                MigrationHelpers.TryCopyFile(srcBaseCSSFileName, dstBaseCSSFileName, Not userForced, userForced)
            End If

            If Not CopyIfExistsInBothPlaces(menuThumbnailsPath & "\HorizontalMultiLevelMenu.ltr.gif", menuThumbnailsPath & "\HorizontalMultiLevelMenu.gif", getListOnly, userForced) Then
                fullCreatedFiles.Add(menuThumbnailsPath & "\HorizontalMultiLevelMenu.gif")
            End If
            If Not CopyIfExistsInBothPlaces(menuThumbnailsPath & "\VerticalMultiLevelMenu.ltr.gif", menuThumbnailsPath & "\VerticalMultiLevelMenu.gif", getListOnly, userForced) Then
                fullCreatedFiles.Add(menuThumbnailsPath & "\VerticalMultiLevelMenu.gif")
            End If

            ' Copy the left to right images over the default ones.
            Dim appstylesName As String = appImageDirPath & "\Images"
            Dim srcImageName As String = appstylesName & "\ButtonBarEdgeR.ltr.gif"
            Dim dstImageName As String = appstylesName & "\ButtonBarEdgeR.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarEdgeL.ltr.gif"
            dstImageName = appstylesName & "\ButtonBarEdgeL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarFirst.ltr.gif"
            dstImageName = appstylesName & "\ButtonBarFirst.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarPrevious.ltr.gif"
            dstImageName = appstylesName & "\ButtonBarPrevious.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarNext.ltr.gif"
            dstImageName = appstylesName & "\ButtonBarNext.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarLast.ltr.gif"
            dstImageName = appstylesName & "\ButtonBarLast.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarFirstOver.ltr.gif"
            dstImageName = appstylesName & "\ButtonBarFirstOver.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarPreviousOver.ltr.gif"
            dstImageName = appstylesName & "\ButtonBarPreviousOver.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarNextOver.ltr.gif"
            dstImageName = appstylesName & "\ButtonBarNextOver.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarLastOver.ltr.gif"
            dstImageName = appstylesName & "\ButtonBarLastOver.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            'Get the Button bar background if ButtonBar is to the left of the screen
            srcImageName = appstylesName & "\ButtonBarBackground.gif"
            dstImageName = appstylesName & "\ButtonBarDividerR.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\ButtonBarDivider.gif"
            dstImageName = appstylesName & "\ButtonBarDividerL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            'Arrow for menu
            srcImageName = appstylesName & "\menuEdgeL.ltr.gif"
            dstImageName = appstylesName & "\menuEdgeL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            'Arrow for menu
            srcImageName = appstylesName & "\menuEdgeR.ltr.gif"
            dstImageName = appstylesName & "\menuEdgeR.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\paginationRowEdgeL.ltr.gif"
            dstImageName = appstylesName & "\paginationRowEdgeL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\paginationRowEdgeR.ltr.gif"
            dstImageName = appstylesName & "\paginationRowEdgeR.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            'Signin arrow image
            srcImageName = appstylesName & "\signInBarL.ltr.gif"
            dstImageName = appstylesName & "\signInBarL.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\MLMBullet2.ltr.gif"
            dstImageName = appstylesName & "\MLMBullet2.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            srcImageName = appstylesName & "\MLMBullet1.ltr.gif"
            dstImageName = appstylesName & "\MLMBullet1.gif"
            If Not CopyIfExistsInBothPlaces(srcImageName, dstImageName, getListOnly, userForced) Then
                fullCreatedFiles.Add(dstImageName)
            End If

            ' Handle date selector navigation.
            If dateSelectorTextFound Then
                ' Mirror test: swaps only when arrow_left first appears after arrow_right, which
                ' restores left-before-right for left-to-right text.
                If appDateSelectorTextHTML.IndexOf(arrowLeft, StringComparison.InvariantCulture) > appDateSelectorTextHTML.IndexOf(arrowRight, StringComparison.InvariantCulture) Then
                    appDateSelectorBuilderHTML.Replace(arrowLeft, tempImageNameHTML)
                    appDateSelectorBuilderHTML.Replace(arrowRight, arrowLeft)
                    appDateSelectorBuilderHTML.Replace(tempImageNameHTML, arrowRight)
                End If
                If appDateSelectorTextHTML.IndexOf(arrowBegin) > appDateSelectorTextHTML.IndexOf(arrowEnd, StringComparison.InvariantCulture) Then
                    appDateSelectorBuilderHTML.Replace(arrowBegin, tempImageNameHTML)
                    appDateSelectorBuilderHTML.Replace(arrowEnd, arrowBegin)
                    appDateSelectorBuilderHTML.Replace(tempImageNameHTML, arrowEnd)
                End If
            End If
        End If

        ' The date selector is written back whenever it was found and CheckIfSaveSuccess allows
        ' it, even if no swap happened. userForced is passed through to that check.
        If dateSelectorTextFound Then
            If getListOnly Then
                If MigrationHelpers.CheckIfSaveSuccess(appDateSelectorFileHTML, False, False, "saved") = False Then
                    fullCreatedFiles.Add(appDateSelectorFileHTML)
                End If
            ElseIf MigrationHelpers.CheckIfSaveSuccess(appDateSelectorFileHTML, Not userForced, userForced, "saved") Then
                SharedUtils.WriteTextFile(appDateSelectorFileHTML, appDateSelectorBuilderHTML.ToString(), False, True)
            End If
        End If
        Return fullCreatedFiles
    End Function

    ''' <summary>
    ''' This function copies the srcImageName to the dstImageName if both exist.
    ''' If either does not exist it just returns without copying anything.
    ''' If overwrite is true then it only checks whether the dstImageName can be written.
    ''' </summary>
    Private Shared Function CopyIfExistsInBothPlaces(ByVal srcImageName As String, _
            ByVal dstImageName As String, _
            Optional ByVal overwrite As Boolean = False, _
            Optional ByVal userForced As Boolean = False) As Boolean
        ' Returns True when either file is missing, when the save check passes in overwrite mode,
        ' or when the copy succeeds. It returns False only for a failed save check or a failed
        ' TryCopyFile, and callers add the destination to their list on False.
        If File.Exists(srcImageName) AndAlso File.Exists(dstImageName) Then

            If overwrite Then
                If MigrationHelpers.CheckIfSaveSuccess(dstImageName, False, False, "saved") = False Then
                    Return False
                End If
            Else
                If MigrationHelpers.TryCopyFile(srcImageName, dstImageName, Not userForced, userForced) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
        Return True
    End Function

#End Region

#Region "Detection of right to left language direction"

    ''' <summary>
    ''' Looks only at the theme's design BaseStyles.css. A blank theme name, a missing file or empty
    ''' text each give False.
    ''' </summary>
    Friend Shared Function IsRightToLeftTheme(ByVal theme As String) As Boolean
        If theme Is Nothing OrElse theme.Trim = "" Then
            Return False
        End If

        Dim temp As String
        Dim themeToLook As String = ""
        themeToLook = SharedUtils.GetDesignThemesPath(theme, "BaseStyles.css")

        If Not (File.Exists(themeToLook)) Then
            Return False
        End If

        ' Quick filter. JUST use the first 100 characters to look for rtl.
        ' This is OK because of we are looking for ".class {direction: rtl;"
        ' which is standard.
        temp = DesignerUtilities.ToDisplayPath(themeToLook)
        If temp IsNot Nothing AndAlso temp.Length > 100 Then
            ' A direction rule that starts later, for example at character 150, is not seen, and
            ' the theme counts as left-to-right.
            temp = temp.Substring(0, 100)
        End If

        If temp Is Nothing OrElse temp.Trim = "" Then
            Return False
        End If

        ' Case is ignored, but exactly one space is required, so "direction:rtl;" is not found.
        ' Text shorter than 100 characters is searched whole.
        If StringUtils.InvariantUCase(temp).IndexOf(StringUtils.InvariantUCase("direction: rtl;"), StringComparison.InvariantCulture) >= 0 Then
            Return True
        End If
        Return False

    End Function

#End Region

#Region "Connection Table Unique String generation"
    'Returns the unique internal key for the database connection
    Friend Shared Function BuildConnectionKey(ByVal dbConnectionServer As String, ByVal dbConnectionDB As String) As String
        ' Joins server and database with ConnectionTableSeparator and keeps their case. For
        ' example, (srv1, Sales) gives srv1<ISD_UNIQUE_CONNECTION_TABLE>Sales, and
        ' SplitConnectionKey reverses it.
        Return dbConnectionServer & ConnectionTableSeparator & dbConnectionDB
    End Function

    Friend Shared Function SplitConnectionKey(ByVal connectionNode As String) As String()
        ' With limit -1 and a binary compare, every part is returned, so a key built by
        ' BuildConnectionKey gives two elements, server first. A name that itself contains the
        ' separator would give more.
        Return Split(connectionNode, ConnectionTableSeparator, -1, CompareMethod.Binary)
    End Function
#End Region

End Class
End Namespace
