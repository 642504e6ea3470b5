Imports BaseClasses.Configuration.ApplicationSettings
Imports BaseClasses.Utils
Imports System.IO
Imports System.Xml

Namespace Designer

Partial Friend Class WebConfigEditor


#Region "Public Methods"

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    Friend Sub New()

        Dim configPath As String = SharedUtils.GetApplicationPath("", "Web.config")

        ' The path is computed once and never recomputed, so this loop ends only after the user
        ' restores the file at this same path. Each pass shows the error again.
        While Not File.Exists(configPath)
            Dim arrList As New ArrayList
            arrList.Add("The Web.Config file [" & configPath & "] does not exist.  Please recover the web.config.")
            DesignerUtilities2.ShowErrorList(Nothing, "Error", arrList)
        End While

        FilePath = configPath

        ' This retries until the document parses. The user fixes the file and clicks OK, and the
        ' load runs again. A parse error never leaves the constructor with ConfigDocument unset.
        While True
            Try
                ConfigDocument = DesignerCache.LoadXmlDocument(DesignerCache.ReadCachedFile(FilePath), False)
            Catch e As Exception
                DesignerUtilities2.ShowMessage(Nothing, "Error", _
                    "The following error happens on web.config:" & _
                    ControlChars.NewLine & ControlChars.NewLine & "  " & e.Message & _
                    ControlChars.NewLine & ControlChars.NewLine & "Please fix this error and then click OK.")
                Continue While
            End Try
            Exit While
        End While

        ' A namespace manager is created only when the root element has a non-blank namespace.
        ' Otherwise NsManager stays Nothing, and Nothing is what the settings editor receives.
        If ConfigDocument.DocumentElement.NamespaceURI IsNot Nothing AndAlso (Not ConfigDocument.DocumentElement.NamespaceURI.Trim() = "") Then
            NsManager = New XmlNamespaceManager(ConfigDocument.NameTable)
            NsManager.AddNamespace(NamespacePrefix, ConfigDocument.DocumentElement.NamespaceURI)
        End If

        SettingsEditor = New AppSettingsEditor(ConfigDocument, NsManager)
    End Sub

    Friend Sub New(ByVal xmldoc As String)

        ' This instance is built from an XML string rather than a file, so it has no file path.
        FilePath = Nothing

        ConfigDocument = DesignerCache.LoadXmlDocument(xmldoc, False)

        If ConfigDocument.DocumentElement.NamespaceURI IsNot Nothing AndAlso (Not ConfigDocument.DocumentElement.NamespaceURI.Trim() = "") Then
            NsManager = New XmlNamespaceManager(ConfigDocument.NameTable)
            NsManager.AddNamespace(NamespacePrefix, ConfigDocument.DocumentElement.NamespaceURI)
        End If

        SettingsEditor = New AppSettingsEditor(ConfigDocument, NsManager)

    End Sub

    ''' <summary>
    ''' The getter and setter share one value across all instances. Setting it from one editor
    ''' changes what every other editor sees.
    ''' </summary>
    Friend Shared Property ProjectConfig() As System.Configuration.Configuration
        Get
            Return SharedConfiguration
        End Get
        Set(ByVal configuration As System.Configuration.Configuration)
            SharedConfiguration = configuration
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets A collection of site map provider objects stored in the <see cref="System.Web.Configuration.SiteMapSection" /> section of the Web.config file.
    ''' </summary>
    Friend Shared Property ProjectSiteMap() As System.Web.Configuration.SiteMapSection
        Get
            Return SharedSiteMapSection
        End Get
        Set(ByVal mapSection As System.Web.Configuration.SiteMapSection)
            SharedSiteMapSection = mapSection
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets A collection of connection strings stored in the <see cref="System.Configuration.ConnectionStringsSection" /> section of the Web.config file.
    ''' </summary>
    Friend Shared Property ProjectConnectionStrings() As System.Configuration.ConnectionStringsSection
        Get
            Return SharedConnectionStrings
        End Get
        Set(ByVal connectionStrings As System.Configuration.ConnectionStringsSection)
            SharedConnectionStrings = connectionStrings
        End Set
    End Property

    Friend Shared Property ProjectMembership() As System.Web.Configuration.RoleManagerSection
        Get
            Return SharedRoleManager
        End Get
        Set(ByVal sectionHandler As System.Web.Configuration.RoleManagerSection)
            SharedRoleManager = sectionHandler
        End Set
    End Property

    ''' <summary>
    ''' Gets the fully qualified name of the file containing the Web application configuration settings.
    ''' </summary>
    Friend ReadOnly Property ConfigFilePath() As String
        Get
            Return FilePath
        End Get
    End Property

    Friend ReadOnly Property NameSpaceManager() As System.Xml.XmlNamespaceManager
        Get
            Return NsManager
        End Get
    End Property

    Friend ReadOnly Property AppSettingsEditor() As AppSettingsEditor
        Get
            Return SettingsEditor
        End Get
    End Property

    ''' <summary>
    ''' Retrieves an application setting.
    ''' </summary>
    ''' <param name="key">Specifies the unique identifier of the setting to retrieve.</param>
    Friend Overloads Function GetSetting(ByVal key As ConfigurationKey) As AppSettingsItem
        ' Lookup uses the key's ToString text, which must match the stored key.
        Return SettingsEditor.Item(key.ToString)
    End Function

    ''' <summary>
    ''' Retrieves an application setting.
    ''' </summary>
    ''' <param name="key">Specifies the unique identifier of the setting to retrieve.</param>
    Friend Overloads Function GetSetting(ByVal key As String) As AppSettingsItem
        Return SettingsEditor.Item(key)
    End Function

    ''' <summary>
    ''' Sets the value of an existing or new application setting.
    ''' </summary>
    ''' <param name="key">Specifies the unique identifier of the setting to set or add.</param>
    ''' <param name="value">Specifies the value to assign to the setting.</param>
    Friend Sub SetSetting(ByVal key As ConfigurationKey, ByVal value As String)

        ' Removing first keeps a single entry per key. The new item is then added by the editor
        ' rather than edited in place.
        Dim appSetting As AppSettingsItem = Me.GetSetting(key)
        If Not IsNothing(appSetting) Then
            SettingsEditor.Remove(appSetting)
        End If

        SettingsEditor.Add(New AppSettingsItem(key.ToString, value))

    End Sub

    ''' <summary>
    ''' Sets the value of an existing or new application setting.
    ''' </summary>
    ''' <param name="key">Specifies the unique identifier of the setting to set or add.</param>
    ''' <param name="value">Specifies the value to assign to the setting.</param>
    Friend Sub SetSettingByName(ByVal key As String, ByVal value As String)
        Dim appSetting As AppSettingsItem = Me.GetSetting(key)
        If Not IsNothing(appSetting) Then
            SettingsEditor.Remove(appSetting)
        End If

        SettingsEditor.Add(New AppSettingsItem(key, value))
    End Sub

    ''' <summary>
    ''' Removes an application setting.
    ''' </summary>
    ''' <param name="key">Specifies the unique identifier of the setting to remove.</param>
    Friend Sub RemoveSetting(ByVal key As String)
        Dim appSetting As AppSettingsItem = Me.GetSetting(key)
        If Not IsNothing(appSetting) Then
            SettingsEditor.Remove(appSetting)
        End If
    End Sub

    ''' <summary>
    ''' Retrieves a value from the specified web configuration section.
    ''' </summary>
    ''' <param name="name">The name of the XML element to search for in the web configuration.</param>
    ''' <param name="valueName">The name of the XML attribute to search for in the web configuration.</param>
    ''' <returns>Returns <c>Nothing</c> if the specified value isn't found.</returns>
    Friend Function GetSystemWebAttribute(ByVal name As String, ByVal valueName As String) As String

        Dim node As XmlElement
        ' Item returns the first child element whose name matches exactly, case-sensitively.
        Dim systemWebNode As XmlElement = ConfigDocument.DocumentElement.Item(SystemWebSectionName)
        If IsNothing(systemWebNode) Then
            Return Nothing
        End If

        node = systemWebNode.Item(name)
        If Not IsNothing(node) Then
            ' GetAttribute returns an empty string when the attribute is absent. Nothing is
            ' returned only when an element is missing.
            Return node.GetAttribute(valueName)
        End If

        Return Nothing

    End Function

    Friend Function GetSystemWebElement(ByVal name As String) As XmlNode

        Dim node As XmlNode
        Dim systemWebNode As XmlNode = ConfigDocument.DocumentElement.Item(SystemWebSectionName)
        If IsNothing(systemWebNode) Then
            Return Nothing
        End If

        node = systemWebNode.Item(name)
        Return node

    End Function

    ''' <summary>
    ''' Retrieves a value from the web configuration 'pages' section.
    ''' </summary>
    ''' <param name="name">The name of the XML element to search for in the web configuration.</param>
    ''' <param name="valueName">The name of the XML attribute to search for in the web configuration.</param>
    ''' <returns>Returns <c>Nothing</c> if the specified value isn't found.</returns>
    Friend Function GetPagesAttribute(ByVal name As String, ByVal valueName As String) As String

        Dim pageNode As XmlNode = GetSystemWebElement("pages")
        If IsNothing(pageNode) Then
            Return Nothing
        End If

        Dim node As XmlElement = pageNode.Item(name)
        If Not IsNothing(node) Then
            ' As in GetSystemWebAttribute, an absent attribute yields an empty string, not
            ' Nothing.
            Return node.GetAttribute(valueName)
        End If

        Return Nothing

    End Function

    Friend Function GetPagesElement(ByVal name As String) As XmlNode

        Dim node As XmlNode
        Dim pageNode As XmlNode = GetSystemWebElement("pages")
        If IsNothing(pageNode) Then
            Return Nothing
        End If

        node = pageNode.Item(name)
        Return node

    End Function

    ''' <summary>
    ''' Gets or creates a child element of &lt;system.net&gt;&lt;mailSettings&gt; in the web.config file.
    ''' </summary>
    ''' <param name="name">The name of the XML element below the mailSettings element.</param>
    Friend Function GetMailSettingsElement(ByVal name As String) As XmlNode

        Dim node As XmlNode
        Try
            Dim systemNetNode As XmlNode = ConfigDocument.DocumentElement.Item("system.net")
            If IsNothing(systemNetNode) Then
                ' Elements created here carry no namespace, whatever namespace the root element
                ' has.
                systemNetNode = ConfigDocument.CreateElement("system.net")
                ConfigDocument.DocumentElement.AppendChild(systemNetNode)
                Dim mailSettingsElem As XmlElement = ConfigDocument.CreateElement("mailSettings")
                systemNetNode.AppendChild(mailSettingsElem)
                Dim mailSettingsChildElem As XmlElement = ConfigDocument.CreateElement(name)
                mailSettingsElem.AppendChild(mailSettingsChildElem)
                node = mailSettingsChildElem
            Else
                Dim mailSettingsNode As XmlNode = systemNetNode.Item("mailSettings")
                If IsNothing(mailSettingsNode) Then
                    mailSettingsNode = ConfigDocument.CreateElement("mailSettings")
                    systemNetNode.AppendChild(mailSettingsNode)
                    Dim mailSettingsChildElem As XmlElement = ConfigDocument.CreateElement(name)
                    mailSettingsNode.AppendChild(mailSettingsChildElem)
                    node = mailSettingsChildElem
                Else
                    Dim childNode As XmlNode = mailSettingsNode.Item(name)
                    If IsNothing(childNode) Then
                        childNode = ConfigDocument.CreateElement(name)
                        mailSettingsNode.AppendChild(childNode)
                    End If
                    node = childNode
                End If
            End If
        Catch
            node = Nothing
        End Try

        Return node

    End Function

    ''' <summary>
    ''' The element to replace is found by the name argument, not by the node's own name. It
    ''' replaces the first mailSettings child with that name, or appends when there is none. Returns
    ''' False on any exception.
    ''' </summary>
    Friend Function SetMailSettingsNode(ByVal name As String, ByVal node As XmlNode) As Boolean

        Try
            Dim systemNetNode As XmlNode = ConfigDocument.DocumentElement.Item("system.net")
            node = ConfigDocument.ImportNode(node, True)
            If IsNothing(systemNetNode) Then
                systemNetNode = ConfigDocument.CreateElement("system.net")
                ConfigDocument.DocumentElement.AppendChild(systemNetNode)
                Dim mailSettings As XmlElement = ConfigDocument.CreateElement("mailSettings")
                systemNetNode.AppendChild(mailSettings)
                mailSettings.AppendChild(node)
                Return True
            End If

            Dim mailSettingsNode As XmlNode = systemNetNode.Item("mailSettings")
            If IsNothing(mailSettingsNode) Then
                mailSettingsNode = ConfigDocument.CreateElement("mailSettings")
                systemNetNode.AppendChild(mailSettingsNode)
                mailSettingsNode.AppendChild(node)
                Return True
            End If

            Dim childNode As XmlNode = mailSettingsNode.Item(name)
            If IsNothing(childNode) Then
                mailSettingsNode.AppendChild(node)
            Else
                mailSettingsNode.ReplaceChild(node, childNode)
            End If
        Catch
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Creates a new XmlElement in the configuration document.
    ''' </summary>
    ''' <param name="name">The name of the XmlElement.</param>
    Friend Function CreateElement(ByVal name As String) As XmlElement
        Return ConfigDocument.CreateElement(name)
    End Function

    ''' <summary>
    ''' Retrieves a XmlElement node from the XmlDoc Document.
    ''' </summary>
    ''' <param name="name">The name of the XmlElement.</param>
    ''' <returns>Returns <c>Nothing</c> if the specified XmlElement isn't found.</returns>
    Friend Function GetRootElement(ByVal name As String) As XmlNode
        Dim node As XmlNode

        ' Only direct children of the root element are searched, and the first match by exact name
        ' is returned.
        node = ConfigDocument.DocumentElement.Item(name)

        Return node
    End Function

    ''' <summary>
    ''' Sets a value in the specified web configuration section.
    ''' </summary>
    ''' <param name="name">The name of the XML element to search for in the web configuration.</param>
    ''' <param name="valueName">The name of the XML attribute to search for in the web configuration.</param>
    ''' <param name="value">The value that is to be set to the specified XML attribute.</param>
    ''' <returns>Returns <c>false</c> if the specified value isn't set.</returns>
    Friend Function SetSystemWebAttribute(ByVal name As String, ByVal valueName As String, ByVal value As String) As Boolean

        Dim systemWebNode As XmlElement = ConfigDocument.DocumentElement.Item(SystemWebSectionName)
        If IsNothing(systemWebNode) Then
            Return False
        End If

        ' A missing child element is created and appended at the end of system.web. Only a missing
        ' system.web section makes this return False.
        Dim node As XmlElement = systemWebNode.Item(name)
        If IsNothing(node) Then
            node = ConfigDocument.CreateElement(name)
            systemWebNode.AppendChild(node)
        End If

        node.SetAttribute(valueName, value)
        Return True

    End Function

    ''' <summary>
    ''' Sets a value in the web configuration 'pages' section.
    ''' </summary>
    ''' <param name="name">The name of the XML element to search for in the web configuration 'pages' section.</param>
    ''' <param name="valueName">The name of the XML attribute to search for in the web configuration 'pages' section.</param>
    ''' <param name="value">The value that is to be set to the specified XML attribute.</param>
    ''' <returns>Returns <c>false</c> if the specified value isn't set.</returns>
    Friend Function SetPagesAttribute(ByVal name As String, ByVal valueName As String, ByVal value As String) As Boolean

        Dim pageNode As XmlNode = GetSystemWebElement("pages")
        If IsNothing(pageNode) Then
            Return False
        End If

        ' A missing child is created at the end of pages. Only a missing pages element makes this
        ' return False.
        Dim node As XmlElement = pageNode.Item(name)
        If IsNothing(node) Then
            node = ConfigDocument.CreateElement(name)
            pageNode.AppendChild(node)
        End If

        node.SetAttribute(valueName, value)
        Return True

    End Function

    Friend Function SetSystemWebNode(ByVal name As String, ByVal newNode As XmlNode) As Boolean

        Dim systemWebNode As XmlElement = ConfigDocument.DocumentElement.Item(SystemWebSectionName)
        If IsNothing(systemWebNode) Then
            Return False
        End If

        ' The copy is imported before lookup. The first child with the given name is replaced in
        ' place; otherwise the copy is appended.
        newNode = ConfigDocument.ImportNode(newNode, True)
        Dim node As XmlNode = systemWebNode.Item(name)
        If IsNothing(node) Then
            systemWebNode.AppendChild(newNode)
        Else
            systemWebNode.ReplaceChild(newNode, node)
        End If

        Return True

    End Function

    Friend Function SetPagesNode(ByVal name As String, ByVal newNode As XmlNode) As Boolean

        Dim pageNode As XmlNode = GetSystemWebElement("pages")
        If IsNothing(pageNode) Then
            Return False
        End If

        ' Same rule as SetSystemWebNode, applied under the pages element.
        newNode = ConfigDocument.ImportNode(newNode, True)
        Dim node As XmlNode = pageNode.Item(name)
        If IsNothing(node) Then
            pageNode.AppendChild(newNode)
        Else
            pageNode.ReplaceChild(newNode, node)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Set a node withing the XmlDoc.DocumentElement 
    ''' </summary>
    ''' <param name="name">The name of XmlElement to be set.</param>
    ''' <param name="newNode">The value that is to be set to the specified XmlElement.</param>
    ''' <returns>Returns <c>false</c> if the specified value isn't set.</returns>
    Friend Function SetRootNode(ByVal name As String, ByVal newNode As XmlNode) As Boolean

        ' ImportNode makes a deep copy owned by this document, so nodes from another document can
        ' be passed in. The caller's node itself is never attached.
        newNode = ConfigDocument.ImportNode(newNode, True)

        Dim node As XmlNode = ConfigDocument.DocumentElement.Item(name)

        If IsNothing(node) Then
            ConfigDocument.DocumentElement.AppendChild(newNode)
        Else
            ConfigDocument.DocumentElement.ReplaceChild(newNode, node)
        End If

        ' The settings editor is recreated from the document so that it reflects the replaced
        ' appSettings element. The name comparison is case-sensitive, and other names leave the
        ' editor untouched.
        If name.Equals(AppSettingsSectionName) Then
            SettingsEditor = New AppSettingsEditor(ConfigDocument, NsManager)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Saves the application settings to the file system.
    ''' </summary>
    Friend Function Save(Optional ByVal forceSave As Boolean = False) As Boolean

        ' The editor's pending setting changes are written into the XML document first. Writing
        ' the file before this would save the old appSettings.
        SettingsEditor.Update(ConfigDocument)
        Try
            ' Returns False without writing when the checkout helper declines. Any other failure
            ' is rethrown with the original exception as its inner exception.
            If GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(FilePath, forceSave, True, "saved") Then
                SharedUtils.WriteXmlFile(FilePath, ConfigDocument)
            Else
                Return False
            End If
            Return True
        Catch e As Exception
            Throw New Exception(String.Concat("Unable to save application settings: ", e.Message), e)
        End Try

    End Function

    ''' <summary>
    ''' Adds to the web.config file of the first directory the application settings of the second directory's web.config that it does not have yet.
    ''' </summary>
    Public Shared Sub CopyVirtualDirectoryAppSettings(ByVal oldVirDirPath As String, ByVal newVirDirPath As String)
        Try
            Dim config1 As System.Configuration.Configuration
            Dim config2 As System.Configuration.Configuration
            Dim wf1 As New System.Web.Configuration.WebConfigurationFileMap
            Dim wf2 As New System.Web.Configuration.WebConfigurationFileMap
            Dim vdm As New System.Web.Configuration.VirtualDirectoryMapping(oldVirDirPath, True)
            Dim vdm2 As New System.Web.Configuration.VirtualDirectoryMapping(newVirDirPath, True)
            Dim found As Boolean

            ' Each directory gets its own file map and virtual name, so the two configurations are
            ' opened independently. The names only need to match the paths passed to
            ' OpenMappedWebConfiguration.
            wf1.VirtualDirectories.Add("/oVirDir", vdm)
            wf2.VirtualDirectories.Add("/nVirDir", vdm2)

            ' Open web.config file for each directory
            config1 = System.Web.Configuration.WebConfigurationManager.OpenMappedWebConfiguration(wf1, "/oVirDir")
            config2 = System.Web.Configuration.WebConfigurationManager.OpenMappedWebConfiguration(wf2, "/nVirDir")
            If config2 Is Nothing Or config1 Is Nothing Then Return

            Dim setting1 As System.Configuration.AppSettingsSection
            Dim setting2 As System.Configuration.AppSettingsSection
            setting1 = config1.AppSettings
            setting2 = config2.AppSettings

            ' This only adds keys that config1 lacks. Keys are compared trimmed and
            ' case-insensitively, so "Key " and "key" match, and an existing value in config1 is
            ' never overwritten.
            For Each foo1 As System.Configuration.KeyValueConfigurationElement In setting2.Settings
                found = False
                For Each foo2 As System.Configuration.KeyValueConfigurationElement In setting1.Settings
                    If foo2.Key.ToLower.Trim = foo1.Key.ToLower.Trim Then
                        found = True
                    End If
                Next
                If Not found Then
                    setting1.Settings.Add(foo1)
                End If
            Next

            ' The file is checked out before any write. If the checkout is refused, the outer
            ' handler reports it as an ArgumentException.
            If Not GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(config1.FilePath, False, True, "saved") Then
                Throw New ArgumentException("The Web.Config file is write protected and could not be updated.")
            End If
            ' The read-only flag is cleared so that Save can overwrite the file after checkout.
            FileUtils.SetFileReadOnly(config1.FilePath, False)
            ' Modified mode writes only the changed sections.
            config1.Save(System.Configuration.ConfigurationSaveMode.Modified)
            Try
                ' Both cache entries are dropped so later reads load the updated files. Failures
                ' here are ignored because the file has already been saved.
                DesignerCache.RemoveCachedFile(config1.FilePath)
                DesignerCache.RemoveCachedFile(config2.FilePath)
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' Every failure in this method, including the write-protection case, surfaces as this
            ' single ArgumentException.
            Throw New ArgumentException("The Web.Config file coult not be updated.")


        End Try

    End Sub

    ''' <summary>
    ''' Gets a file map that maps the application directory to the virtual directory.
    ''' </summary>
    Public Shared Function CreateVirtualDirectoryMap() As System.Web.Configuration.WebConfigurationFileMap
        ' This maps the application root directory to VirtualDirectoryPath. Configuration opened
        ' with this map must use that same virtual path.
        Dim wf As New System.Web.Configuration.WebConfigurationFileMap

        Dim projectPath$
        projectPath$ = SharedUtils.GetApplicationPath("", "")

        Dim vdm As New System.Web.Configuration.VirtualDirectoryMapping(projectPath, True)
        wf.VirtualDirectories.Add(VirtualDirectoryPath, vdm)

        Return wf
    End Function

#End Region

#Region "Local Data"


    Friend Const GlobalizationSectionName As String = "globalization"
    Friend Const AppSettingsSectionName As String = "appSettings"
    Friend Const SystemWebSectionName As String = "system.web"

    ''' <summary>
    ''' This is the virtual path used by CreateVirtualDirectoryMap.
    ''' </summary>
    Friend Const VirtualDirectoryPath As String = "/MyVirtualDirectory"


    Friend Const NamespacePrefix As String = "P"
    Friend FilePath As String = ""
    Friend ConfigDocument As System.Xml.XmlDocument
    Friend NsManager As XmlNamespaceManager = Nothing
    Friend SettingsEditor As AppSettingsEditor      ' editor for application settings XML

    Friend Const ElementsProviderName As String = "ElementsProvider"
    Friend Const CustomProviderName As String = "Custom"
    Friend Const MenuSiteMapProviderName As String = "MenuXmlSiteMapProvider"

    ''' <summary>
    ''' These shared values are common to every WebConfigurationEditor instance. SharedConfiguration
    ''' starts as Nothing; the sections below start as new, empty sections until a setter replaces
    ''' them.
    ''' </summary>
    Friend Shared SharedConfiguration As System.Configuration.Configuration
    Friend Shared SharedSiteMapSection As New System.Web.Configuration.SiteMapSection
    Friend Shared SharedConnectionStrings As New System.Configuration.ConnectionStringsSection
    Friend Shared SharedRoleManager As New System.Web.Configuration.RoleManagerSection

#End Region

End Class
End Namespace
