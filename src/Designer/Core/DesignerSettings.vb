Imports System.IO
Imports System.Management
Imports System.Xml

Namespace Designer

    ''' <summary>
    ''' The designer's own settings, kept as appSettings entries in Designer.config in the designer
    ''' folder. Each setter writes the file at once, so the next start sees the change.
    ''' </summary>
    Public Class DesignerSettings

        ''' <summary>
        ''' Many names share one value, so they are aliases: Net35, v3 and Three are all V3_5 and
        ''' are written as "3.5". Select Case and Enum.TryParse see only the value, not which alias
        ''' was used.
        ''' </summary>
        Public Enum WhichFrameworkVersion
            ''' <summary>Resolves to the framework set in Designer.config (key FrameworkVersion).</summary>
            CurrentDesignerWindowsVersion = -1
            ''' <summary>
            ''' GetFrameworkFromString returns this for text it does not recognise, and
            ''' GetFrameworkString writes it as "".
            ''' </summary>
            Unknown = 0
            V1_0 = 1
            Framework10 = 1
            Net10 = 1
            V1_1 = 2
            Framework11 = 2
            Net11 = 2
            DotNet_1_1 = 2
            AspNet1 = 2
            V2_0 = 3
            v2 = 3
            Two = 3
            Framework20 = 3
            Net20 = 3
            NET2 = 3
            DotNet_2_0 = 3
            Fw20 = 3
            ''' <summary>
            ''' Stored as "2.0 Beta", a value separate from the 2.0 aliases.
            ''' </summary>
            DotNetFW20Beta = 4
            DotNetFW30 = 5
            V3_5 = 6
            v3 = 6
            Three = 6
            Framework35 = 6
            Net35 = 6
            DotNet_3_5 = 6
            ''' <summary>
            ''' Framework40 and Fw40 are both written as "4.0".
            ''' </summary>
            Framework40 = 7
            Fw40 = 7
        End Enum

        ''' <summary>
        ''' Framework, DotNetFramework and CSC share 0 and are all written as "Framework"; DEVENV is
        ''' the only other value stored.
        ''' </summary>
        Public Enum WhichCompilerValue
            ''' <summary>Resolves to the compiler set in Designer.config (key WhichCompiler).</summary>
            CurrentUserValue = -1
            Framework = 0
            DotNetFramework = 0
            CSC = 0
            DEVENV = 1
        End Enum

        ''' <summary>
        ''' DesignerOptions reads this from Designer.config by member name with Enum.TryParse.
        ''' </summary>
        Public Enum WhichDatabaseTypeValue
            SqlServer
            Access
            Oracle
            MySql
        End Enum

        ''' <summary>
        ''' Keys of the designer options kept in Designer.config (see DesignerOptions).
        ''' </summary>
        Public Enum ConfigurationKey
            ''' <summary>
            ''' Member names are the key text: ConfigurationKey.FrameworkVersion.ToString() looks up
            ''' "FrameworkVersion".
            ''' </summary>
            AddSummaryRowToGrids
            AllowsEditingInGrid
            ApplicationName
            CodeLanguage
            DefaultPrimaryKeyName
            EnsurePreviousVersionsOfColumnsThatAreBeingOverride
            FrameworkVersion
            IncludePkeyFieldsInSearchForeignKeySelectionList
            ListOfMostRecentProjectsToRemember
            LocationOfBRToGalvaVikHelperDll
            MarkFieldsOnAspxAsRequired
            MarkLinkColumnsAsReadOnly
            NamespaceGroupForSubNamespace
            NumberOfMostRecentProjectsToRemember
            OutputDirectory
            OutputNamespace
            RegenerateFilesOlderThan
            RenderThemeInViewMode
            RootNamespace
            WhichCompiler
            WhichDatabaseType
        End Enum

        ''' <summary>
        ''' A constant, so the ActivateURL getter and setter use the same key.
        ''' </summary>
        Friend Const ActivationServerUrlKey As String = "ActivationServerUrl"

        ''' <summary>
        ''' Made on the first read of Current, from Designer.config in the designer folder.
        ''' </summary>
        Private Shared _current As DesignerSettings
        ''' <summary>
        ''' Fixed at construction. SetValue writes to this file and creates it when it is missing.
        ''' </summary>
        Private ReadOnly _filePath As String
        ''' <summary>
        ''' An in-memory copy of the appSettings entries. Keys compare by ordinal, case-sensitive,
        ''' so "theme" and "Theme" are different entries. Getters read only this copy, so changes
        ''' made to the file by anything else after loading are not seen.
        ''' </summary>
        Private ReadOnly _values As New Dictionary(Of String, String)(StringComparer.Ordinal)

        ''' <summary>
        ''' The settings of Designer.config in the designer folder, read on first use.
        ''' </summary>
        Friend Shared ReadOnly Property Current() As DesignerSettings
            Get
                ' The file is read once here; later reads use the cached instance and its values.
                If _current Is Nothing Then
                    _current = New DesignerSettings(SharedUtils.GetDesignerPath("", "Designer.config"))
                End If
                Return _current
            End Get
        End Property

        ''' <summary>
        ''' Reads the appSettings entries of the given file; a missing file gives all defaults.
        ''' </summary>
        Friend Sub New(ByVal filePath As String)
            _filePath = filePath
            ' A missing file leaves _values empty, so each getter returns its default until a
            ' setter creates the file.
            If File.Exists(filePath) Then
                Dim doc As New XmlDocument()
                ' Malformed XML makes XmlDocument.Load throw, and the exception leaves the
                ' constructor and so Current.
                doc.Load(filePath)
                ' Only add elements with a key attribute are read. A duplicate key keeps the later
                ' entry because the indexer overwrites, and an entry without a value attribute
                ' reads as "".
                For Each node As XmlNode In doc.SelectNodes("/configuration/appSettings/add[@key]")
                    Dim valueAttr As XmlAttribute = node.Attributes("value")
                    _values(node.Attributes("key").Value) = If(valueAttr Is Nothing, "", valueAttr.Value)
                Next
            End If
        End Sub

        Friend ReadOnly Property FilePath() As String
            Get
                Return _filePath
            End Get
        End Property

#Region "Reading and writing"

        ''' <summary>
        ''' A key that is present returns its text even when that text is "", so the default applies
        ''' only to an absent key; Defaultdirectory tests for "" itself for that reason.
        ''' </summary>
        Private Function GetValue(ByVal key As String, ByVal defaultValue As String) As String
            Dim value As String = Nothing
            If _values.TryGetValue(key, value) Then Return value
            Return defaultValue
        End Function

        Private Function GetBoolean(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
            Dim result As Boolean
            ' Boolean.TryParse accepts "True" or "false" in any case; "1", "yes" or an absent key
            ' give the default.
            If Boolean.TryParse(GetValue(key, ""), result) Then Return result
            Return defaultValue
        End Function

        Private Function GetInteger(ByVal key As String, ByVal defaultValue As Integer) As Integer
            Dim result As Integer
            ' An absent key, or text such as "12px", gives the default; "250" gives 250.
            If Integer.TryParse(GetValue(key, ""), result) Then Return result
            Return defaultValue
        End Function

        ''' <summary>
        ''' Stores the value and writes it into Designer.config, creating the file (and its
        ''' appSettings section) when it is missing. An unchanged value writes nothing.
        ''' </summary>
        Private Sub SetValue(ByVal key As String, ByVal value As String)
            ' Nothing is stored as "", so the check below compares text with text.
            If value Is Nothing Then value = ""
            Dim old As String = Nothing
            ' A value equal to the stored one returns without writing, but only while the file
            ' exists; a missing file is recreated even for an unchanged value.
            If _values.TryGetValue(key, old) AndAlso old = value AndAlso File.Exists(_filePath) Then Return
            ' The cache changes before the file is written, so getters see the new value even if
            ' writing then fails.
            _values(key) = value
            If Not File.Exists(_filePath) Then
                ' A new file gets an empty configuration/appSettings skeleton, so
                ' AppSettingsEditor has a section to add to.
                SharedUtils.WriteTextFile(_filePath, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<configuration><appSettings></appSettings></configuration>", False, True)
            End If
            Dim editor As New AppSettingsEditor(_filePath)
            ' An existing entry is updated in place, otherwise a new one is added; then the whole
            ' file is saved.
            Dim entry As AppSettingsItem = editor.Item(key)
            If entry Is Nothing Then
                editor.Add(key, value)
            Else
                entry.Value = value
            End If
            editor.Save()
        End Sub

#End Region

#Region "Conversions"

        ''' <summary>
        ''' The text a framework version is stored under in AppInfo.xml and Designer.config.
        ''' </summary>
        Friend Shared Function GetFrameworkString(ByVal version As WhichFrameworkVersion) As String
            ' Select Case compares values, so each alias (Net20, Fw20 and so on) takes the case of
            ' its number.
            Select Case version
                Case WhichFrameworkVersion.CurrentDesignerWindowsVersion
                    ' Resolves the designer's FrameworkVersion key, "2.0" when it is absent, and
                    ' writes it back in the stored form: "net35" reads as V3_5 and comes back as
                    ' "3.5". The recursion stops after one step because GetFrameworkFromString
                    ' never returns CurrentDesignerWindowsVersion.
                    Return GetFrameworkString(GetFrameworkFromString(Current.GetValue(ConfigurationKey.FrameworkVersion.ToString(), "2.0")))
                Case WhichFrameworkVersion.V1_0
                    Return "1.0"
                Case WhichFrameworkVersion.V1_1
                    Return "1.1"
                Case WhichFrameworkVersion.V2_0
                    Return "2.0"
                Case WhichFrameworkVersion.DotNetFW20Beta
                    Return "2.0 Beta"
                Case WhichFrameworkVersion.DotNetFW30
                    Return "3.0"
                Case WhichFrameworkVersion.V3_5
                    Return "3.5"
                Case WhichFrameworkVersion.Framework40
                    Return "4.0"
                Case Else
                    ' Unknown, and any number outside the enum, is written as "".
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Reads a framework version written by GetFrameworkString, or an enum member name
        ''' (DesignerOptions stores those). Anything else is Unknown.
        ''' </summary>
        Friend Shared Function GetFrameworkFromString(ByVal text As String) As WhichFrameworkVersion
            ' Nothing gives Unknown before Trim is called on it.
            If text Is Nothing Then Return WhichFrameworkVersion.Unknown
            text = text.Trim()
            ' The stored forms are tried first, ignoring case: " 3.5 " trims to "3.5" and gives
            ' V3_5, and "2.0 beta" gives DotNetFW20Beta.
            For Each version As WhichFrameworkVersion In New WhichFrameworkVersion() {WhichFrameworkVersion.V1_0, WhichFrameworkVersion.V1_1, WhichFrameworkVersion.V2_0, WhichFrameworkVersion.DotNetFW20Beta, WhichFrameworkVersion.DotNetFW30, WhichFrameworkVersion.V3_5, WhichFrameworkVersion.Framework40}
                If String.Equals(GetFrameworkString(version), text, StringComparison.OrdinalIgnoreCase) Then Return version
            Next
            Dim parsed As WhichFrameworkVersion
            ' Next comes a member name in any case, so "net35" gives V3_5. Numeric text is refused
            ' so that "3" does not parse as value 3 (V2_0). CurrentDesignerWindowsVersion is
            ' refused so a stored "CurrentDesignerWindowsVersion" cannot send GetFrameworkString
            ' round without end.
            If text <> "" AndAlso Not IsNumeric(text) AndAlso [Enum].TryParse(text, True, parsed) AndAlso parsed <> WhichFrameworkVersion.CurrentDesignerWindowsVersion Then Return parsed
            Return WhichFrameworkVersion.Unknown
        End Function

        Friend Shared Function GetCompilerString(ByVal compiler As WhichCompilerValue) As String
            ' CurrentUserValue resolves the designer's WhichCompiler key, "" when it is absent.
            ' GetCompilerFromString gives only DEVENV or Framework, so the recursion ends after
            ' one step. Every value other than DEVENV, the aliases of 0 included, is written as
            ' "Framework".
            Select Case compiler
                Case WhichCompilerValue.CurrentUserValue
                    Return GetCompilerString(GetCompilerFromString(Current.GetValue(ConfigurationKey.WhichCompiler.ToString(), "")))
                Case WhichCompilerValue.DEVENV
                    Return "DEVENV"
                Case Else
                    Return "Framework"
            End Select
        End Function

        Friend Shared Function GetCompilerFromString(ByVal text As String) As WhichCompilerValue
            ' Only "DEVENV" after trimming, in any case, gives DEVENV; Nothing, "" and "CSC" all
            ' give Framework.
            If text IsNot Nothing AndAlso text.Trim().Equals("DEVENV", StringComparison.OrdinalIgnoreCase) Then Return WhichCompilerValue.DEVENV
            Return WhichCompilerValue.Framework
        End Function

        Friend Shared Function GetCodeLanguageString(ByVal language As CodeLanguage) As String
            ' Writes the member name, for example "CSharp", which GetCodeLanguageFromString reads
            ' back.
            Return language.ToString()
        End Function

        ''' <summary>
        ''' "VB", "CSharp", "C#" or "CS" (any case); anything else is VB.
        ''' </summary>
        Friend Shared Function GetCodeLanguageFromString(ByVal text As String) As CodeLanguage
            ' Nothing becomes "" first, and upper-casing with the invariant culture lets " c# "
            ' and "csharp" match; "Java" or "" give VB.
            Select Case If(text, "").Trim().ToUpperInvariant()
                Case "CSHARP", "C#", "CS"
                    Return CodeLanguage.CSharp
                Case Else
                    Return CodeLanguage.VB
            End Select
        End Function

#End Region

#Region "Settings"

        Friend Property CodeLanguage() As CodeLanguage
            Get
                ' An absent key gives "VB", so a new Designer.config means VB.
                Return GetCodeLanguageFromString(GetValue("CodeLanguage", "VB"))
            End Get
            Set(ByVal value As CodeLanguage)
                SetValue("CodeLanguage", GetCodeLanguageString(value))
            End Set
        End Property

        ''' <summary>
        ''' The URL of the activation web service. Kept under the appSettings key
        ''' ActivationServerUrl.
        ''' </summary>
        Friend Property ActivateURL() As String
            Get
                ' There is no default URL: an absent key gives "".
                Return GetValue(ActivationServerUrlKey, "")
            End Get
            Set(ByVal value As String)
                SetValue(ActivationServerUrlKey, value)
            End Set
        End Property

        ''' <summary>
        ''' The folder new applications are created in; until one is set, the user's documents
        ''' folder.
        ''' </summary>
        Friend Property Defaultdirectory() As String
            Get
                Dim folder As String = GetValue("Defaultdirectory", "")
                ' An absent key and a stored "" both mean the documents folder, which is computed
                ' on each read and not written back.
                If folder = "" Then folder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                Return folder
            End Get
            Set(ByVal value As String)
                SetValue("Defaultdirectory", value)
            End Set
        End Property

        Friend Property LastOpenApplication() As String
            Get
                ' The text is returned as stored; the getter does not check that the path still
                ' exists.
                Return GetValue("LastOpenApplication", "")
            End Get
            Set(ByVal value As String)
                SetValue("LastOpenApplication", value)
            End Set
        End Property

        Friend Property LayoutFileLocation() As String
            Get
                Return GetValue("LayoutFileLocation", "")
            End Get
            Set(ByVal value As String)
                SetValue("LayoutFileLocation", value)
            End Set
        End Property

        ''' <summary>Codes of the standard pages to build: ET, VT, AR, ER, VR.</summary>
        Friend Property StdPages() As String
            Get
                ' Comma-separated page codes. The setter stores whatever text it is given, without
                ' checking the codes.
                Return GetValue("StdPages", "ET,VT,AR,ER,VR")
            End Get
            Set(ByVal value As String)
                SetValue("StdPages", value)
            End Set
        End Property

        Friend Property Theme() As String
            Get
                Return GetValue("Theme", "")
            End Get
            Set(ByVal value As String)
                SetValue("Theme", value)
            End Set
        End Property

        Friend Property DocumentationLevel() As String
            Get
                Return GetValue("DocumentationLevel", "")
            End Get
            Set(ByVal value As String)
                SetValue("DocumentationLevel", value)
            End Set
        End Property

        Friend Property TraceGenerations() As String
            Get
                ' Kept as text and "0" until set; the getter does not check the text.
                Return GetValue("TraceGenerations", "0")
            End Get
            Set(ByVal value As String)
                SetValue("TraceGenerations", value)
            End Set
        End Property

        ' Window placement, kept as text; "" means not yet saved.
        Friend Property WindowLocationX() As String
            Get
                Return GetValue("WindowLocationX", "")
            End Get
            Set(ByVal value As String)
                SetValue("WindowLocationX", value)
            End Set
        End Property

        Friend Property WindowLocationY() As String
            Get
                Return GetValue("WindowLocationY", "")
            End Get
            Set(ByVal value As String)
                SetValue("WindowLocationY", value)
            End Set
        End Property

        Friend Property WindowWidth() As String
            Get
                Return GetValue("WindowWidth", "")
            End Get
            Set(ByVal value As String)
                SetValue("WindowWidth", value)
            End Set
        End Property

        Friend Property WindowHeight() As String
            Get
                Return GetValue("WindowHeight", "")
            End Get
            Set(ByVal value As String)
                SetValue("WindowHeight", value)
            End Set
        End Property

        ''' <summary>
        ''' Stored as the number's text; reads 0 when absent or not a whole number.
        ''' </summary>
        Friend Property SplitterDistance1() As Integer
            Get
                Return GetInteger("SplitterDistance1", 0)
            End Get
            Set(ByVal value As Integer)
                SetValue("SplitterDistance1", value.ToString())
            End Set
        End Property

        Friend Property SplitterDistance2() As Integer
            Get
                Return GetInteger("SplitterDistance2", 0)
            End Get
            Set(ByVal value As Integer)
                SetValue("SplitterDistance2", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' Reads 100 when absent or not a whole number.
        ''' </summary>
        Friend Property PopupThreshold() As Integer
            Get
                Return GetInteger("PopupThreshold", 100)
            End Get
            Set(ByVal value As Integer)
                SetValue("PopupThreshold", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' Reads 50 when absent or unparsable.
        ''' </summary>
        Friend Property FieldMaxLength() As Integer
            Get
                Return GetInteger("FieldMaxLength", 50)
            End Get
            Set(ByVal value As Integer)
                SetValue("FieldMaxLength", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' Reads 100 when absent or unparsable.
        ''' </summary>
        Friend Property ImagePercentSize() As Integer
            Get
                Return GetInteger("ImagePercentSize", 100)
            End Get
            Set(ByVal value As Integer)
                SetValue("ImagePercentSize", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' Flag and SetFlag pair GetBoolean with Boolean.ToString(), so the written "True" or
        ''' "False" reads back the same.
        ''' </summary>
        Private Function Flag(ByVal key As String, ByVal defaultValue As Boolean) As Boolean
            Return GetBoolean(key, defaultValue)
        End Function

        Private Sub SetFlag(ByVal key As String, ByVal value As Boolean)
            SetValue(key, value.ToString())
        End Sub

        ''' <summary>
        ''' All the View flags below read True until set.
        ''' </summary>
        Friend Property ViewAppExplorer() As Boolean
            Get
                Return Flag("ViewAppExplorer", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("ViewAppExplorer", value)
            End Set
        End Property

        Friend Property ViewSeeAlso() As Boolean
            Get
                Return Flag("ViewSeeAlso", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("ViewSeeAlso", value)
            End Set
        End Property

        Friend Property ViewToolbox() As Boolean
            Get
                Return Flag("ViewToolbox", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("ViewToolbox", value)
            End Set
        End Property

        Friend Property ViewConfigurator() As Boolean
            Get
                Return Flag("ViewConfigurator", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("ViewConfigurator", value)
            End Set
        End Property

        Friend Property ViewLivePreview() As Boolean
            Get
                Return Flag("ViewLivePreview", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("ViewLivePreview", value)
            End Set
        End Property

        Friend Property ViewHTMLTab() As Boolean
            Get
                Return Flag("ViewHTMLTab", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("ViewHTMLTab", value)
            End Set
        End Property

        Friend Property ViewBuildDialog() As Boolean
            Get
                Return Flag("ViewBuildDialog", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("ViewBuildDialog", value)
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False, unlike the View flags above.
        ''' </summary>
        Friend Property ShowLineNumbers() As Boolean
            Get
                Return Flag("ShowLineNumbers", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("ShowLineNumbers", value)
            End Set
        End Property

        ''' <summary>
        ''' False by default, so IsDefaultSite and UseAspnet in DesignerMode return False and
        ''' GetServerPortNumber gives the development server's port rather than "80".
        ''' </summary>
        Friend Property RunUsingIIS() As Boolean
            Get
                Return Flag("RunUsingIIS", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("RunUsingIIS", value)
            End Set
        End Property

        ''' <summary>
        ''' GenerateOnRun, GenerateOnCreate and RunAfterBuild default to True.
        ''' </summary>
        Friend Property GenerateOnRun() As Boolean
            Get
                Return Flag("GenerateOnRun", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("GenerateOnRun", value)
            End Set
        End Property

        Friend Property GenerateOnCreate() As Boolean
            Get
                Return Flag("GenerateOnCreate", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("GenerateOnCreate", value)
            End Set
        End Property

        Friend Property RunAfterBuild() As Boolean
            Get
                Return Flag("RunAfterBuild", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("RunAfterBuild", value)
            End Set
        End Property

        Friend Property UsePreCompilation() As Boolean
            Get
                Return Flag("UsePreCompilation", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("UsePreCompilation", value)
            End Set
        End Property

        Friend Property OverrideReadOnly() As Boolean
            Get
                Return Flag("OverrideReadOnly", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("OverrideReadOnly", value)
            End Set
        End Property

        ''' <summary>
        ''' False until set, so an absent key reads as not yet checked.
        ''' </summary>
        Friend Property AspnetRegistrationChecked() As Boolean
            Get
                Return Flag("AspnetRegistrationChecked", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("AspnetRegistrationChecked", value)
            End Set
        End Property

        ''' <summary>
        ''' Sortable through GenerateIncrementDecrementButtons are the fallbacks
        ''' DesignerApplicationSettings uses when the open application has no option of its own.
        ''' Categorizable and GenerateIncrementDecrementButtons default to False, the others to
        ''' True.
        ''' </summary>
        Friend Property Sortable() As Boolean
            Get
                Return Flag("Sortable", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("Sortable", value)
            End Set
        End Property

        Friend Property Searchable() As Boolean
            Get
                Return Flag("Searchable", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("Searchable", value)
            End Set
        End Property

        Friend Property Filterable() As Boolean
            Get
                Return Flag("Filterable", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("Filterable", value)
            End Set
        End Property

        Friend Property Categorizable() As Boolean
            Get
                Return Flag("Categorizable", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("Categorizable", value)
            End Set
        End Property

        Friend Property DefaultSearchAndOneToMany() As Boolean
            Get
                Return Flag("DefaultSearchAndOneToMany", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("DefaultSearchAndOneToMany", value)
            End Set
        End Property

        Friend Property GenerateDateSelector() As Boolean
            Get
                Return Flag("GenerateDateSelector", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("GenerateDateSelector", value)
            End Set
        End Property

        Friend Property GenerateLargeListSelector() As Boolean
            Get
                Return Flag("GenerateLargeListSelector", True)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("GenerateLargeListSelector", value)
            End Set
        End Property

        Friend Property GenerateIncrementDecrementButtons() As Boolean
            Get
                Return Flag("GenerateIncrementDecrementButtons", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("GenerateIncrementDecrementButtons", value)
            End Set
        End Property

        Friend Property SmoothPanelUpdate() As Boolean
            Get
                Return Flag("SmoothPanelUpdate", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("SmoothPanelUpdate", value)
            End Set
        End Property

        ''' <summary>
        ''' Both popup flags are False until set; PopupThreshold, above, is kept under its own key.
        ''' </summary>
        Friend Property EnablePopupForStringFields() As Boolean
            Get
                Return Flag("EnablePopupForStringFields", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("EnablePopupForStringFields", value)
            End Set
        End Property

        Friend Property EnablePopupForImageFields() As Boolean
            Get
                Return Flag("EnablePopupForImageFields", False)
            End Get
            Set(ByVal value As Boolean)
                SetFlag("EnablePopupForImageFields", value)
            End Set
        End Property

#End Region

    End Class

End Namespace
