' Decides what the current edition of the designer may use (features, themes, page types and table
' and page counts) and builds the user-facing names and messages for refusals. RefreshEdition
' reads the shared Edition string and, when License is set, rebuilds the shared hashtables and
' limits. It then publishes a theme-flag table and a feature-name table to SharedUtils. The query
' methods only read those shared fields, so Edition and License must be set and RefreshEdition
' called before their answers follow the edition; until then the initial empty tables and
' Free-level limits apply. A small request class carries an application path, a file list and a
' migrate flag.
Namespace Designer
    Friend Class EditionManager

        ''' <summary>
        ''' the license object
        ''' </summary>
        ''' <remarks>When not set, no edition data is built.</remarks>
        Friend Shared License As Xheo.Licensing.ExtendedLicense

        ''' <summary>
        ''' builds the feature and theme tables for the current edition
        ''' </summary>
        ''' <param name="reset">rebuild the tables even when the edition has not changed</param>
        Friend Shared Sub RefreshEdition(ByVal reset As Boolean)
            Dim themes As Hashtable
            ' Without a licence only SharedUtils.HashData is cleared; EnabledFeatures, the theme
            ' tables, the limits and SharedUtils.HashData2 keep whatever an earlier call left in
            ' them.
            If IsNothing(License) Then
                SharedUtils.HashData = Nothing
            Else
                ' GetEditionFeature maps Enterprise and Professional to their own enum members and
                ' every other string, such as "Trial", to Features.Free.
                Dim editionFeature As Features = GetEditionFeature(Edition)

                ' The rebuild is skipped only when reset is False and the existing table already
                ' has the current edition's feature as a key; passing True always forces a fresh
                ' build.
                If reset = False AndAlso Not IsNothing(EnabledFeatures) AndAlso EnabledFeatures.Contains(editionFeature) Then
                    'nothing has changed
                Else
                    ' Clear empties the old objects in place, so any other holder of the previous
                    ' table references sees them empty before the fields are pointed at new
                    ' tables.
                    If EnabledFeatures Is Nothing = False Then
                        EnabledFeatures.Clear()
                    End If
                    If EnabledThemeNames Is Nothing = False Then
                        EnabledThemeNames.Clear()
                    End If
                    EnabledFeatures = New Hashtable()
                    EnabledThemeNames = New Hashtable()
                    BasicThemes = New Hashtable()
                    AdvancedThemes = New Hashtable()
                End If
                ' A table that was just created is empty and falls through to the build; only the
                ' skip path above keeps a filled table and returns here, leaving SharedUtils
                ' hashes from the earlier build untouched.
                If EnabledFeatures.Count > 0 Then
                    Return
                End If
                '
                ' Process the license and build the hash list
                '
                EnabledFeatures.Add(editionFeature, "")
                ' Zero means no limit to IsWithinLimit and HasLimit, so Enterprise and
                ' Professional keep 0 and only the Free path below sets caps.
                AllowedTables = 0
                AllowedPages = 0
                ' Edition is read with Equals, so it must not be Nothing at this point or the call
                ' throws.
                If Not Edition.Equals(EditionNames.EnterpriseName) Then
                    '
                    ' set the default values
                    '
                    Dim enterpriseFeature As Features
                    Dim advancedTheme As String
                    ' For any non-Enterprise edition, every EnterpriseFeatures entry becomes a
                    ' key, and IsFeatureAvailable reports listed keys as unavailable.
                    For Each enterpriseFeature In EnterpriseFeatures
                        EnabledFeatures.Add(enterpriseFeature, "")
                    Next
                    ' The advanced theme names are enabled for both Professional and Free, so
                    ' IsThemeAllowed accepts them for either edition.
                    For Each advancedTheme In AdvancedThemeNames
                        EnabledThemeNames.Add(advancedTheme, 0)
                    Next
                    ' This branch runs for Free and for any other edition string that is neither
                    ' Enterprise nor Professional; the Else branch is Professional alone.
                    If Not Edition.Equals(EditionNames.ProfessionalName) Then
                        ' Worked values: a Free build ends with AllowedTables 15 and AllowedPages
                        ' 30 from the shared maximums, while Professional keeps 0 and 0.
                        AllowedTables = MaxTables
                        AllowedPages = MaxPages
                        Dim professionalFeature As Features
                        For Each professionalFeature In ProfessionalFeatures
                            EnabledFeatures.Add(professionalFeature, "")
                        Next
                    Else
                        Dim basicTheme As String
                        ' Only Professional also enables the basic theme names, so Free ends with
                        ' the advanced names alone.
                        For Each basicTheme In BasicThemeNames
                            EnabledThemeNames.Add(basicTheme, 0)
                        Next
                    End If
                End If
                Dim basicThemeName As String
                ' The tier tables are filled for every edition and must be complete before the
                ' loop below, because GetThemeEdition reads them for each theme.
                For Each basicThemeName In BasicThemeNames
                    BasicThemes.Add(basicThemeName, 0)
                Next
                Dim advancedThemeName As String
                For Each advancedThemeName In AdvancedThemeNames
                    AdvancedThemes.Add(advancedThemeName, 0)
                Next
                '
                ' Build the hashes
                '
                themes = New Hashtable
                Dim themeName As String
                ' Each theme gets three flags: index 0 says whether the edition allows it, index 1
                ' whether its tier is Professional, and index 2 whether its tier is Enterprise.
                ' Keys are upper-cased, so two available names differing only in case make
                ' Hashtable.Add throw.
                For Each themeName In SharedUtils.GetAvailableThemeNames()
                    Dim themeEdition As String
                    Dim flags(2) As Boolean
                    flags(0) = False
                    flags(1) = False
                    flags(2) = False
                    ' Example for Professional and theme "Alps": EnabledThemeNames holds "ALPS",
                    ' so flag 0 is True; BasicThemes holds it, so the tier is Professional, giving
                    ' flags True, True, False.
                    flags(0) = IsThemeAllowed(themeName)
                    themeEdition = GetThemeEdition(themeName)
                    flags(1) = themeEdition.Equals(EditionNames.ProfessionalName)
                    flags(2) = themeEdition.Equals(EditionNames.EnterpriseName)
                    themes.Add(themeName.ToUpperInvariant, flags)
                Next
                ' HashData is replaced only here and set to Nothing only in the no-licence branch
                ' above.
                SharedUtils.HashData = themes
                ' finally
                Dim featureNames As Hashtable
                featureNames = New Hashtable
                Dim feature As Features
                ' The keys are the edition's own feature plus the withheld features added above.
                ' Each is stored upper-cased with its enum spelling as the value, e.g.
                ' "ENCRYPTURL" maps to "EncryptURL".
                For Each feature In EnabledFeatures.Keys
                    Dim featureName As String
                    featureName = [Enum].GetName(GetType(Features), feature)
                    featureNames.Add(featureName.ToUpperInvariant, featureName)
                Next
                SharedUtils.HashData2 = featureNames
            End If
        End Sub

        Private Shared Function GetBaseFeature(ByVal feature As Features) As Features
            Return Features.Enterprise
        End Function

        ''' <summary>
        ''' translate the string to a feature
        ''' </summary>
        ''' <param name="featureName">a valid feature string</param>
        ''' <returns>the feature value</returns>
        Friend Shared Function ParseFeature(ByVal featureName As String) As Features
            ' Spaces are removed before matching, so "Send Email" and "SendEmail" both parse;
            ' "Code Customization Wizard" also parses through the second name accepted for
            ' CodeCustomization. Passing Nothing fails at Replace.
            Dim name As String = featureName.Replace(" ", "")
            If name = "ActiveDirectorySecurity" Then
                Return Features.ActiveDirectorySecurity
            ElseIf name = "Ajax" Then
                Return Features.Ajax
            ElseIf name = "AutoTypeAhead" Then
                Return Features.AutoTypeAhead
            ElseIf name = "Charting" Then
                Return Features.Charting
            ElseIf name = "CodeCustomization" OrElse name = "CodeCustomizationWizard" Then
                Return Features.CodeCustomization
            ElseIf name = "Concurrency" Then
                Return Features.Concurrency
            ElseIf name = "DatabaseView" Then
                Return Features.DatabaseView
            ElseIf name = "DeploymentInstaller" Then
                Return Features.DeploymentInstaller
            ElseIf name = "EmailableHeader" Then
                Return Features.EmailableHeader
            ElseIf name = "EncryptURL" Then
                Return Features.EncryptURL
            ElseIf name = "ForeignKeyLinks" Then
                Return Features.ForeignKeyLinks
            ElseIf name = "HideDataUntilSearched" Then
                Return Features.HideDataUntilSearched
            ElseIf name = "ImplicitForeignKey" Then
                Return Features.ImplicitForeignKey
            ElseIf name = "Import" Then
                Return Features.Import
            ElseIf name = "IncrementDecrementButton" Then
                Return Features.IncrementDecrementButton
            ElseIf name = "Migration" Then
                Return Features.Migration
            ElseIf name = "MultiLevelMenu" Then
                Return Features.MultiLevelMenu
            ElseIf name = "MultiLingual" Then
                Return Features.MultiLingual
            ElseIf name = "MultipleDB" Then
                Return Features.MultipleDB
            ElseIf name = "MultiSelectListBoxFilter" Then
                Return Features.MultiSelectListBoxFilter
            ElseIf name = "NonDboSQLserverDB" Then
                Return Features.NonDboSQLserverDB
            ElseIf name = "AdditionalPageStyles" Then
                Return Features.AdditionalPageStyles
            ElseIf name = "PanelLayout" Then
                Return Features.PanelLayout
            ElseIf name = "PrintableHeader" Then
                Return Features.PrintableHeader
            ElseIf name = "PrintButton" Then
                Return Features.PrintButton
            ElseIf name = "QuickButtons" Then
                Return Features.QuickButtons
            ElseIf name = "RecordSQLserverSchemaOwner" Then
                Return Features.RecordSQLserverSchemaOwner
            ElseIf name = "RefreshButton" Then
                Return Features.RefreshButton
            ElseIf name = "RememberMe" Then
                Return Features.RememberMe
            ElseIf name = "Reporting" Then
                Return Features.Reporting
            ElseIf name = "RichTextEditor" Then
                Return Features.RichTextEditor
            ElseIf name = "RoleBasedSecurity" Then
                Return Features.RoleBasedSecurity
            ElseIf name = "SearchPage" Then
                Return Features.SearchPage
            ElseIf name = "Section508" Then
                Return Features.Section508
            ElseIf name = "SelectPage" Then
                Return Features.SelectPage
            ElseIf name = "SendEmail" Then
                Return Features.SendEmail
            ElseIf name = "StoredProcedure" Then
                Return Features.StoredProcedure
            ElseIf name = "TabContainers" Then
                Return Features.TabContainers
            ElseIf name = "TableInSideTablePage" Then
                Return Features.TableInSideTablePage
            ElseIf name = "ThirdPartyControls" Then
                Return Features.ThirdPartyControls
            ElseIf name = "Tuning" Then
                Return Features.Tuning
            ElseIf name = "VirtualForeignKey" Then
                Return Features.VirtualForeignKey
            ElseIf name = "VirtualPrimaryKey" Then
                Return Features.VirtualPrimaryKey
            ElseIf name = "WebReportPage" Then
                Return Features.WebReportPage
            ElseIf name = "UpdatePanels" Then
                Return Features.UpdatePanels
            ElseIf name = "ExpandCollapseRow" Then
                Return Features.ExpandCollapseRow
            Else
                ' Names that match no branch, including the Enterprise, Professional, Free and
                ' SourceControl enum names, end here; the message quotes the text as passed, with
                ' its spaces.
                Dim invalidName As Exception
                invalidName = New Exception(featureName + " is not a valid feature name.")
                Throw invalidName
            End If
        End Function

        ''' <summary>
        ''' translate the feature enum into its string equivalent
        ''' </summary>
        ''' <param name="feature">a feature enum</param>
        ''' <returns>a feature string</returns>
        Friend Shared Function GetFeatureDisplayName(ByVal feature As Features) As String
            ' Each enum member has a case. Case Else only catches integers cast to Features that
            ' match no member, and those get an empty name. Some labels differ from the member
            ' name, e.g. RoleBasedSecurity shows as "Application Security".
            Select Case feature
                Case Features.Enterprise
                    Return "Enterprise"
                Case Features.Professional
                    Return "Professional"
                Case Features.Free
                    Return "Free"
                Case Features.ActiveDirectorySecurity
                    Return "Active Directory Security"
                Case Features.Ajax
                    Return "Ajax"
                Case Features.AutoTypeAhead
                    Return "AutoTypeAhead"
                Case Features.Charting
                    Return "Charting"
                Case Features.CodeCustomization
                    Return "Code Customization Wizard"
                Case Features.Concurrency
                    Return "Concurrency"
                Case Features.DatabaseView
                    Return "Database View"
                Case Features.DeploymentInstaller
                    Return "Deployment Installer"
                Case Features.EmailableHeader
                    Return "EmailableHeader"
                Case Features.EncryptURL
                    Return "Encrypt URL"
                Case Features.ForeignKeyLinks
                    Return "Foreign Key Links"
                Case Features.HideDataUntilSearched
                    Return "Hide Data Until Searched"
                Case Features.ImplicitForeignKey
                    Return "Implicit Foreign Key"
                Case Features.Import
                    Return "Import"
                Case Features.IncrementDecrementButton
                    Return "Increment Decrement Button"
                Case Features.MultiSelectListBoxFilter
                    Return "MultiSelect ListBox Filter"
                Case Features.Migration
                    Return "Migration Wizard"
                Case Features.MultiLevelMenu
                    Return "Multi-Level Menu"
                Case Features.MultiLingual
                    Return "Multi-lingual"
                Case Features.MultipleDB
                    Return "Multiple-database"
                Case Features.NonDboSQLserverDB
                    Return "Non Dbo SQLserver DB"
                Case Features.AdditionalPageStyles
                    Return "Additional Page Styles"
                Case Features.PanelLayout
                    Return "PanelLayout"
                Case Features.PrintableHeader
                    Return "PrintableHeader"
                Case Features.PrintButton
                    Return "Print Button"
                Case Features.QuickButtons
                    Return "Quick Buttons"
                Case Features.RecordSQLserverSchemaOwner
                    Return "Record SQLserver Schema Owner"
                Case Features.RefreshButton
                    Return "Refresh Button"
                Case Features.RememberMe
                    Return "Remember Me"
                Case Features.Reporting
                    Return "Reporting"
                Case Features.RichTextEditor
                    Return "Rich Text Editor"
                Case Features.RoleBasedSecurity
                    Return "Application Security"
                Case Features.SearchPage
                    Return "Search Page"
                Case Features.Section508
                    Return "Section 508"
                Case Features.SelectPage
                    Return "Select Page"
                Case Features.SendEmail
                    Return "Send Email"
                Case Features.StoredProcedure
                    Return "Stored Procedure"
                Case Features.SourceControl
                    Return "Source Control"
                Case Features.TabContainers
                    Return "Tab Containers"
                Case Features.TableInSideTablePage
                    Return "Table InSide Table Page"
                Case Features.ThirdPartyControls
                    Return "Third Party Controls"
                Case Features.Tuning
                    Return "Tuning"
                Case Features.VirtualForeignKey
                    Return "Virtual Foreign Key"
                Case Features.VirtualPrimaryKey
                    Return "Virtual Primary Key"
                Case Features.WebReportPage
                    Return "Web Report Page"
                Case Features.UpdatePanels
                    Return "Trigger Panel Update"
                Case Features.ExpandCollapseRow
                    Return "Expand Collapse Row"
                Case Else
                    Return ""
            End Select

        End Function

        ''' <summary>
        ''' checks a count against the current limit
        ''' </summary>
        ''' <param name="limit">the kind of limit</param>
        ''' <param name="count">compare this value with the limit count</param>
        ''' <returns>true if there is no limit or the count does not exceed it</returns>
        Friend Shared Function IsWithinLimit(ByVal limit As LimitType, ByVal count As Integer) As Boolean
            ' A missing feature table refuses every count for every limit kind.
            If EnabledFeatures Is Nothing Then
                ' don't allow anything
                Return False
            End If

            Select Case limit
                Case LimitType.Tables
                    ' Example: after a Free build, AllowedTables is 15, so a count of 15 passes
                    ' and 16 fails. After an Enterprise or Professional build it is 0, so any
                    ' count passes.
                    If AllowedTables.Equals(0) Then
                        Return True
                    Else
                        If count > AllowedTables Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
                Case LimitType.Pages
                    If AllowedPages.Equals(0) Then
                        Return True
                    Else
                        If count > AllowedPages Then
                            Return False
                        Else
                            Return True
                        End If
                    End If
            End Select
            ' Reached only for a LimitType value outside Tables and Pages, which is refused.
            Return False
        End Function

        ''' <summary>
        ''' checks whether a limit applies
        ''' </summary>
        ''' <param name="limit">the kind of limit</param>
        ''' <returns>true if the current limit is set</returns>
        Friend Shared Function HasLimit(ByVal limit As LimitType) As Boolean
            ' HasLimit answers True in the doubtful cases: a missing table or an unknown limit
            ' kind. It answers False only when the matching allowance is zero or below.
            If EnabledFeatures Is Nothing Then
                Return True
            Else
                Select Case limit
                    Case LimitType.Tables
                        Return AllowedTables > 0
                    Case LimitType.Pages
                        Return AllowedPages > 0
                End Select
            End If
            Return True
        End Function

        ''' <summary>
        ''' Is a feature available in this product
        ''' </summary>
        ''' <param name="feature">a feature</param>
        ''' <returns>true or false</returns>
        Friend Shared Function IsFeatureAvailable(ByVal feature As Features) As Boolean
            ' Returns False without a licence or when no table exists. Otherwise the result is
            ' True only for features absent from EnabledFeatures.
            If EnabledFeatures Is Nothing OrElse License Is Nothing Then
                Return False
            Else
                ' Membership is read before the framework check so that the EncryptURL rule below
                ' can override it.
                Dim listed As Boolean = EnabledFeatures.Contains(feature)

                'Get framework version
                Dim frameworkVersion As String
                ' CStr of a missing option gives Nothing, which skips the framework rule below.
                frameworkVersion = CStr(AppInfoSettings.Current.GetOptionValue("FrameworkVersion", Nothing))

                ' EncryptURL is refused whenever the FrameworkVersion option equals either the
                ' .NET 2 or the .NET 3.5 string from DesignerSettings, whatever the table holds.
                ' Or evaluates both comparisons, and Equals is called on a value already checked
                ' for Nothing.
                If Not IsNothing(frameworkVersion) AndAlso feature = Features.EncryptURL AndAlso (frameworkVersion.Equals(DesignerSettings.GetFrameworkString(DesignerSettings.WhichFrameworkVersion.NET2)) Or frameworkVersion.Equals(DesignerSettings.GetFrameworkString(DesignerSettings.WhichFrameworkVersion.NET35))) Then
                    'For 2.0 Encrypt URL feature is removed
                    Return False
                End If

                Return Not listed
            End If
        End Function

        ''' <summary>
        ''' Is a feature in neither the Enterprise nor the Professional list?
        ''' </summary>
        ''' <param name="feature">a feature</param>
        ''' <returns>true or false</returns>
        Friend Shared Function IsFeatureUnlisted(ByVal feature As Features) As Boolean
            ' Example: Charting or Concurrency is in neither array and gives True; Ajax is in
            ' ProfessionalFeatures and gives False.
            For Each enterpriseFeature As Features In EnterpriseFeatures
                If feature = enterpriseFeature Then Return False
            Next

            For Each professionalFeature As Features In ProfessionalFeatures
                If feature = professionalFeature Then Return False
            Next

            Return True
        End Function

        ''' <summary>
        ''' Is a feature outside the Enterprise list?
        ''' </summary>
        ''' <param name="feature">a feature</param>
        ''' <returns>true or false</returns>
        Friend Shared Function IsProfessionalOnly(ByVal feature As Features) As Boolean
            ' Only EnterpriseFeatures is checked, so True comes back for anything outside it:
            ' members of ProfessionalFeatures, but also Charting or Free.
            For Each enterpriseFeature As Features In EnterpriseFeatures
                If feature = enterpriseFeature Then Return False
            Next

            Return True
        End Function

        ''' <summary>
        ''' given a page type, return its page category
        ''' </summary>
        ''' <param name="pageType">the page type</param>
        ''' <returns> "Enterprise" or "Professional" or "Free" </returns>
        ''' <remarks>set to Enterprise if this is an unknown page type</remarks>
        Friend Shared Function GetPageEdition(ByVal pageType As String) As String
            ' The page type must match one of these texts exactly; any other text, including a
            ' misspelt one or Nothing, falls to Enterprise.
            Select Case pageType
                Case "Blank Page"
                    Return EditionNames.FreeName
                Case "Page with Header and Menu"
                    Return EditionNames.FreeName
                Case "Show Table"
                    Return EditionNames.FreeName
                Case "Show Table - scrolling"
                    Return EditionNames.FreeName
                Case "Show Record - detail table below"
                    Return EditionNames.FreeName
                Case "Add Record - detail table below"
                    Return EditionNames.FreeName
                Case "Edit Record - detail table below"
                    Return EditionNames.FreeName
                Case "Show Record - detail table on side"
                    Return EditionNames.FreeName
                Case "Add Record - detail table on side"
                    Return EditionNames.FreeName
                Case "Edit Record - detail table on side"
                    Return EditionNames.FreeName
                Case "Edit Table"
                    Return EditionNames.FreeName
                Case "Edit Table - scrolling"
                    Return EditionNames.FreeName
                Case "Printable Record"
                    Return EditionNames.ProfessionalName
                Case "Printable Table"
                    Return EditionNames.ProfessionalName
                Case "Search and Show Table"
                    Return EditionNames.ProfessionalName
                Case Else
                    Return EditionNames.EnterpriseName
            End Select
        End Function

        ''' <summary>
        ''' given a security type, return its edition
        ''' </summary>
        ''' <param name="feature">the security feature</param>
        ''' <returns> "Enterprise" or "Professional" or an empty string </returns>
        Friend Shared Function GetFeatureEditionName(ByVal feature As Features) As String
            ' Only the two security features have an edition here; every other feature gives an
            ' empty string.
            Select Case feature
                Case Features.ActiveDirectorySecurity
                    Return EditionNames.EnterpriseName
                Case Features.RoleBasedSecurity
                    Return EditionNames.ProfessionalName
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Is a page type available in this edition
        ''' </summary>
        ''' <param name="pageType">the page type</param>
        ''' <returns>true or false</returns>
        Friend Shared Function IsPageAllowed(ByVal pageType As String) As Boolean
            ' Example: "Search and Show Table" is a Professional page, so it is allowed for
            ' Professional and refused for Free. Any edition string other than Enterprise or
            ' Professional takes the Free rule. GetEdition() is compared with =, so a Nothing
            ' edition does not throw here.
            If GetEdition() = EditionNames.EnterpriseName Then
                Return True
            End If
            If GetEdition() = EditionNames.ProfessionalName Then
                ' the page must be usable in Professional
                If GetPageEdition(pageType) = EditionNames.EnterpriseName Then
                    Return False
                End If
            Else
                ' only possible option so it must be Free
                If GetPageEdition(pageType) = EditionNames.FreeName Then
                    Return True
                Else
                    Return False
                End If

            End If
            Return True
        End Function

        ''' <summary>
        ''' Is a theme available in this edition
        ''' </summary>
        ''' <param name="themeName">the theme name</param>
        ''' <returns>true or false</returns>
        Friend Shared Function IsThemeAllowed(ByVal themeName As String) As Boolean
            ' Enterprise is answered before the table is read, so it allows every theme even if
            ' RefreshEdition has never run.
            If GetEdition() = EditionNames.EnterpriseName Then
                Return True
            End If
            ' A missing table refuses every theme for non-Enterprise editions.
            If EnabledThemeNames Is Nothing Then
                Return False
            End If
            ' Upper-casing makes the lookup case-insensitive, because the table keys come from the
            ' upper-case name arrays.
            Return EnabledThemeNames.Contains(themeName.ToUpperInvariant)
        End Function

        ''' <summary>
        ''' given a theme, return its edition
        ''' </summary>
        ''' <param name="themeName">the theme name</param>
        ''' <returns> "Enterprise" or "Professional" or "Free" </returns>
        Friend Shared Function GetThemeEdition(ByVal themeName As String) As String

            ' The tier tables are empty until RefreshEdition fills them, so before that every
            ' theme comes back as Enterprise. Example after a build: "everest" becomes "EVEREST",
            ' found among the advanced names, giving "Free".
            If AdvancedThemes.Contains(themeName.ToUpperInvariant) Then
                Return EditionNames.FreeName
            ElseIf BasicThemes.Contains(themeName.ToUpperInvariant) Then
                Return EditionNames.ProfessionalName
            Else
                ' must be Enterprise
                Return EditionNames.EnterpriseName
            End If
        End Function

        ''' <summary>
        ''' Error message text when we reject a feature request
        ''' </summary>
        ''' <param name="feature">the rejected feature</param>
        ''' <param name="purchasable">not used</param>
        ''' <returns>the message text</returns>
        Friend Shared Function GetFeatureUnavailableMessage(ByVal feature As Features, Optional ByVal purchasable As Boolean = True) As String
            ' The feature part uses GetFeatureDisplayName, so a value with no display name leaves
            ' a double space after "The".
            Dim message As String = "The "
            message += GetFeatureDisplayName(feature)
            message += " feature is not available in the GalvaVik Designer product edition used to generate your application."
            Return message
        End Function
        Friend Shared Function GetLimitMessage(ByVal limit As LimitType, ByVal count As Integer) As String
            ' returns the error message text when a limit is exceeded
            Dim message, limitName As String
            Dim limitValue As Integer
            ' The limit shown is the current allowance, which is 0 for editions with no cap.
            limitValue = GetCurrentLimit(limit)
            ' The lower-cased name gets an "s" appended below, e.g. "Table" becomes "tables".
            limitName = GetLimitName(limit).ToLower
            message = "GalvaVik Designer " + GetEdition() + " Edition"
            message = message + " generates applications with up to " + CStr(limitValue) + " " + limitName + "s."

            If limit = LimitType.Tables Then
                ' For tables the reported count is one more than the value passed, e.g. 15 passed
                ' is shown as 16 tables; page counts are shown as passed.
                count += 1
            End If
            message = message + " Your application contains " + CStr(count) + " " + limitName + "s and cannot be generated." + vbCrLf + vbCrLf
            message = message + "Please remove the additional " + limitName + "(s) and rebuild your application."

            If limit = LimitType.Tables Then
                message = message + "  Please note that the table count includes tables, views and custom queries that you selected"
                message = message + " and those linked because of foreign key relationships." + vbCrLf + vbCrLf
            Else
                message = message + vbCrLf + vbCrLf
            End If

            ' Every message ends with the same purchase text, whichever limit was hit.
            message = message + "You may purchase Enterprise or Professional Edition at http://www.vendor.example/buy"
            message = message + " and receive a Product Key immediately by email."

            Return message
        End Function

        ''' <summary>
        ''' Returns the shared Edition field as it stands, which may be Nothing before it is set.
        ''' </summary>
        Friend Shared Function GetEdition() As String
            Return Edition
        End Function

        Friend Const MaxVersion As Short = 8

        ''' <summary>
        ''' These shared strings are the values that Edition is compared with throughout this class.
        ''' They are ReadOnly fields rather than constants, which Select Case in VB accepts.
        ''' </summary>
        Friend Class EditionNames
            Friend Shared ReadOnly EnterpriseName As String = "Enterprise"
            Friend Shared ReadOnly ProfessionalName As String = "Professional"

            Friend Shared ReadOnly FreeName As String = "Free"
        End Class
        ''' <summary>
        ''' Compile-time labels; Trial has no counterpart in EditionNames, so an Edition of "Trial"
        ''' gets the Free treatment in RefreshEdition and IsPageAllowed.
        ''' </summary>
        Friend Class EditionConstants
            Friend Const EnterpriseLabel As String = "Enterprise"
            Friend Const ProfessionalLabel As String = "Professional"
            Friend Const TrialLabel As String = "Trial"
            Friend Const FreeLabel As String = "Free"
        End Class

        ''' <summary>
        ''' Compared by exact, case-sensitive string equality with the EditionNames values; it must
        ''' be set before RefreshEdition runs.
        ''' </summary>
        Friend Shared Edition As String



        ''' <summary>
        ''' These tables start empty rather than Nothing. Until RefreshEdition runs, IsWithinLimit
        ''' takes its normal path and all limits read the initial values below; without a licence
        ''' IsFeatureAvailable reports no feature available.
        ''' </summary>
        Friend Shared EnabledFeatures As New Hashtable
        Friend Shared EnabledThemeNames As New Hashtable
        ''' <summary>
        ''' The tier tables hold the constant name arrays once RefreshEdition has run, and only
        ''' GetThemeEdition reads them.
        ''' </summary>
        Friend Shared BasicThemes As New Hashtable
        Friend Shared AdvancedThemes As New Hashtable

        ''' <summary>
        ''' Shared field initializers run in textual order, so MaxPages and MaxTables must stay
        ''' above AllowedPages and AllowedTables. Otherwise the allowances would start at 0, which
        ''' means unlimited.
        ''' </summary>
        Friend Shared MaxTables As Integer = 15
        Friend Shared MaxPages As Integer = 30
        Friend Shared AllowedPages As Integer = MaxPages
        Friend Shared AllowedTables As Integer = MaxTables

        ''' <summary>
        ''' The names are upper case because every lookup upper-cases its input first; a mixed-case
        ''' entry here could never match.
        ''' </summary>
        Friend Shared BasicThemeNames As String() = {"ALPS", "CASCADE", "FUJI", "HAMILTON", "SINAI", "VANILLA"}

        Friend Shared AdvancedThemeNames As String() = {"EVEREST", "MCKINLEY", "SHASTA", "KILIMANJARO", "MATTERHORN"}

        ''' <summary>
        ''' During a Free build both arrays and the Free feature are added to one Hashtable. A
        ''' duplicate within or across the arrays, or Free listed here, would make Add throw.
        ''' </summary>
        Friend Shared EnterpriseFeatures() As Features = New Features() {Features.Enterprise, Features.ActiveDirectorySecurity, Features.AutoTypeAhead, Features.DeploymentInstaller, Features.EmailableHeader, Features.EncryptURL, Features.HideDataUntilSearched, Features.Import, Features.MultipleDB, Features.MultiSelectListBoxFilter, Features.PanelLayout, Features.QuickButtons, Features.RememberMe, Features.RichTextEditor, Features.SearchPage, Features.SelectPage, Features.SendEmail, Features.TableInSideTablePage, Features.ThirdPartyControls, Features.WebReportPage, Features.ExpandCollapseRow, Features.UpdatePanels, Features.SourceControl}

        ''' <summary>
        ''' Professional editions never receive these entries as withheld features. Free editions
        ''' receive both these and the Enterprise entries.
        ''' </summary>
        Friend Shared ProfessionalFeatures() As Features = New Features() {Features.Professional, Features.Ajax, Features.CodeCustomization, Features.ForeignKeyLinks, Features.Migration, Features.MultiLevelMenu, Features.MultiLingual, Features.AdditionalPageStyles, Features.PrintableHeader, Features.RefreshButton, Features.Reporting, Features.RoleBasedSecurity, Features.TabContainers, Features.Section508}

        ''' <summary>
        ''' Enum.GetName supplies the keys of SharedUtils.HashData2, so renaming a member changes
        ''' those keys; ParseFeature and GetFeatureDisplayName must be updated alongside any new
        ''' member.
        ''' </summary>
        Friend Enum Features As Integer
            Enterprise = 0
            Professional = 1
            Free = 2
            ActiveDirectorySecurity = 3
            Ajax = 4
            AutoTypeAhead = 5
            Charting = 6
            CodeCustomization = 7
            Concurrency = 8
            DatabaseView = 9
            DeploymentInstaller = 10
            EmailableHeader = 11
            EncryptURL = 12
            ForeignKeyLinks = 13
            HideDataUntilSearched = 14
            ImplicitForeignKey = 15
            Import = 16
            IncrementDecrementButton = 17
            Migration = 18
            MultiLevelMenu = 19
            MultiLingual = 20
            MultipleDB = 21
            MultiSelectListBoxFilter = 22
            NonDboSQLserverDB = 23
            AdditionalPageStyles = 24
            PanelLayout = 25
            PrintableHeader = 26
            PrintButton = 27
            QuickButtons = 28
            RecordSQLserverSchemaOwner = 29
            RefreshButton = 30
            RememberMe = 31
            Reporting = 32
            RichTextEditor = 33
            RoleBasedSecurity = 34
            SearchPage = 35
            Section508 = 36
            SelectPage = 37
            SendEmail = 38
            StoredProcedure = 39
            SourceControl = 40
            TabContainers = 41
            TableInSideTablePage = 42
            ThirdPartyControls = 43
            Tuning = 44
            VirtualForeignKey = 45
            VirtualPrimaryKey = 46
            WebReportPage = 47
            ExpandCollapseRow = 48
            UpdatePanels = 49
        End Enum
        Friend Enum LimitType As Integer
            Tables = 0
            Pages = 1
        End Enum
        ''' <summary>
        ''' Any name other than the two paid editions, including Nothing, maps to Features.Free.
        ''' </summary>
        Private Shared Function GetEditionFeature(ByVal editionName As String) As Features
            Select Case editionName
                Case EditionManager.EditionNames.EnterpriseName
                    Return Features.Enterprise
                Case EditionManager.EditionNames.ProfessionalName
                    Return Features.Professional
                Case Else
                    Return Features.Free
            End Select
        End Function
        ''' <summary>
        ''' The singular name is lower-cased and pluralised by GetLimitMessage.
        ''' </summary>
        Private Shared Function GetLimitName(ByVal limit As LimitType) As String
            Select Case limit
                Case EditionManager.LimitType.Pages
                    Return "Page"
                Case EditionManager.LimitType.Tables
                    Return "Table"
                Case Else
                    Return ""
            End Select
        End Function
        '
        ' get the highest possible limit
        '
        Friend Shared Function GetMaxLimit(ByVal limit As LimitType) As Integer
            ' Returns the fixed ceilings whatever the edition is, unlike GetCurrentLimit, which
            ' returns the allowance RefreshEdition set.
            Select Case limit
                Case EditionManager.LimitType.Pages
                    Return MaxPages
                Case EditionManager.LimitType.Tables
                    Return MaxTables
                Case Else
                    Return 0
            End Select
        End Function
        '
        ' get the current limit
        '
        Friend Shared Function GetCurrentLimit(ByVal limit As LimitType) As Integer
            ' After a build the result is 0 for Enterprise and Professional, meaning no cap, and
            ' the maximums for Free; an unknown kind also gives 0.
            Select Case limit
                Case EditionManager.LimitType.Pages
                    Return AllowedPages

                Case EditionManager.LimitType.Tables
                    Return AllowedTables
                Case Else
                    Return 0
            End Select
        End Function
    End Class
    ''' <summary>
    ''' Holds the inputs for a migration run on a processing thread: the application path, the files
    ''' involved and whether to migrate.
    ''' </summary>
    Class MigrationRequest
        Inherits ProcessingThreadBase

        Friend AppPath As String
        Friend ShouldMigrate As Boolean

        Friend FileList As ArrayList

        ''' <summary>
        ''' The ArrayList reference is stored as passed, so changes the caller makes to that list
        ''' later are seen through FileList.
        ''' </summary>
        Friend Sub New(ByVal applicationPath As String, ByVal files As ArrayList, ByVal doMigrate As Boolean)
            Me.AppPath = applicationPath
            Me.ShouldMigrate = doMigrate
            Me.FileList = files
        End Sub
    End Class
End Namespace
