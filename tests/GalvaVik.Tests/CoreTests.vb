Imports System.IO
Imports GalvaVik.Designer

Public Class CoreTests

    ''' <summary>
    ''' Each call makes a new GUID-named folder, so settings files from different tests never share
    ''' a path.
    ''' </summary>
    Private Shared Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "core-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub ShippedDesignerConfigIsFoundUnderTheDesignerFolderAndPointsActivationAtThisMachine()
        ' An empty subfolder gives a path directly in the Designer folder under the code path.
        Dim configPath As String = SharedUtils.GetDesignerPath("", "Designer.config")
        Assert.Equal(Path.Combine(SharedUtils.GetCodePath(), "Designer", "Designer.config"), configPath)
        Assert.True(File.Exists(configPath))
        Dim server As New GalvaVik.Tools.ActivationServer()
        ' ApplyActivationUrl sets the proxy Url from the shipped configuration, which points to
        ' the loopback address.
        WebServiceConfigurator.ApplyActivationUrl(server)
        Assert.StartsWith("http://127.0.0.1:", server.Url)
        Assert.True(File.Exists(SharedUtils.GetDesignerPath("Xml", "Migration60.xml")))
    End Sub

    <Fact>
    Public Sub SettingsWrittenToDesignerConfigAreReadBackByTheNextStart()
        Dim configPath As String = Path.Combine(TempFolder(), "Designer.config")
        ' The file does not exist yet, so defaults apply: ViewToolbox starts True.
        Dim settings As New DesignerSettings(configPath)
        Assert.True(settings.ViewToolbox)
        ' No Save call follows; each setter's value must reach the file for the second instance to
        ' read it.
        settings.WindowWidth = "800"
        settings.ViewToolbox = False
        settings.LastOpenApplication = "C:\Apps\Shop"
        settings.SplitterDistance1 = 120

        ' A second instance on the same path sees all four values. WindowHeight was never set and
        ' reads "".
        Dim reread As New DesignerSettings(configPath)
        Assert.Equal("800", reread.WindowWidth)
        Assert.False(reread.ViewToolbox)
        Assert.Equal("C:\Apps\Shop", reread.LastOpenApplication)
        Assert.Equal(120, reread.SplitterDistance1)
        Assert.Equal("", reread.WindowHeight)
    End Sub

    <Fact>
    Public Sub PathsJoinAnySeparatorAndApplicationPathsFollowTheOpenApplication()
        Dim sep As String = Path.DirectorySeparatorChar.ToString()
        ' A leading backslash in the subfolder is accepted, and every separator becomes the
        ' platform's own.
        Assert.Equal(SharedUtils.GetCodePath() & sep & "Designer" & sep & "CodeGenerator" & sep & "Templates",
                     SharedUtils.GetDesignerPath("\CodeGenerator\Templates", ""))
        Assert.Equal(SharedUtils.GetCodePath() & sep & "Designer" & sep & "Design Themes" & sep & "Blue" & sep & "Style.css",
                     SharedUtils.GetDesignThemesPath("Blue", "Style.css"))
        ' GetApplicationPath roots at SessionState "AppDirectory": "/apps/shop" with
        ' "App_Code\Orders" and "x.vb" gives /apps/shop/App_Code/Orders/x.vb, using the platform's
        ' separator.
        SessionState.Item("AppDirectory") = "/apps/shop"
        Try
            Assert.Equal("/apps/shop" & sep & "App_Code" & sep & "Orders" & sep & "x.vb", SharedUtils.GetApplicationPath("App_Code\Orders", "x.vb"))
        Finally
            ' The key is removed in Finally, so later tests find no open application.
            SessionState.Remove("AppDirectory")
        End Try
        Assert.False(ApplicationFunctions.IsApplicationOpen)
    End Sub

    <Fact>
    Public Sub AppInfoOptionsRoundTripThroughAppInfoXmlAndSourceTakesPriority()
        Dim appFolder As String = TempFolder()
        ' The new folder has no AppInfo.xml. SmoothPanelUpdate is written under
        ' GeneralAppOptions/PageControls, and the SmoothPanelUpdate property below still reads it
        ' back.
        Dim settings As AppInfoSettings = AppInfoSettings.GetApplicationSettings(appFolder)
        settings.SetOptionValue("Theme", "Blue", Nothing)
        settings.SetOptionValue("SmoothPanelUpdate", "False", "GeneralAppOptions/PageControls")
        settings.SetOptionValue("FrameworkVersion", "2.0", Nothing)
        ' SaveAppSettings writes AppInfo.xml into the application folder, where the reread finds
        ' it.
        settings.SaveAppSettings()
        Assert.True(File.Exists(Path.Combine(appFolder, "AppInfo.xml")))

        Dim reread As AppInfoSettings = AppInfoSettings.GetApplicationSettings(appFolder)
        Assert.Equal("Blue", reread.GetOptionString("Theme", Nothing, ""))
        Assert.False(reread.SmoothPanelUpdate)
        ' The stored text "2.0" maps to Framework20.
        Assert.Equal(DesignerSettings.WhichFrameworkVersion.Framework20, reread.GetFrameworkFromString())
        ' No Version option was ever set, so GetVersionAsVersion throws InvalidOperationException.
        Assert.Throws(Of InvalidOperationException)(Function() reread.GetVersionAsVersion())

        ' An AppInfo.xml under Source wins over the one at the root, so Theme reads Green, not the
        ' saved Blue.
        Directory.CreateDirectory(Path.Combine(appFolder, "Source"))
        File.WriteAllText(Path.Combine(appFolder, "Source", "AppInfo.xml"), "<AppInfo><Theme>Green</Theme></AppInfo>")
        Assert.Equal("Green", AppInfoSettings.GetApplicationSettings(appFolder).GetOptionString("Theme", Nothing, ""))
    End Sub

    <Fact>
    Public Sub FrameworkAndLanguageTextsReadBackToTheSameValues()
        ' The mapping runs both ways: NET35 gives "3.5" and "1.1" gives v1_1. Unlisted text gives
        ' Unknown, and an empty language falls back to VB.
        Assert.Equal("3.5", DesignerSettings.GetFrameworkString(DesignerSettings.WhichFrameworkVersion.NET35))
        Assert.Equal(DesignerSettings.WhichFrameworkVersion.v1_1, DesignerSettings.GetFrameworkFromString("1.1"))
        Assert.Equal(DesignerSettings.WhichFrameworkVersion.Unknown, DesignerSettings.GetFrameworkFromString("9.9"))
        Assert.Equal(System.Management.CodeLanguage.CSharp, DesignerSettings.GetCodeLanguageFromString("C#"))
        Assert.Equal(System.Management.CodeLanguage.VB, DesignerSettings.GetCodeLanguageFromString(""))
    End Sub

    <Fact>
    Public Sub TableAndPageNamesBecomeIdentifiersAndFileNames()
        ' Spaces become underscores, and a name starting with a digit gets a leading underscore
        ' ("2005 Sales" becomes "_2005_Sales").
        Assert.Equal("Order_Details", NameFormatter.ToIdentifier("Order Details"))
        Assert.Equal("_2005_Sales", NameFormatter.ToIdentifier("2005 Sales"))
        ' A file name is the identifier, then the kind suffix, then the language's extension.
        Assert.Equal("Order_DetailsRecord.cs", NamingPolicy.GetRecordClassFileName("Order Details", System.Management.CodeLanguage.CSharp))
        Assert.Equal("BaseOrdersSqlTable.vb", NamingPolicy.GetTableSqlAccessBaseClassFileName("Orders", System.Management.CodeLanguage.VB))
        ' The extension comes back without a leading dot.
        Assert.Equal("ascx.vb", NameFormatter.GetFileExtension(NameFormatter.GeneratedFileType.ComponentSafeClass, System.Management.CodeLanguage.VB))
        ' ToDisplayName puts a space before the inner capital ("OrderDate" becomes "Order Date").
        Assert.Equal("Order Date", NameFormatter.ToDisplayName("OrderDate"))
    End Sub

    <Fact>
    Public Sub TwoEditorsOfOneConfigKeepEachOthersEntries()
        Dim configPath As String = Path.Combine(TempFolder(), "Designer.config")
        File.WriteAllText(configPath, "<configuration><appSettings><add key=""Old"" value=""1"" /></appSettings></configuration>")
        ' Both editors load the file before either one saves.
        Dim first As New AppSettingsEditor(configPath)
        Dim second As New AppSettingsEditor(configPath)
        second.Add("Added", "2")
        second.Save()
        ' The first editor still holds the contents from before the second one's save. Yet after
        ' its own Save, the "Added" entry must survive next to its own changes.
        first.Remove(first.Item("Old"))
        first.Add("Changed", "3")
        first.Save()

        Dim reread As New AppSettingsEditor(configPath)
        ' Item gives Nothing for a key that is absent.
        Assert.Null(reread.Item("Old"))
        Assert.Equal("2", reread.Item("Added").Value)
        Assert.Equal("3", reread.Item("Changed").Value)
    End Sub

    ' The main window's start thread reads the proxy settings of Designer.config while the window
    ' writes its settings there: each write lands whole and the file stays readable.
    <Fact>
    Public Sub DesignerConfigWrittenWhileTheStartThreadReadsItStaysWhole()
        ' The current width is kept so the shared Designer.config can be restored after the test.
        Dim width As String = DesignerSettings.Current.WindowWidth
        Dim reading As Boolean = True
        ' The thread keeps reading until the flag is cleared.
        Dim reader As New Threading.Thread(Sub()
                                               Do While reading
                                                   DesignerUI.Main.MainForm.GetRequestTimeOut()
                                               Loop
                                           End Sub)
        reader.Start()
        Try
            For i As Integer = 1 To 300
                ' Mod binds tighter than +, so the writes alternate between "801" and "800" for
                ' 300 rounds.
                DesignerSettings.Current.WindowWidth = CStr(800 + i Mod 2)
            Next
        Finally
            ' The flag is cleared and the thread joined before the restore, so no read overlaps
            ' the final write.
            reading = False
            reader.Join()
            DesignerSettings.Current.WindowWidth = width
        End Try
        ' A fresh instance reads the file from disk, which shows the file still parses and holds
        ' the restored width.
        Assert.Equal(width, New DesignerSettings(DesignerSettings.Current.FilePath).WindowWidth)
    End Sub

    <Fact>
    Public Sub WizardChecksRejectBadNamesAndAcceptGoodOnes()
        ' An empty string means the name is valid; any other text is the error message.
        Assert.Equal("", AppWizardUtils.ValidateNameSpace("Shop.Web"))
        ' The doubled dot, the leading digit and the unknown culture name below are each rejected.
        Assert.NotEqual("", AppWizardUtils.ValidateNameSpace("Shop..Web"))
        Assert.NotEqual("", AppWizardUtils.ValidateAppName("1Shop"))
        Assert.Equal("", AppWizardUtils.ValidateCultureMessages("fr-FR"))
        Assert.NotEqual("", AppWizardUtils.ValidateCultureMessages("xx-NOPE"))
    End Sub

End Class
