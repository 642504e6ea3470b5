' Reads the ASP.NET roleManager section and the connectionStrings section of the application's
' Web.config into in-memory objects, lists them on a wizard step, and writes them back.
' LoadRoleManagerConfig and LoadConnectionStrings take attribute values out of each element's
' outer XML text with GetXmlAttributeValue, which returns the NotFoundText sentinel when an
' attribute is absent. Entries that lack a required attribute are kept as raw XML and written back
' unchanged. The results live in the shared CurrentConfig and ConnectionStrings fields.
' RefreshRoleSettings replaces those fields, and SaveRoleSettings serialises them through the
' nested classes' ToXml and ToConfigXml, test-parses the text with XmlDocument, and hands it to
' WebConfigEditor, saving roleManager before the connection strings.
Imports TSWizards
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class RoleManagerStep
    Inherits BaseStep

    ' Role manager constants

    Friend Const DefaultSuffix As String = " (default)"
    Friend Const EditSuffix As String = " (to edit...)"

    ''' <summary>
    ''' Returned as is by ConnectionStringEntry.GetStoreUrl; its "~" is the character that
    ''' ResolveConnectionString replaces when it appears in a connection string.
    ''' </summary>
    Friend Const AzManStoreUrl As String = "msxml://~/AzManDemoStore/AzManStore.xml"
    Friend Const TrueText As String = "true"
    Friend Const FalseText As String = "false"

    Friend ItemNames As List(Of String)

    ''' <summary>
    ''' Set to True while SaveRoleSettings writes and set back to False on its connection-string
    ''' exits.
    ''' </summary>
    Friend IsSaving As Boolean
    Friend IsDirty As Boolean
    Friend IsReady As Boolean

    ''' <summary>
    ''' Sentinel returned by GetXmlAttributeValue for a missing attribute, kept apart from "", which
    ''' means the attribute was found with an empty or unreadable value.
    ''' </summary>
    Friend Const NotFoundText As String = "___!not0123456789Found!___"

    Friend HasChanges As Boolean
    Friend Const XmlStoreKind As String = "msxml"

    ' Role manager standard settings
    Friend Shared CurrentConfig As New RoleManagerConfig

    Friend Shared CanSave As Boolean = True

    ' Role manager connection strings
    Friend Shared ConnectionStrings As New List(Of ConnectionStringEntry)

    ''' <summary>
    ''' Starts from a RoleManagerConfig whose field defaults stand in for every attribute that is
    ''' absent, and overwrites only the attributes that are found; values are copied as text with no
    ''' range or format check.
    ''' </summary>
    Friend Shared Function LoadRoleManagerConfig() As RoleManagerConfig

        Dim settings As New RoleManagerConfig

        ' Read the roleManager section of the web.config file.
        Dim webConfig As New WebConfigEditor
        Dim roleManagerNode As System.Xml.XmlNode

        ' Nothing here means Web.config has no roleManager element, and the untouched defaults are
        ' returned with an empty provider list.
        roleManagerNode = webConfig.GetSystemWebElement("roleManager")

        ' If the roleManager section isn't there
        ' then return the default settings.
        If roleManagerNode Is Nothing Then
            Return settings ' the default settings
        End If

        ' If the roleManager section is there but
        ' there are no provider sections, return.
        If roleManagerNode.FirstChild Is Nothing Then
            Return settings ' the default settings
        End If

        Dim providersXmlString As String
        Dim xmlString As String
        Dim nodeResult As String

        ' Get the list of roleProviders from the web.config
        Dim aNode As System.Xml.XmlNode

        ' Treats the roleManager element's first child as the providers list without checking its
        ' name; children for which ParseProviderEntry returns Nothing are left out of Providers,
        ' so SaveRoleSettings will not write them back.
        For Each aNode In roleManagerNode.FirstChild.ChildNodes

            xmlString = aNode.OuterXml.ToString
            Dim aRolePolicyStore As RoleProviderEntry = ParseProviderEntry(xmlString)

            If aRolePolicyStore IsNot Nothing Then
                settings.Providers.Add(aRolePolicyStore)
            End If
        Next aNode

        ' Get the role manager attributes.
        providersXmlString = roleManagerNode.OuterXml.ToString

        ' cacheRolesInCookie "false"
        nodeResult = GetXmlAttributeValue("cacheRolesInCookie", providersXmlString)
        ' The search runs over the whole outer XML, child elements included, and takes the first
        ' occurrence of the name that is followed by "="; the roleManager tag's own attributes
        ' come first in that text, and an attribute missing from the tag is taken from the first
        ' child that has it.
        If nodeResult <> NotFoundText Then
            settings.CacheRolesInCookie = nodeResult
        End If

        ' cookieName ".ASPXROLES"
        nodeResult = GetXmlAttributeValue("cookieName", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.CookieName = nodeResult
        End If

        ' cookiePath "/"
        nodeResult = GetXmlAttributeValue("cookiePath", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.CookiePath = nodeResult
        End If

        ' cookieProtection "All"
        nodeResult = GetXmlAttributeValue("cookieProtection", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.CookieProtection = nodeResult
        End If

        ' cookieRequireSSL "false"
        nodeResult = GetXmlAttributeValue("cookieRequireSSL", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.CookieRequireSsl = nodeResult
        End If

        ' cookieSlidingExpiration "true"
        nodeResult = GetXmlAttributeValue("cookieSlidingExpiration", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.CookieSlidingExpiration = nodeResult
        End If

        ' cookieTimeout "30"
        nodeResult = GetXmlAttributeValue("cookieTimeout", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.CookieTimeout = nodeResult
        End If

        ' createPersistentCookie "false"
        nodeResult = GetXmlAttributeValue("createPersistentCookie", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.CreatePersistentCookie = nodeResult
        End If

        ' maxCachedResults "30"
        nodeResult = GetXmlAttributeValue("maxCachedResults", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.MaxCachedResults = nodeResult
        End If

        ' defaultProvider
        nodeResult = GetXmlAttributeValue("defaultProvider", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.DefaultProvider = nodeResult
        End If

        ' domain
        nodeResult = GetXmlAttributeValue("domain", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.Domain = nodeResult
        End If

        ' enabled
        nodeResult = GetXmlAttributeValue("enabled", providersXmlString)
        If nodeResult <> NotFoundText Then
            settings.Enabled = nodeResult
        End If

        Return settings

    End Function

    ''' <summary>
    ''' Builds one RoleProviderEntry from a provider element's outer XML, or returns Nothing when
    ''' the text has no connectionStringName or the element has no name attribute.
    ''' </summary>
    Friend Shared Function ParseProviderEntry(ByVal oneProvider As String) _
        As RoleProviderEntry

        ' A test of > 0 instead of >= 0 is enough because outer XML always begins with "<", so the
        ' text cannot start at index 0.
        If oneProvider.IndexOf("connectionStringName") > 0 Then

            Dim aRolePolicyStore As New RoleProviderEntry

            Dim policyStoreName As String

            ' Get name
            policyStoreName = GetXmlAttributeValue("name", oneProvider)

            ' A provider without a name cannot be listed or chosen as default, so the whole
            ' element is dropped.
            If policyStoreName <> NotFoundText Then
                aRolePolicyStore.Name = policyStoreName
            Else
                ' no point in moving on if we can't find the name
                Return Nothing
            End If

            ' Get type
            Dim typeName As String
            typeName = GetXmlAttributeValue("type", oneProvider)
            If typeName <> NotFoundText Then
                aRolePolicyStore.ProviderType = typeName
            Else
                ' Missing type, connectionStringName or applicationName marks the entry raw; the
                ' remaining fields are still filled for display, but ToXml returns RawXml
                ' verbatim, so edits to those fields are not written.
                aRolePolicyStore.IsRaw = True
                aRolePolicyStore.RawXml = oneProvider
            End If

            ' Get connection string name
            Dim connectionStringName As String
            connectionStringName = GetXmlAttributeValue("connectionStringName", oneProvider)
            If connectionStringName <> NotFoundText Then
                aRolePolicyStore.ConnectionStringName = connectionStringName
            Else
                aRolePolicyStore.IsRaw = True
                aRolePolicyStore.RawXml = oneProvider
            End If

            ' Get applicationName
            Dim applicationName As String
            applicationName = GetXmlAttributeValue("applicationName", oneProvider)
            If applicationName <> NotFoundText Then
                aRolePolicyStore.ApplicationName = applicationName
            Else
                aRolePolicyStore.IsRaw = True
                aRolePolicyStore.RawXml = oneProvider
            End If

            ' Get scopeName
            Dim scopeName As String
            ' scopeName and cacheRefreshInterval are optional; when absent the entry keeps "" and
            ' "60", which ToXml then leaves out.
            scopeName = GetXmlAttributeValue("scopeName", oneProvider)
            If scopeName <> NotFoundText Then
                aRolePolicyStore.ScopeName = scopeName
            End If

            ' Get cacheRefreshInterval
            Dim cacheRefreshInterval As String
            cacheRefreshInterval = GetXmlAttributeValue("cacheRefreshInterval", oneProvider)
            If cacheRefreshInterval <> NotFoundText Then
                aRolePolicyStore.CacheRefreshInterval = cacheRefreshInterval
            End If

            Return aRolePolicyStore

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Finds the double-quoted value of an attribute by plain text search rather than by XML
    ''' parsing, and returns NotFoundText for empty input or a missing attribute.
    ''' </summary>
    Private Shared Function GetXmlAttributeValue(ByVal attributeName As String _
        , ByVal xmlString As String) As String

        If ((xmlString Is Nothing) OrElse (xmlString = "")) Then
            GoTo notFound
        ElseIf ((attributeName Is Nothing) OrElse (attributeName = "")) Then
            GoTo notFound
        End If

        ' Search the xml string for the attribute name
        ' followed by an equals, followed by a quote
        ' followed by the value.

        ' e.g.
        ' <providers>
        '  <add name="AspNetAccessProvider" ..

        ' Keep an index to the next index to search
        Dim indexTarget As Integer
        indexTarget = 0

        ' Search for the attribute pattern.
        Do While Not xmlString.Substring(indexTarget).Trim.StartsWith("=")

            ' IndexOf is case-sensitive, so searching "name" does not stop inside
            ' "connectionStringName", whose N is upper case.
            indexTarget = xmlString.IndexOf(attributeName, indexTarget)
            If indexTarget < 0 Then
                GoTo notFound
            End If

            ' Now go past the length of the attribute name
            indexTarget = indexTarget + attributeName.Length

        Loop

        ' We are at the "=" now. Now find the first quote.
        indexTarget = xmlString.IndexOf(CType("""", Char), indexTarget) + 1

        ' If the indexTarget is 0, there is no value.
        If indexTarget = 0 Then
            ' IndexOf returned -1 for the quote, and adding one gave 0, so the attribute had "="
            ' but no quoted value after it.
            Return ""
        End If

        ' If the indexTarget is > 0, then find the
        ' index to the closing quote.
        Dim endQuoteIndex As Integer
        endQuoteIndex = xmlString.IndexOf(CType("""", Char), indexTarget)
        ' Get the value.
        Dim result As String
        ' Example: in <add name="AspNetAccessProvider", "name" is found at 5, the "=" sits at 9,
        ' the opening quote at 10 gives start 11, the closing quote is at 31, and Substring(11,
        ' 20) returns AspNetAccessProvider.
        result = xmlString.Substring(indexTarget, endQuoteIndex - indexTarget)
        Return result

notFound:
        Return NotFoundText

    End Function

    ''' <summary>
    ''' Does no work; the lists on this step are filled only when RefreshRoleSettings is called.
    ''' </summary>
    Protected Overrides Sub OnInitializeStep(ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' The cancel flag is the negation of the save result, so any True from SaveRoleSettings lets
    ''' the wizard move on. That includes the user's choice to continue without writing.
    ''' </summary>
    Friend Sub CancelIfInvalid(ByVal e As System.ComponentModel.CancelEventArgs)

        e.Cancel = Not SaveRoleSettings()

    End Sub

    ''' <summary>
    ''' Returns True to let the user continue and False to keep them on the step; checks run in
    ''' order, and answering the XML-parse or empty-default prompt returns at once, skipping every
    ''' later check.
    ''' </summary>
    Private Function ValidateRoleManagerSettings() As Boolean

        ValidateRoleManagerSettings = True

        ' First check to see if there are connection strings to add.

        If ConnectionStrings.Count = 0 Then
            MessageBox.Show("Please add at least one role provider policy store connection string.", "Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            ValidateRoleManagerSettings = False
            Exit Function
        End If

        ' Then check that the connection strings form valid XML.
        Dim providers As String = "<connectionStrings> "
        Dim aConnectionString As ConnectionStringEntry
        For Each aConnectionString In ConnectionStrings
            providers &= Environment.NewLine & aConnectionString.ToConfigXml

        Next aConnectionString

        providers &= Environment.NewLine & " </connectionStrings>"
        Dim xmlDocToTest As New System.Xml.XmlDocument

        Try

            xmlDocToTest.LoadXml(providers)
        Catch ex As Exception

            ' Yes means the user wants to edit, so False keeps them on the step; No lets them
            ' continue with the malformed strings.
            If MessageBox.Show("Your role manager’s connection strings are improperly configured and could not be added to your application’s Web.config file. Do you wish to change the role manager connection strings?", "Configuration Error.", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                Return (False)
            Else
                Return (True)
            End If
        End Try

        ' Then check whether role manager is enabled.
        If CurrentConfig.Enabled = "false" Then
            If MessageBox.Show("Role manager is currently disabled. Would you like to enable it?", "Role manager is disabled", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ' Changes the shared CurrentConfig directly, so the next save writes
                ' enabled="true".
                CurrentConfig.Enabled = "true"
            End If
        End If

        ' check Default provider
        If CurrentConfig.DefaultProvider = "" Then
            If MessageBox.Show("No default role provider has been selected.  The Authorization Manager cannot be used without a default role provider." & Environment.NewLine & Environment.NewLine & "Please select a default role provider before proceeding.  Do you wish to proceed?", "No Default Role Provider", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                Return False
            Else
                Return True
            End If
        End If

        ' Only the first provider counts: DefaultProvider must equal Providers(0).Name. For
        ' example, providers A then B with DefaultProvider B reach this prompt. OrElse keeps
        ' Providers(0) from being read when the list is empty.
        If CurrentConfig.Providers.Count = 0 OrElse (CurrentConfig.DefaultProvider <> CurrentConfig.Providers(0).Name) Then
            If MessageBox.Show("The default role provider name does not match any role provider. The Authorization Manager cannot be used without a default role provider." & Environment.NewLine & Environment.NewLine & " Please set any role provider as Default before proceeding. Do you wish to proceed?", "Configuration Error", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                Return False
            Else
                Return True
            End If
        End If

        Dim roleProviderList As List(Of ConnectionStringEntry) = _
            ConnectionStrings

        Dim hasDefaultRolePolicyStoreConnectionString As Boolean = False

        If CurrentConfig.Providers.Count > 0 Then
            For Each conString As ConnectionStringEntry In roleProviderList
                ' Simplest test
                If conString.Name = CurrentConfig.Providers(0).ConnectionStringName Then
                    hasDefaultRolePolicyStoreConnectionString = True
                End If
            Next
        End If

        If Not hasDefaultRolePolicyStoreConnectionString Then
            ' A Yes answer falls through to the final True, so the user can continue without a
            ' matching connection string.
            If MessageBox.Show("The default role provider does not have a connection string or the role provider’s connection string is invalid.  Please configure connection string and role provider before proceeding. Do you wish to proceed?", "Configuration Error", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Writes CurrentConfig as the roleManager section and ConnectionStrings as the root
    ''' connectionStrings section, saving after each, and returns False when either write fails or
    ''' the user chooses to go back and edit.
    ''' </summary>
    Friend Function SaveRoleSettings() As Boolean

        Dim xmlBlobResult As Boolean
        Dim webConfig As New WebConfigEditor

        If webConfig Is Nothing Then

            MessageBox.Show("Your application’s Web.config file could not be updated.", "File Access Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)

        End If

        IsSaving = True
        Dim roleManagerXml As New System.Xml.XmlDocument

        Try
            ' With no default provider an empty roleManager element is written, so providers and
            ' cookie settings are not saved in that case.
            If CurrentConfig.DefaultProvider = "" Or CurrentConfig.DefaultProvider.Length = 0 Then
                roleManagerXml.LoadXml("<roleManager />")
            Else
                roleManagerXml.LoadXml(CurrentConfig.ToXml)
            End If


        Catch ex As Exception

            ' No returns True and leaves without writing anything; Yes returns False so the user
            ' stays to fix the configuration.
            If MessageBox.Show("Your role manager improperly configured and could not be added to your application’s Web.config file. Do you wish to change the role manager configuration?", "Configuration Error.", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.No Then
                Return (True)
            Else
                Return (False)
            End If
        End Try

        ' The parsed document's root element is handed to WebConfigEditor to take the place of the
        ' roleManager section.
        Dim firstNode As System.Xml.XmlNode = roleManagerXml.DocumentElement

        ' Write the role settings to the web.config
        xmlBlobResult = webConfig.SetSystemWebNode("roleManager", firstNode)

        If xmlBlobResult = False Then

            MessageBox.Show("Your application’s Web.config file could not be updated.", "File Access Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)

        Else
            ' The roleManager section is saved before the connection strings are built, so a later
            ' failure in this method leaves the new roleManager already written.
            webConfig.Save(False)
        End If

        Dim connectionStringsText As String = "<connectionStrings> "

        For Each cString As ConnectionStringEntry In ConnectionStrings
            connectionStringsText = connectionStringsText & Environment.NewLine & cString.ToConfigXml

        Next

        connectionStringsText = connectionStringsText & Environment.NewLine & " </connectionStrings>"

        Dim connectionStringsXml As New System.Xml.XmlDocument

        Try
            ' A malformed connection string, such as one whose value holds a double quote, fails
            ' here, and the method returns False without a message.
            connectionStringsXml.LoadXml(connectionStringsText)
        Catch ex As Exception
            IsSaving = False
            Return False
        End Try

        Dim connectionStringsFirstNode As System.Xml.XmlNode = connectionStringsXml.DocumentElement

        ' Write the connection strings to the web.config
        xmlBlobResult = webConfig.SetRootNode("connectionStrings", connectionStringsFirstNode)

        If xmlBlobResult = False Then
            IsSaving = False
            Return (False)

        Else
            webConfig.Save(False)
        End If

        IsSaving = False
        Return True

    End Function

    ''' <summary>
    ''' Reloads the roleManager section and the connection strings from Web.config and lists them:
    ''' each role provider by name, the default one marked with DefaultSuffix, and each connection
    ''' string by name.
    ''' </summary>
    Friend Sub RefreshRoleSettings()
        ' Both shared fields get new objects from Web.config, discarding any unsaved edits held in
        ' memory.
        CurrentConfig = LoadRoleManagerConfig()
        ConnectionStrings = LoadConnectionStrings()
        RolesList.Items.Clear()
        For Each provider As RoleProviderEntry In CurrentConfig.Providers
            If provider.Name = CurrentConfig.DefaultProvider Then
                RolesList.Items.Add(provider.Name & DefaultSuffix)
            Else
                RolesList.Items.Add(provider.Name)
            End If
        Next
        ConnectionStringsList.Items.Clear()
        For Each entry As ConnectionStringEntry In ConnectionStrings
            ConnectionStringsList.Items.Add(entry.Name)
        Next
        ' The lists now match the file, so there are no pending edits and the step counts as
        ' loaded.
        IsDirty = False
        IsReady = True
    End Sub

    Private Sub GenStep_ShowStep(ByVal sender As Object, ByVal e As TSWizards.ShowStepEventArgs)

    End Sub

    Private Sub GenStep_Next(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Opens the cookie settings dialog modally; Using disposes the form once it closes.
    ''' </summary>
    Private Sub PerformanceTuningButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PerformanceTuningButton.Click
        Using form As New CookieSettingsForm
            form.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Returns an empty list when Web.config has no connectionStrings element; every child node,
    ''' including elements such as clear and comments, is passed through EditProviderButton and
    ''' kept.
    ''' </summary>
    Friend Shared Function LoadConnectionStrings() As List(Of ConnectionStringEntry)
        Dim webConfig As New WebConfigEditor
        Dim connectStringsNode As System.Xml.XmlNode = _
            webConfig.GetRootElement("connectionStrings")

        Dim connectionStringList As New List(Of ConnectionStringEntry)
        If connectStringsNode IsNot Nothing Then

            ' get the connection string from the node.
            Dim aNode As System.Xml.XmlNode = Nothing
            For Each aNode In connectStringsNode.ChildNodes

                Dim nodeString As String
                nodeString = aNode.OuterXml.ToString
                Dim aConnectionString As ConnectionStringEntry
                aConnectionString = EditProviderButton(nodeString)

                If Not connectionStringList.Contains(aConnectionString) Then
                    connectionStringList.Add(aConnectionString)
                End If

            Next

        End If

        Return connectionStringList
    End Function

    ''' <summary>
    ''' Parses one connectionStrings child into a ConnectionStringEntry; a missing name or
    ''' connectionString marks it raw, so its original text is written back unchanged.
    ''' </summary>
    Friend Shared Function EditProviderButton(ByVal oneProvider As String) _
        As ConnectionStringEntry

        Dim aConnectionString As New ConnectionStringEntry

        ' Get name
        Dim connectionStringName As String = GetXmlAttributeValue("name", oneProvider)
        ' When name is missing, Name keeps its initial "AzManConnectionString", which
        ' RefreshRoleSettings then shows in the list even though ToConfigXml writes the raw text.
        If connectionStringName <> NotFoundText Then
            aConnectionString.Name = connectionStringName
        Else
            aConnectionString.IsRaw = True
            aConnectionString.RawXml = oneProvider
        End If

        ' Get connectionString
        Dim connectionString As String = GetXmlAttributeValue("connectionString", oneProvider)
        If connectionString <> NotFoundText Then
            aConnectionString.ConnectionString = connectionString
        Else
            aConnectionString.IsRaw = True
            aConnectionString.RawXml = oneProvider
        End If
        Return aConnectionString

    End Function

    ' Connection string

    Friend Class ConnectionStringEntry

        ''' <summary>
        ''' Initial name of a new entry; it also stays on raw entries whose name attribute could not
        ''' be read.
        ''' </summary>
        Friend Name As String = "AzManConnectionString"
        Friend ConnectionString As String = ""
        Friend RawXml As String = ""
        Friend IsRaw As Boolean = False

        ''' <summary>
        ''' Values are inserted as they are, so a double quote, ampersand or angle bracket in them
        ''' gives text that the LoadXml checks in ValidateRoleManagerSettings and SaveRoleSettings
        ''' reject.
        ''' </summary>
        Friend Function ToConfigXml() As String

            If IsRaw Then
                Return RawXml
            End If

            Return "<add name=""" & Me.Name & """ connectionString=""" & ConnectionString & """/>"

        End Function

        ''' <summary>
        ''' Copies all four fields, so the copy keeps raw state and raw text too.
        ''' </summary>
        Friend Sub CopyFrom( _
            ByVal aConnectionString As ConnectionStringEntry)

            With aConnectionString
                Me.Name = .Name
                Me.ConnectionString = .ConnectionString
                Me.IsRaw = .IsRaw
                Me.RawXml = .RawXml
            End With

        End Sub

        ''' <summary>
        ''' Returns the same constant for every instance, whatever ConnectionString holds.
        ''' </summary>
        Friend Function GetStoreUrl() As String

            Return AzManStoreUrl

        End Function

        Friend Function ResolveConnectionString() As String

            ' Replaces "~" with the application directory to make our store absolute.

            If Me.ConnectionString.IndexOf("~") = -1 Then
                ' no need to resolve if there's no tilde
                Return Me.ConnectionString

            End If

            ' Replace changes every "~" in the string, not only the first one.
            Return Me.ConnectionString.Replace("~", _
                SharedUtils.GetApplicationDirectory())

        End Function

    End Class

    ' settings for one roleProvider
    Friend Class RoleProviderEntry

        Friend Name As String = ""
        Friend ProviderType As String = "System.Web.Security.AuthorizationStoreRoleProvider, System.Web, Version=2.0.0.0, Culture=neutral, publicKeyToken=b03f5f7f11d50a3a"
        Friend ConnectionStringName As String = ""
        Friend ApplicationName As String = ""
        Friend ScopeName As String = ""
        ''' <summary>
        ''' "60" is treated as the default: ToXml omits the attribute when the value equals it, so
        ''' reading and saving an explicit "60" drops the attribute.
        ''' </summary>
        Friend CacheRefreshInterval As String = "60"
        Friend RawXml As String = ""
        Friend IsRaw As Boolean = False

        ''' <summary>
        ''' Raw entries return their original text unchanged; otherwise name, type,
        ''' connectionStringName and applicationName are always written, and values are not escaped.
        ''' </summary>
        Friend Function ToXml() As String

            If IsRaw Then
                Return RawXml
            End If

            Dim nodeResult As String
            nodeResult = "<add name=""" & Name & """" + Environment.NewLine
            nodeResult += "type=""" & ProviderType & """" + Environment.NewLine
            nodeResult += "connectionStringName=""" & ConnectionStringName & """" _
                        + Environment.NewLine
            nodeResult += "applicationName=""" & ApplicationName & """ "
            If ScopeName <> "" Then
                nodeResult += "scopeName=""" & ScopeName & """ "
            End If
            If CacheRefreshInterval <> "60" Then
                nodeResult += "cacheRefreshInterval=""" & CacheRefreshInterval & """ "
            End If
            nodeResult += "/>"

            Return nodeResult

        End Function

        Friend Sub CopyFrom(ByVal aRolePolicyStore As RoleProviderEntry)

            With aRolePolicyStore
                Me.ApplicationName = .ApplicationName
                Me.ConnectionStringName = .ConnectionStringName
                Me.Name = .Name
                Me.ProviderType = .ProviderType
                Me.ScopeName = .ScopeName
                Me.CacheRefreshInterval = .CacheRefreshInterval
                Me.IsRaw = .IsRaw
                Me.RawXml = .RawXml

            End With
        End Sub

        ''' <summary>
        ''' Sets ProviderType to "" instead of its initial type string, and leaves ScopeName and
        ''' CacheRefreshInterval as they were.
        ''' </summary>
        Friend Sub Reset()
            Me.ApplicationName = ""
            Me.ConnectionStringName = ""
            Me.Name = ""
            Me.ProviderType = ""
            Me.IsRaw = False
            Me.RawXml = ""
        End Sub

    End Class

    ' Role manager settings
    Friend Class RoleManagerConfig

        ''' <summary>
        ''' "" means the enabled attribute is left out of ToXml; ValidateRoleManagerSettings prompts
        ''' only when the value is exactly "false".
        ''' </summary>
        Friend Enabled As String = ""
        Friend DefaultProvider As String = ""
        Friend CacheRolesInCookie As String = "false"
        Friend CookieName As String = ".ASPXROLES"
        Friend CookiePath As String = "/"
        Friend CookieProtection As String = "All"
        Friend CookieRequireSsl As String = "false"
        Friend CookieSlidingExpiration As String = "true"
        Friend CookieTimeout As String = "30"
        Friend CreatePersistentCookie As String = "false"
        Friend Domain As String = ""
        Friend MaxCachedResults As String = "30"
        ''' <summary>
        ''' Order matters: ValidateRoleManagerSettings treats Providers(0) as the default provider.
        ''' </summary>
        Friend Providers As New List(Of RoleProviderEntry)

        Friend Sub New()

        End Sub

        ''' <summary>
        ''' Builds the roleManager element as text with a providers child; enabled is written only
        ''' when set, and defaultProvider is always written, even when empty.
        ''' </summary>
        Friend Function ToXml() As String

            Dim nodeResult As String = "<roleManager " & Environment.NewLine
            Dim aProvider As RoleProviderEntry

            If Enabled <> "" Then
                nodeResult = nodeResult & "enabled=""" & Enabled & """ " & Environment.NewLine
            End If
            nodeResult = nodeResult & "defaultProvider=""" & DefaultProvider & """"

            ' The cookie attributes are written only when CacheRolesInCookie equals "true"; any
            ' other value, read from the file or set, leaves all ten out, and domain is written
            ' even when empty.
            If CacheRolesInCookie = "true" Then
                nodeResult = nodeResult & " cacheRolesInCookie=""" & CacheRolesInCookie & """ " & Environment.NewLine
                nodeResult = nodeResult & "cookieName=""" & CookieName & """ " & Environment.NewLine
                nodeResult = nodeResult & "cookiePath=""" & CookiePath & """ " & Environment.NewLine
                nodeResult = nodeResult & "cookieProtection=""" & CookieProtection & """ " & Environment.NewLine
                nodeResult = nodeResult & "cookieRequireSSL=""" & CookieRequireSsl & """ " & Environment.NewLine
                nodeResult = nodeResult & "cookieSlidingExpiration=""" & CookieSlidingExpiration & """ " & Environment.NewLine
                nodeResult = nodeResult & "cookieTimeout=""" & CookieTimeout & """ " & Environment.NewLine
                nodeResult = nodeResult & "createPersistentCookie=""" & CreatePersistentCookie & """ " & Environment.NewLine
                nodeResult = nodeResult & "domain=""" & Domain & """ " & Environment.NewLine
                nodeResult = nodeResult & "maxCachedResults=""" & MaxCachedResults & """"
            End If

            ' A providers element is always written, even when Providers is empty.
            nodeResult = nodeResult & ">" & Environment.NewLine & "<providers>" & Environment.NewLine

            For Each aProvider In Providers
                nodeResult = nodeResult & aProvider.ToXml & Environment.NewLine
            Next aProvider

            nodeResult = nodeResult & "</providers>" & Environment.NewLine & "</roleManager>"

            Return nodeResult

        End Function

        ''' <summary>
        ''' Copies every setting, then rebuilds Providers from new RoleProviderEntry copies, so
        ''' later edits to either object's providers do not reach the other.
        ''' </summary>
        Friend Sub CopyFrom(ByVal aConfig As RoleManagerConfig)

            With aConfig
                Me.CacheRolesInCookie = .CacheRolesInCookie
                Me.CookieName = .CookieName
                Me.CookiePath = .CookiePath
                Me.CookieProtection = .CookieProtection
                Me.CookieRequireSsl = .CookieRequireSsl
                Me.CookieSlidingExpiration = .CookieSlidingExpiration
                Me.CookieTimeout = .CookieTimeout
                Me.CreatePersistentCookie = .CreatePersistentCookie
                Me.DefaultProvider = .DefaultProvider
                Me.Domain = .Domain
                Me.Enabled = .Enabled
                Me.MaxCachedResults = .MaxCachedResults
            End With

            Me.Providers.Clear()

            Dim aCopy As RoleProviderEntry
            Dim aProvider As RoleProviderEntry
            For Each aProvider In aConfig.Providers
                aCopy = New RoleProviderEntry
                aCopy.CopyFrom(aProvider)
                Me.Providers.Add(aCopy)
            Next aProvider

        End Sub

        Friend Sub ClearProviders()
            Me.Providers.Clear()
        End Sub

        ''' <summary>
        ''' Scans the whole list and keeps the last matching index, so with duplicate names only the
        ''' last one is removed; no match leaves the list unchanged.
        ''' </summary>
        Friend Sub RemoveProvider(ByVal providerName As String)

            Dim foundIndex As Integer = -1

            For i As Integer = 0 To Providers.Count - 1
                If Providers(i).Name = providerName Then
                    foundIndex = i
                End If
            Next

            If foundIndex < 0 Then
                Return
            End If

            Providers.RemoveAt(foundIndex)

        End Sub

    End Class

End Class
End Namespace
