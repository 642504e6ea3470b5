Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Designer

    ''' <summary>
    ''' Checks and defaults of the application wizard. Each Validate function returns "" for a
    ''' good value and the message to show otherwise.
    ''' </summary>
    Partial Friend Class AppWizardUtils

        Private Sub New()
        End Sub

        Friend Const NewApplicationNamePrefix As String = "MyApp"

        Private Shared ReadOnly IdentifierPattern As New Regex("^[A-Za-z_][A-Za-z0-9_]*$")

        ''' <summary>
        ''' MyApp1, MyApp2, ...: the first name not yet used by a folder in the default
        ''' application folder.
        ''' </summary>
        Friend Shared ReadOnly Property GetNewApplicationName() As String
            Get
                Dim parent As String = DesignerSettings.Current.Defaultdirectory
                Dim number As Integer = 1
                While parent <> "" AndAlso Directory.Exists(SharedUtils.JoinPath(parent, NewApplicationNamePrefix & number))
                    number += 1
                End While
                Return NewApplicationNamePrefix & number
            End Get
        End Property

        Friend Shared Function ValidateAppName(ByVal appName As String) As String
            If appName Is Nothing OrElse appName.Trim() = "" Then Return "Please enter an application name."
            If Not IdentifierPattern.IsMatch(appName.Trim()) Then
                Return "The application name """ & appName & """ may contain only letters, digits and underscores, and must not start with a digit."
            End If
            Return ""
        End Function

        ''' <summary>A namespace: identifiers joined by dots.</summary>
        Friend Shared Function ValidateNameSpace(ByVal namespaceName As String) As String
            If namespaceName Is Nothing OrElse namespaceName.Trim() = "" Then Return "Please enter a namespace."
            For Each part As String In namespaceName.Trim().Split("."c)
                If Not IdentifierPattern.IsMatch(part) Then
                    Return "The namespace """ & namespaceName & """ must be names of letters, digits and underscores joined by dots."
                End If
            Next
            Return ""
        End Function

        ''' <summary>A full folder path; with mustExist the folder must already be there.</summary>
        Friend Shared Function ValidateDirectory(ByVal folder As String, ByVal mustExist As Boolean) As String
            If folder Is Nothing OrElse folder.Trim() = "" Then Return "Please enter an application folder."
            If folder.IndexOfAny(Path.GetInvalidPathChars()) >= 0 OrElse Not Path.IsPathRooted(folder) Then
                Return "The application folder """ & folder & """ is not a valid full path."
            End If
            If mustExist AndAlso Not Directory.Exists(folder) Then Return "The application folder """ & folder & """ does not exist."
            Return ""
        End Function

        ''' <summary>A virtual directory: letters, digits, "_", "-" and "." only.</summary>
        Friend Shared Function ValidateVirtualDirectory(ByVal virtualDirectory As String) As String
            If virtualDirectory Is Nothing OrElse virtualDirectory.Trim() = "" Then Return "Please enter a virtual directory."
            If Not Regex.IsMatch(virtualDirectory.Trim(), "^[A-Za-z0-9_.\-]+$") Then
                Return "The virtual directory """ & virtualDirectory & """ may contain only letters, digits, ""_"", ""-"" and "".""."
            End If
            Return ""
        End Function

        Friend Shared Function ValidateCultureFormatting(ByVal cultureName As String) As String
            Return ValidateCulture(cultureName, "formatting")
        End Function

        Friend Shared Function ValidateCultureMessages(ByVal cultureName As String) As String
            Return ValidateCulture(cultureName, "messages")
        End Function

        ''' <summary>"" (the invariant culture) or the name of a culture this system knows.</summary>
        Private Shared Function ValidateCulture(ByVal cultureName As String, ByVal use As String) As String
            If cultureName Is Nothing OrElse cultureName.Trim() = "" Then Return ""
            Try
                CultureInfo.GetCultureInfo(cultureName.Trim())
                Return ""
            Catch ex As CultureNotFoundException
                Return "The culture """ & cultureName & """ chosen for " & use & " is not known."
            End Try
        End Function

        ''' <summary>True when the folder already holds a designer application (an AppInfo.xml).</summary>
        Friend Shared Function IsDesignerApp(ByVal folder As String, ByVal appName As String) As Boolean
            If String.IsNullOrEmpty(folder) Then Return False
            Return File.Exists(SharedUtils.JoinPath(folder, "Source", AppInfoSettings.FileName)) OrElse File.Exists(SharedUtils.JoinPath(folder, AppInfoSettings.FileName))
        End Function

        Friend Shared Function IsAppThemeRightToLeft(ByVal appDirectory As String) As Boolean
            Return SharedUtils.IsAppThemeRightToLeft(appDirectory, Nothing)
        End Function

        ''' <summary>
        ''' Makes the application's style sheet read right to left or left to right, by copying
        ''' Style.RightToLeft.css or Style.LeftToRight.css of its Styles folder over Style.css.
        ''' </summary>
        Friend Shared Sub SetupAppThemeDirection(ByVal appDirectory As String, ByVal rightToLeft As Boolean)
            Dim styles As String = SharedUtils.JoinPath(appDirectory, "Styles")
            For Each baseName As String In New String() {"Style", "BaseStyles"}
                Dim source As String = SharedUtils.JoinPath(styles, baseName & If(rightToLeft, ".RightToLeft.css", ".LeftToRight.css"))
                If File.Exists(source) Then File.Copy(source, SharedUtils.JoinPath(styles, baseName & ".css"), True)
            Next
        End Sub

        ''' <summary>
        ''' Copies the style sheets of a page style (the .css files of its Design Themes folder) into
        ''' the application's Styles folder; existing files are replaced only with overwrite.
        ''' </summary>
        Friend Shared Sub CopyThemeFiles(ByVal appDirectory As String, ByVal theme As String, ByVal overwrite As Boolean)
            Dim source As String = SharedUtils.GetDesignThemesPath(theme, "")
            If Not Directory.Exists(source) Then Throw New DirectoryNotFoundException("The page style " & theme & " is not installed in " & source & ".")
            Dim target As String = SharedUtils.JoinPath(appDirectory, "Styles")
            Directory.CreateDirectory(target)
            For Each file As String In Directory.GetFiles(source, "*.css")
                Dim destination As String = Path.Combine(target, Path.GetFileName(file))
                If overwrite OrElse Not IO.File.Exists(destination) Then IO.File.Copy(file, destination, True)
            Next
        End Sub

        ''' <summary>The full path of the open application's default menu layout.</summary>
        Friend Shared Function GetCurrentMenuLayoutFullPath() As String
            Dim relative As String = AppInfoSettings.Current.GetOptionString("DefaultMenuLocation", Nothing, "")
            If relative = "" Then Return ""
            Return SharedUtils.GetApplicationPath("", relative)
        End Function

        ''' <summary>The key of a table of a connection: connection.table.</summary>
        Friend Shared Function JoinConnectionTable(ByVal connectionName As String, ByVal tableName As String) As String
            Return connectionName & "." & tableName
        End Function

    End Class

End Namespace
