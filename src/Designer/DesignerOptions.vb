' Holds the designer's option values in one shared instance and saves most of them to a config
' file's appSettings section as they are assigned. Each saved property keeps its value in a
' backing field, and its setter calls SetAppSetting, which saves the file at once. So every
' assignment is a disk write, and it throws if the file cannot be created or saved. Enabled,
' SkipDatabaseValidation, IsLoaded and ValidateOnLoad skip SetAppSetting and live only in memory.
' The shared constructor calls InitializeAppSettings before any shared member is first used. The
' GetAppSetting overloads read values back, with fallbacks for missing or unparseable entries.
Option Strict On
Option Explicit On 

Imports System.Management
Imports System.IO
Imports System.Globalization

Namespace Designer
	''' <summary>
	''' Designer settings that are stored in the appSettings section of a .config file.
	''' </summary>
	''' <remarks></remarks>
	Partial Friend Class DesignerOptions

		''' <summary>
		''' Does nothing; the defaults come from the field initializers below.
		''' </summary>
		Public Sub New()
		End Sub

        ''' <summary>
        ''' Created lazily by SetAppSetting once the settings file exists. The GetAppSetting
        ''' overloads read through it, so it must be assigned before they are called.
        ''' </summary>
        Friend Shared SettingsEditor As GalvaVik.Designer.AppSettingsEditor
        ''' <summary>
        ''' The config file that SetAppSetting writes. If it is missing, it is created with an empty
        ''' appSettings section.
        ''' </summary>
        Friend Shared SettingsFilePath As String

        ''' <summary>
        ''' In VB, shared field initializers run at the start of the shared constructor, so this
        ''' instance exists before InitializeAppSettings executes.
        ''' </summary>
        Friend Shared SharedInstance As DesignerOptions = New DesignerOptions

        Shared Sub New()
            InitializeAppSettings()
        End Sub

        ''' <summary>
        ''' Always returns the same instance, so every caller reads and writes one shared set of
        ''' options.
        ''' </summary>
        Friend Shared ReadOnly Property Current() As DesignerOptions
            Get
                Return SharedInstance
            End Get
		End Property

		' General settings
		Friend EnabledValue As Boolean
		Friend Property Enabled() As Boolean
			Get
				If (IsNothing(EnabledValue)) Then
					EnabledValue = False
				End If
				Return EnabledValue
			End Get
            Set(ByVal value As Boolean)
                EnabledValue = value
            End Set
		End Property

        ''' <summary>
        ''' Besides saving the value, the setter copies it into DesignerSettings.Current, so both
        ''' hold the same language after a change here.
        ''' </summary>
        Friend Property Language() As System.Management.CodeLanguage
            Get
                Return Me.LanguageValue
            End Get
            Set(ByVal value As System.Management.CodeLanguage)
                Me.LanguageValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.CodeLanguage, value.ToString())
                DesignerSettings.Current.CodeLanguage = value
            End Set
        End Property
        ''' <summary>
        ''' VB is the language until another value is assigned.
        ''' </summary>
        Friend LanguageValue As System.Management.CodeLanguage = System.Management.CodeLanguage.VB


        Friend Property GenerateSampleCode() As Boolean
			Get
                Return Me.GenerateSampleCodeValue
			End Get
            Set(ByVal value As Boolean)
                Me.GenerateSampleCodeValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.EnsurePreviousVersionsOfColumnsThatAreBeingOverride, value.ToString())
            End Set
        End Property
        Friend GenerateSampleCodeValue As Boolean = True


        Friend Property IncludeComments() As Boolean
			Get
                Return Me.IncludeCommentsValue
			End Get
            Set(ByVal value As Boolean)
                Me.IncludeCommentsValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.RenderThemeInViewMode, value.ToString())
            End Set
        End Property
        Friend IncludeCommentsValue As Boolean = True


        ''' <summary>
        ''' Held only in memory; this setter does not write the option to the settings file.
        ''' </summary>
        Friend Property SkipDatabaseValidation() As Boolean
			Get
                Return Me.SkipDatabaseValidationValue
			End Get
            Set(ByVal value As Boolean)
                Me.SkipDatabaseValidationValue = value
            End Set
        End Property
        Friend SkipDatabaseValidationValue As Boolean = False


        Friend Property UseTransactions() As Boolean
			Get
                Return Me.UseTransactionsValue
			End Get
            Set(ByVal value As Boolean)
                Me.UseTransactionsValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.MarkLinkColumnsAsReadOnly, value.ToString())
            End Set
        End Property
        Friend UseTransactionsValue As Boolean = True


        Friend Property GenerateViews() As Boolean
			Get
                Return Me.GenerateViewsValue
			End Get
            Set(ByVal value As Boolean)
                Me.GenerateViewsValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.AllowsEditingInGrid, value.ToString())
            End Set
        End Property
        Friend GenerateViewsValue As Boolean = True


        Friend Property UseAsyncAccess() As Boolean
			Get
                Return Me.UseAsyncAccessValue
			End Get
            Set(ByVal value As Boolean)
                Me.UseAsyncAccessValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.AddSummaryRowToGrids, value.ToString())
            End Set
        End Property
        Friend UseAsyncAccessValue As Boolean = True


        Friend Property RetryCount() As Integer
            Get
                Return Me.RetryCountValue
            End Get
            Set(ByVal value As Integer)
                Me.RetryCountValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.NumberOfMostRecentProjectsToRemember, value.ToString())
            End Set
        End Property
        Friend RetryCountValue As Integer = 0

        Friend Property DatabaseName() As String
            Get
                Return Me.DatabaseNameValue
            End Get
            Set(ByVal value As String)
                Me.DatabaseNameValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.ListOfMostRecentProjectsToRemember, value)
            End Set
        End Property
        Friend DatabaseNameValue As String

        Friend Property ServerName() As String
            Get
                Return Me.ServerNameValue
            End Get
            Set(ByVal value As String)
                Me.ServerNameValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.LocationOfBRToGalvaVikHelperDll, value)
            End Set
        End Property
        Friend ServerNameValue As String

        ''' <summary>
        ''' The getter turns an unset value into an empty string, so callers never see Nothing.
        ''' </summary>
        Friend Property TableName() As String
            Get
                If (IsNothing(TableNameValue)) Then
                    TableNameValue = ""
                End If
                Return TableNameValue
            End Get
            Set(ByVal value As String)
                ' The "<Table Name>" placeholder is treated as no table and saved as an empty
                ' string.
                If value = "<Table Name>" Then value = ""
                TableNameValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.DefaultPrimaryKeyName, value)
            End Set
        End Property
        Friend TableNameValue As String

        Friend ReadOnly Property HasChanges() As Boolean
            Get
                Return HasChangesValue
            End Get
        End Property
        Friend HasChangesValue As Boolean = False

        ''' <summary>
        ''' Assigning the value already held returns early, so repeating the same moment causes no
        ''' file write.
        ''' </summary>
        Friend Property LastGenerated() As DateTime
            Get
                Return Me.LastGeneratedValue
            End Get
            Set(ByVal value As DateTime)
                If DateTime.Compare(Me.LastGeneratedValue, value) = 0 Then
                    Return
                Else
                    Me.LastGeneratedValue = value
                    ' Goes through the DateTime overload, which stores the value in the "u" format
                    ' with invariant culture. The DateTime GetAppSetting overload reads that
                    ' format back with ParseExact.
                    SetAppSetting(DesignerSettings.ConfigurationKey.RegenerateFilesOlderThan, value)
                End If
            End Set
        End Property
        Friend LastGeneratedValue As DateTime = DateTime.MinValue

        Friend Property IsLoaded() As Boolean
            Get
                Return IsLoadedValue
            End Get
            Set(ByVal value As Boolean)
                IsLoadedValue = value
            End Set
        End Property
        Friend IsLoadedValue As Boolean = False

        Friend Property ValidateOnLoad() As Boolean
            Get
                Return ValidateOnLoadValue
            End Get
            Set(ByVal value As Boolean)
                ValidateOnLoadValue = value
            End Set
        End Property
        Friend ValidateOnLoadValue As Boolean = True

        ''' <summary>
        ''' OutputNamespace, OutputDirectory and ApplicationName follow the same pattern: Nothing
        ''' reads back as an empty string, and the setter saves the value as given.
        ''' </summary>
        Friend Property OutputNamespace() As String
			Get
				If (IsNothing(OutputNamespaceValue)) Then
					OutputNamespaceValue = ""
				End If
				Return OutputNamespaceValue
			End Get
            Set(ByVal value As String)
                OutputNamespaceValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.OutputNamespace, value)
            End Set
        End Property
        Friend OutputNamespaceValue As String

        Friend Property OutputDirectory() As String
			Get
				If (IsNothing(OutputDirectoryValue)) Then
					OutputDirectoryValue = ""
				End If
				Return OutputDirectoryValue
			End Get
            Set(ByVal value As String)
                OutputDirectoryValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.OutputDirectory, value)
            End Set
        End Property
        Friend OutputDirectoryValue As String

        Friend Property ApplicationName() As String
			Get
				If (IsNothing(ApplicationNameValue)) Then
					ApplicationNameValue = ""
				End If
				Return ApplicationNameValue
			End Get
            Set(ByVal value As String)
                ApplicationNameValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.ApplicationName, value)
            End Set
        End Property
        Friend ApplicationNameValue As String

        Friend Property DatabaseType() As DesignerSettings.WhichDatabaseTypeValue
            Get
                Return Me.DatabaseTypeValue
            End Get
            Set(ByVal value As DesignerSettings.WhichDatabaseTypeValue)
                Me.DatabaseTypeValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.WhichDatabaseType, value.ToString())
            End Set
        End Property
        ''' <summary>
        ''' Assigning Nothing to an enum field gives its zero value.
        ''' </summary>
        Friend DatabaseTypeValue As DesignerSettings.WhichDatabaseTypeValue = Nothing

        Friend Property ConnectionName() As String
            Get
                Return Me.ConnectionNameValue
            End Get
            Set(ByVal value As String)
                Me.ConnectionNameValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.NamespaceGroupForSubNamespace, value)
            End Set
        End Property
        Friend ConnectionNameValue As String = ""

        Friend Property FrameworkVersion() As DesignerSettings.WhichFrameworkVersion
            Get
                Return Me.FrameworkVersionValue
            End Get
            Set(ByVal value As DesignerSettings.WhichFrameworkVersion)
                Me.FrameworkVersionValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.FrameworkVersion, value.ToString())
            End Set
        End Property
        Friend FrameworkVersionValue As DesignerSettings.WhichFrameworkVersion = DesignerSettings.WhichFrameworkVersion.Framework20

        Friend Property CompilerType() As DesignerSettings.WhichCompilerValue
            Get
                Return Me.CompilerTypeValue
            End Get
            Set(ByVal value As DesignerSettings.WhichCompilerValue)
                Me.CompilerTypeValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.WhichCompiler, value.ToString())
            End Set
        End Property
        Friend CompilerTypeValue As DesignerSettings.WhichCompilerValue = DesignerSettings.WhichCompilerValue.CSC

        Friend Property EmitDebugInfo() As Boolean
			Get
                Return Me.EmitDebugInfoValue
			End Get
            Set(ByVal value As Boolean)
                Me.EmitDebugInfoValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.MarkFieldsOnAspxAsRequired, value.ToString())
            End Set
        End Property
        Friend EmitDebugInfoValue As Boolean = True


        Friend Property OverwriteFiles() As Boolean
			Get
                Return Me.OverwriteFilesValue
			End Get
            Set(ByVal value As Boolean)
                Me.OverwriteFilesValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.IncludePkeyFieldsInSearchForeignKeySelectionList, value.ToString())
            End Set
        End Property
        Friend OverwriteFilesValue As Boolean = False

        ''' <summary>
        ''' Reads and writes RootNamespaceValue, and saves under the RootNamespace key.
        ''' </summary>
        Friend Property CodeLanguageProvider() As String
            Get
                Return Me.RootNamespaceValue
            End Get
            Set(ByVal value As String)
                Me.RootNamespaceValue = value
                SetAppSetting(DesignerSettings.ConfigurationKey.RootNamespace, value)
            End Set
        End Property
        Friend RootNamespaceValue As String = ""

#Region "Private methods"

        ''' <summary>
        ''' Looks the key up by the enum member's name. It returns the stored text, or Nothing when
        ''' the key is absent.
        ''' </summary>
        Private Shared Function GetAppSetting(ByVal title As DesignerSettings.ConfigurationKey) As String
            Return GetAppSetting(title.ToString())
        End Function

        Private Shared Function GetAppSetting(ByVal title As String) As String
            Dim itm As AppSettingsItem = SettingsEditor.Item(title)

            If Not IsNothing(itm) Then
                Return itm.Value
            Else
                Return Nothing
            End If
        End Function

        Private Shared Function GetAppSetting(ByVal title As DesignerSettings.ConfigurationKey, ByVal value As Boolean) As Boolean
            Return GetAppSetting(title.ToString(), value)
        End Function

        ''' <summary>
        ''' Returns the stored Boolean when the key is present and parseable. Boolean.Parse accepts
        ''' the "True"/"False" text that Boolean.ToString writes, ignoring case. A missing key or a
        ''' parse failure returns the supplied default.
        ''' </summary>
        Private Shared Function GetAppSetting(ByVal title As String, ByVal value As Boolean) As Boolean
            Dim itm As AppSettingsItem = SettingsEditor.Item(title)

            If Not IsNothing(itm) Then
                Try
                    Return Boolean.Parse(itm.Value)
                Catch
                    Return value
                End Try
            Else
                Return value
            End If
        End Function

        ''' <summary>
        ''' Expects the "u" format written by the DateTime SetAppSetting overload. Any other text,
        ''' or a missing key, yields the supplied default.
        ''' </summary>
        Private Shared Function GetAppSetting(ByVal title As String, ByVal value As DateTime) As DateTime
            Dim itm As AppSettingsItem = SettingsEditor.Item(title)

            If Not IsNothing(itm) Then
                Try
                    Return DateTime.ParseExact(itm.Value, "u", System.Globalization.CultureInfo.InvariantCulture, DateTimeStyles.None)
                Catch
                    Return value
                End Try
            Else
                Return value
            End If
        End Function

        ''' <summary>
        ''' Saves one key: it creates a minimal config file if none exists, creates the editor on
        ''' first use, replaces any existing entry, then saves. If creating or saving fails, it
        ''' throws a new exception that names the file and carries the original as the inner
        ''' exception.
        ''' </summary>
        Private Shared Sub SetAppSetting(ByVal title As DesignerSettings.ConfigurationKey, ByVal value As String)
            Dim item As AppSettingsItem
            If Not File.Exists(SettingsFilePath) Then
                Try
                    SharedUtils.WriteTextFile(SettingsFilePath, "<?xml version=""1.0"" encoding=""utf-8""?><configuration><appSettings></appSettings></configuration>", False, True)
                Catch ex As Exception
                    Throw New Exception("Unable to update application setting.  Could not create file: " & SettingsFilePath, ex)
                End Try
            End If
            If (File.Exists(SettingsFilePath) AndAlso IsNothing(SettingsEditor)) Then
                SettingsEditor = New AppSettingsEditor(SettingsFilePath)
            End If
            item = SettingsEditor.Item(title.ToString())
            ' Removing before adding keeps exactly one entry per key instead of appending
            ' duplicates.
            If Not IsNothing(item) Then
                SettingsEditor.Remove(item)
            End If
            SettingsEditor.Add(title.ToString(), value)
            Try
                ' Because it saves on every call, each property assignment reaches the disk right
                ' away.
                SettingsEditor.Save()
            Catch ex As Exception
                Throw New Exception("Unable to update application setting. Ensure that the following file is writeable " & SettingsFilePath, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Formats the value, then hands it to the String overload. The "u" format stops at whole
        ''' seconds, so fractions of a second are not stored.
        ''' </summary>
        Private Shared Sub SetAppSetting(ByVal title As DesignerSettings.ConfigurationKey, ByVal value As DateTime)
            SetAppSetting(title, value.ToString("u", System.Globalization.CultureInfo.InvariantCulture))
        End Sub

        ''' <summary>
        ''' Boolean text is "True" or "False", which matches what the Boolean GetAppSetting overload
        ''' parses.
        ''' </summary>
        Private Shared Sub SetAppSetting(ByVal title As DesignerSettings.ConfigurationKey, ByVal value As Boolean)
            SetAppSetting(title, value.ToString())
        End Sub

#End Region
    End Class
End Namespace
