Imports System.IO
Imports System.Management

Namespace Designer

    ''' <summary>
    ''' Facts about the open application: its folder, name, namespace and language, the pages
    ''' its security and start settings name, and its files.
    ''' </summary>
    Partial Friend Class ApplicationFunctions

        Private Sub New()
        End Sub

        Friend Shared Function GetApplicationDirectory() As String
            Return SharedUtils.GetApplicationDirectory()
        End Function

        Friend Shared ReadOnly Property IsApplicationOpen() As Boolean
            Get
                Return GetApplicationDirectory() <> ""
            End Get
        End Property

        ''' <summary>The short name of the open application.</summary>
        Friend Shared Function GetApplicationName() As String
            Return SessionState.ItemAsString("AppShortName")
        End Function

        Friend Shared Function GetApplicationNamespace() As String
            Return SessionState.ItemAsString("AppNamespace")
        End Function

        Friend Shared ReadOnly Property GetApplicationVirtualDirectory() As String
            Get
                Return SessionState.ItemAsString("AppVirtualDirectory")
            End Get
        End Property

        Friend Shared Function GetApplicationCodeLanguage() As CodeLanguage
            Return AppInfoSettings.Current.GetCodeLanguageFromString()
        End Function

        ''' <summary>True for an application on .NET 2.0 or later (2.0, 3.0, 3.5, 4.0).</summary>
        Friend Shared Function IsFrameWork20() As Boolean
            Dim version As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
            Return version >= DesignerSettings.WhichFrameworkVersion.V2_0
        End Function

        ''' <summary>True for an application on .NET 1.0 or 1.1.</summary>
        Friend Shared Function IsFrameWork11() As Boolean
            Dim version As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
            Return version = DesignerSettings.WhichFrameworkVersion.V1_0 OrElse version = DesignerSettings.WhichFrameworkVersion.V1_1
        End Function

#Region "Pages named in the application settings"

        Private Shared Function GetPageOption(ByVal name As String) As String
            Return AppInfoSettings.Current.GetOptionString(name, Nothing, "")
        End Function

        ''' <summary>Stores the option in the open application's AppInfo.xml and saves it.</summary>
        Private Shared Sub SetPageOption(ByVal name As String, ByVal value As String)
            Dim settings As AppInfoSettings = AppInfoSettings.Current
            settings.SetOptionValue(name, value, Nothing)
            settings.SaveAppSettings()
        End Sub

        Friend Shared Function GetStartPage() As String
            Return GetPageOption("StartPage")
        End Function

        Friend Shared Sub SetStartPage(ByVal page As String)
            SetPageOption("StartPage", page)
        End Sub

        Friend Shared Function GetSignInPage() As String
            Return GetPageOption("SignInPage")
        End Function

        Friend Shared Sub SetSignInPage(ByVal page As String)
            SetPageOption("SignInPage", page)
        End Sub

        Friend Shared Function GetSignedOutPage() As String
            Return GetPageOption("SignedOutPage")
        End Function

        Friend Shared Sub SetSignedOutPage(ByVal page As String)
            SetPageOption("SignedOutPage", page)
        End Sub

        Friend Shared Function GetSignInTemplate() As String
            Return GetPageOption("SignInTemplate")
        End Function

        Friend Shared Sub SetSignInTemplate(ByVal template As String)
            SetPageOption("SignInTemplate", template)
        End Sub

        Friend Shared Function GetSignOutTemplate() As String
            Return GetPageOption("SignOutTemplate")
        End Function

        Friend Shared Sub SetSignOutTemplate(ByVal template As String)
            SetPageOption("SignOutTemplate", template)
        End Sub

#End Region

#Region "Folders and files"

        ''' <summary>The application's Shared folder.</summary>
        Friend Shared Function GetSharedDirectory() As String
            Return SharedUtils.GetApplicationPath("Shared", "")
        End Function

        ''' <summary>The application's Security folder; made when it is missing and create is set.</summary>
        Friend Shared Function GetSecurityDirectory(ByVal create As Boolean) As String
            Dim folder As String = SharedUtils.GetApplicationPath("Security", "")
            If create AndAlso Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            Return folder
        End Function

        ''' <summary>The full paths of the files matching pattern in folder (and, with recursive, below it).</summary>
        Friend Shared Function GetFilesOfPattern(ByVal folder As String, ByVal pattern As String, ByVal recursive As Boolean) As ArrayList
            Dim result As New ArrayList()
            If Directory.Exists(folder) Then
                result.AddRange(Directory.GetFiles(folder, pattern, If(recursive, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)))
            End If
            Return result
        End Function

        ''' <summary>
        ''' The resource files of the open application: those in App_GlobalResources (.NET 2.0 and
        ''' later) or in Bin (.NET 1.x).
        ''' </summary>
        Friend Shared Function GetResxFileInfos() As FileInfo()
            Dim folder As String = SharedUtils.GetApplicationPath(If(IsFrameWork20(), "App_GlobalResources", "Bin"), "")
            If Not Directory.Exists(folder) Then Return New FileInfo() {}
            Return New DirectoryInfo(folder).GetFiles("*.resx")
        End Function

#End Region

    End Class

End Namespace
