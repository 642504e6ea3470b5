Imports System.Management

Namespace Designer

    ''' <summary>
    ''' The generation settings of the open application. They are options of its AppInfo.xml
    ''' (written at once when an application is open); an option not set there falls back to the
    ''' designer's default in Designer.config. RegenerateAll lasts only for the session.
    ''' </summary>
    Friend Class DesignerApplicationSettings

        ''' <summary>
        ''' The one shared instance, made on the first read of Current and replaced by ReInitialize.
        ''' Its only state of its own is _regenerateAll. Every other property reads and writes
        ''' AppInfoSettings.Current each time, so replacing the instance resets nothing else.
        ''' </summary>
        Private Shared _current As DesignerApplicationSettings
        Private _regenerateAll As Boolean

        ''' <summary>
        ''' Made on first read, so callers never get Nothing; after ReInitialize the next read
        ''' returns the fresh instance.
        ''' </summary>
        Friend Shared ReadOnly Property Current() As DesignerApplicationSettings
            Get
                If _current Is Nothing Then _current = New DesignerApplicationSettings()
                Return _current
            End Get
        End Property

        ''' <summary>
        ''' Starts the session values afresh (RegenerateAll is cleared).
        ''' </summary>
        Friend Shared Sub ReInitialize()
            ' Stored options are untouched because they live in AppInfoSettings, not in this
            ' object, so only RegenerateAll goes back to False.
            _current = New DesignerApplicationSettings()
        End Sub

        ''' <summary>
        ''' The default applies when the open application has no such option. The getters below pass
        ''' the matching DesignerSettings value as that default, which is how the designer-wide
        ''' setting shows through.
        ''' </summary>
        Private Function GetText(ByVal name As String, ByVal defaultValue As String) As String
            Return AppInfoSettings.Current.GetOptionString(name, Nothing, defaultValue)
        End Function

        ''' <summary>
        ''' The same fallback for booleans; how option text is read as a Boolean is up to
        ''' AppInfoSettings.GetOptionBoolean.
        ''' </summary>
        Private Function GetFlag(ByVal name As String, ByVal defaultValue As Boolean) As Boolean
            Return AppInfoSettings.Current.GetOptionBoolean(name, Nothing, defaultValue)
        End Function

        ''' <summary>
        ''' Every setter, the boolean and date ones included, writes text through here. The option
        ''' is always set on AppInfoSettings.Current, but SaveAppSettings runs only when an
        ''' application directory is known, so with none open this call writes no file.
        ''' </summary>
        Private Sub SetText(ByVal name As String, ByVal value As String)
            Dim settings As AppInfoSettings = AppInfoSettings.Current
            settings.SetOptionValue(name, value, Nothing)
            If SharedUtils.GetApplicationDirectory() <> "" Then settings.SaveAppSettings()
        End Sub

        ''' <summary>
        ''' Kept in this object only and never passed to AppInfoSettings, so it lasts until
        ''' ReInitialize or the end of the session.
        ''' </summary>
        Friend Property RegenerateAll() As Boolean
            Get
                Return _regenerateAll
            End Get
            Set(ByVal value As Boolean)
                _regenerateAll = value
            End Set
        End Property

        ''' <summary>
        ''' Stored under the enum member name, for example "CSharp". Without an application option,
        ''' the default is the designer's language turned into text and read back: Designer.config
        ''' CodeLanguage "CSharp" gives "CSharp", which GetCodeLanguageFromString reads as CSharp.
        ''' </summary>
        Friend Property CodeLanguage() As CodeLanguage
            Get
                Return DesignerSettings.GetCodeLanguageFromString(GetText("CodeLanguage", DesignerSettings.GetCodeLanguageString(DesignerSettings.Current.CodeLanguage)))
            End Get
            Set(ByVal value As CodeLanguage)
                SetText("CodeLanguage", DesignerSettings.GetCodeLanguageString(value))
            End Set
        End Property

        ''' <summary>
        ''' The default resolves the designer's own FrameworkVersion key. With neither file setting
        ''' it, GetFrameworkString(CurrentDesignerWindowsVersion) falls back to "2.0", which reads
        ''' back as V2_0. Text that matches no version reads as Unknown.
        ''' </summary>
        Friend Property FrameworkVersion() As DesignerSettings.WhichFrameworkVersion
            Get
                Return DesignerSettings.GetFrameworkFromString(GetText("FrameworkVersion", DesignerSettings.GetFrameworkString(DesignerSettings.WhichFrameworkVersion.CurrentDesignerWindowsVersion)))
            End Get
            Set(ByVal value As DesignerSettings.WhichFrameworkVersion)
                SetText("FrameworkVersion", DesignerSettings.GetFrameworkString(value))
            End Set
        End Property

        ''' <summary>
        ''' Without an application option, the default comes from Designer.config's WhichCompiler
        ''' key, and a missing key gives "" and so Framework. Any stored text other than DEVENV
        ''' reads as Framework.
        ''' </summary>
        Friend Property CompilerValue() As DesignerSettings.WhichCompilerValue
            Get
                Return DesignerSettings.GetCompilerFromString(GetText("CompilerValue", DesignerSettings.GetCompilerString(DesignerSettings.WhichCompilerValue.CurrentUserValue)))
            End Get
            Set(ByVal value As DesignerSettings.WhichCompilerValue)
                SetText("CompilerValue", DesignerSettings.GetCompilerString(value))
            End Set
        End Property

        ''' <summary>
        ''' An application without its own Theme option uses the designer's Theme, which is "" until
        ''' set.
        ''' </summary>
        Friend Property Theme() As String
            Get
                Return GetText("Theme", DesignerSettings.Current.Theme)
            End Get
            Set(ByVal value As String)
                SetText("Theme", value)
            End Set
        End Property

        ''' <summary>
        ''' Falls back to the designer's StdPages, whose own default is "ET,VT,AR,ER,VR".
        ''' </summary>
        Friend Property StdPages() As String
            Get
                Return GetText("StdPages", DesignerSettings.Current.StdPages)
            End Get
            Set(ByVal value As String)
                SetText("StdPages", value)
            End Set
        End Property

        ''' <summary>
        ''' Falls back to the designer's LayoutFileLocation, which is "" until set.
        ''' </summary>
        Friend Property LayoutFileLocation() As String
            Get
                Return GetText("LayoutFileLocation", DesignerSettings.Current.LayoutFileLocation)
            End Get
            Set(ByVal value As String)
                SetText("LayoutFileLocation", value)
            End Set
        End Property

        ''' <summary>
        ''' There is no designer-wide fallback here, so an application without the option gets "".
        ''' </summary>
        Friend Property RolesTable() As String
            Get
                Return GetText("RolesTable", "")
            End Get
            Set(ByVal value As String)
                SetText("RolesTable", value)
            End Set
        End Property

        ''' <summary>Files older than this are regenerated.</summary>
        Friend Property RegenerateFilesOlderThan() As DateTime
            Get
                ' The default is DateTime.MinValue, a date no file time precedes, so without the
                ' option no file counts as older. The setter writes DateTime.ToString() text;
                ' reading it back is left to GetOptionDate.
                Return AppInfoSettings.Current.GetOptionDate("RegenerateFilesOlderThan", Nothing, DateTime.MinValue)
            End Get
            Set(ByVal value As DateTime)
                SetText("RegenerateFilesOlderThan", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' Defaults to False with no designer-wide setting behind it, unlike the flags below.
        ''' </summary>
        Friend Property GenerateStoredProcedures() As Boolean
            Get
                Return GetFlag("GenerateStoredProcedures", False)
            End Get
            Set(ByVal value As Boolean)
                SetText("GenerateStoredProcedures", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' This flag and those below fall back to the DesignerSettings property of the same name.
        ''' They are written as "True" or "False" by Boolean.ToString().
        ''' </summary>
        Friend Property Sortable() As Boolean
            Get
                Return GetFlag("Sortable", DesignerSettings.Current.Sortable)
            End Get
            Set(ByVal value As Boolean)
                SetText("Sortable", value.ToString())
            End Set
        End Property

        Friend Property Searchable() As Boolean
            Get
                Return GetFlag("Searchable", DesignerSettings.Current.Searchable)
            End Get
            Set(ByVal value As Boolean)
                SetText("Searchable", value.ToString())
            End Set
        End Property

        Friend Property Filterable() As Boolean
            Get
                Return GetFlag("Filterable", DesignerSettings.Current.Filterable)
            End Get
            Set(ByVal value As Boolean)
                SetText("Filterable", value.ToString())
            End Set
        End Property

        Friend Property Categorizable() As Boolean
            Get
                Return GetFlag("Categorizable", DesignerSettings.Current.Categorizable)
            End Get
            Set(ByVal value As Boolean)
                SetText("Categorizable", value.ToString())
            End Set
        End Property

        Friend Property DefaultSearchAndOneToMany() As Boolean
            Get
                Return GetFlag("DefaultSearchAndOneToMany", DesignerSettings.Current.DefaultSearchAndOneToMany)
            End Get
            Set(ByVal value As Boolean)
                SetText("DefaultSearchAndOneToMany", value.ToString())
            End Set
        End Property

        Friend Property GenerateDateSelector() As Boolean
            Get
                Return GetFlag("GenerateDateSelector", DesignerSettings.Current.GenerateDateSelector)
            End Get
            Set(ByVal value As Boolean)
                SetText("GenerateDateSelector", value.ToString())
            End Set
        End Property

        Friend Property GenerateLargeListSelector() As Boolean
            Get
                Return GetFlag("GenerateLargeListSelector", DesignerSettings.Current.GenerateLargeListSelector)
            End Get
            Set(ByVal value As Boolean)
                SetText("GenerateLargeListSelector", value.ToString())
            End Set
        End Property

        ''' <summary>
        ''' The designer default of this flag is False, so it reads False unless Designer.config or
        ''' AppInfo.xml sets it.
        ''' </summary>
        Friend Property GenerateIncrementDecrementButtons() As Boolean
            Get
                Return GetFlag("GenerateIncrementDecrementButtons", DesignerSettings.Current.GenerateIncrementDecrementButtons)
            End Get
            Set(ByVal value As Boolean)
                SetText("GenerateIncrementDecrementButtons", value.ToString())
            End Set
        End Property

    End Class

End Namespace
