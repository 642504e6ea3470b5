Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml

Namespace Designer

    ''' <summary>
    ''' Paths of the designer's install and of the open application, the designer's version, and
    ''' plain file reading and writing.
    ''' Install layout: the code path is the folder of the program; under it Designer\ holds the
    ''' designer's own files (Designer.config, Xml\, CodeGenerator\, DesignerUI\, Help\, ...),
    ''' Designer\Design Themes\ the page styles, and the other folders (ProjectTemplates,
    ''' ApplicationThemes, Code Customizations, ...) sit beside Designer\.
    ''' </summary>
    Friend Class SharedUtils

        Friend Shared ReadOnly PATHSEPR As String = Path.DirectorySeparatorChar.ToString()

        Friend Const DesignerFolder As String = "Designer"
        Friend Const DesignThemesFolder As String = "Design Themes"

        ''' <summary>Set by EditionManager: the themes of the edition (upper-case name -> flags).</summary>
        Friend Shared HashData As Hashtable
        ''' <summary>Set by EditionManager: the enabled features (upper-case name -> name).</summary>
        Friend Shared HashData2 As Hashtable

        ''' <summary>
        ''' Joins the parts with the separator of this system. A part may itself hold several
        ''' folders written with \ or /; empty parts are skipped, and the result never ends in a
        ''' separator.
        ''' </summary>
        Friend Shared Function JoinPath(ByVal root As String, ByVal ParamArray parts() As String) As String
            Dim result As String = NormalizeSeparators(If(root, "")).TrimEnd(Path.DirectorySeparatorChar)
            For Each part As String In parts
                If part Is Nothing Then Continue For
                Dim clean As String = NormalizeSeparators(part).Trim(Path.DirectorySeparatorChar)
                If clean = "" Then Continue For
                result &= Path.DirectorySeparatorChar & clean
            Next
            Return result
        End Function

        Private Shared Function NormalizeSeparators(ByVal text As String) As String
            Return text.Replace("\"c, Path.DirectorySeparatorChar).Replace("/"c, Path.DirectorySeparatorChar)
        End Function

#Region "Install paths"

        ''' <summary>
        ''' The folder the designer is installed in (the folder of the program).
        ''' </summary>
        Friend Shared Function GetCodePath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' A file of the designer's own: code path\Designer\subfolder\filename.
        ''' </summary>
        Friend Shared Function GetDesignerPath(ByVal subfolder As String, ByVal filename As String) As String
            Return JoinPath(GetCodePath(), DesignerFolder, subfolder, filename)
        End Function

        ''' <summary>
        ''' code path\folder\subfolder\filename.
        ''' </summary>
        Friend Shared Function GetCombinedPath(ByVal folder As String, ByVal subfolder As String, ByVal filename As String) As String
            Return JoinPath(GetCodePath(), folder, subfolder, filename)
        End Function

        ''' <summary>
        ''' A page style file: code path\Designer\Design Themes\subfolder\filename, where subfolder
        ''' usually starts with the theme's name.
        ''' </summary>
        Friend Shared Function GetDesignThemesPath(ByVal subfolder As String, ByVal filename As String) As String
            Return JoinPath(GetCodePath(), DesignerFolder, DesignThemesFolder, subfolder, filename)
        End Function

        Friend Shared Function GetLongFilename(ByVal fileName As String) As String
            Return Path.GetFullPath(fileName)
        End Function

#End Region

#Region "Application paths"

        ''' <summary>
        ''' The directory of the open application, "" when none is open.
        ''' </summary>
        Friend Shared Function GetApplicationDirectory() As String
            Return SessionState.ItemAsString("AppDirectory")
        End Function

        ''' <summary>
        ''' application directory\subfolder\filename. A rooted subfolder is taken as it is.
        ''' </summary>
        Friend Shared Function GetApplicationPath(ByVal subfolder As String, ByVal filename As String) As String
            If subfolder IsNot Nothing AndAlso subfolder.Length > 1 AndAlso (Path.IsPathRooted(subfolder) AndAlso Not subfolder.StartsWith("\") OrElse subfolder.StartsWith("\\")) Then
                Return JoinPath(subfolder, filename)
            End If
            Return JoinPath(GetApplicationDirectory(), subfolder, filename)
        End Function

#End Region

#Region "Page styles"

        Private Shared ReadOnly NonThemeFolders() As String = {"Common", "Shared", "Styles", "Images", "Menus"}

        ''' <summary>
        ''' The names of the page styles installed under Design Themes, sorted.
        ''' </summary>
        Friend Shared Function GetAvailableThemeNames() As String()
            Dim root As String = GetDesignThemesPath("", "")
            Dim names As New List(Of String)
            If Directory.Exists(root) Then
                For Each dir As String In Directory.GetDirectories(root)
                    Dim name As String = Path.GetFileName(dir)
                    If Array.IndexOf(NonThemeFolders, name) < 0 Then names.Add(name)
                Next
            End If
            names.Sort(StringComparer.OrdinalIgnoreCase)
            Return names.ToArray()
        End Function

        ''' <summary>
        ''' The page style set in Designer.config when it is installed, else the first installed
        ''' one, else "".
        ''' </summary>
        Friend Shared Function GetDefaultThemeName() As String
            Dim names() As String = GetAvailableThemeNames()
            Dim configured As String = DesignerSettings.Current.Theme
            For Each name As String In names
                If String.Equals(name, configured, StringComparison.OrdinalIgnoreCase) Then Return name
            Next
            If names.Length > 0 Then Return names(0)
            Return ""
        End Function

        ''' <summary>The picture shown for a template that has no thumbnail of its own.</summary>
        Friend Shared Function GetNoImageThumbnailPath() As String
            Return GetDesignThemesPath("Common\Thumbnails", "NoImage.gif")
        End Function

        ''' <summary>
        ''' True when every page style of the edition (HashData) is installed.
        ''' </summary>
        Friend Shared Function AreAllThemesLoaded() As Boolean
            If HashData Is Nothing Then Return True
            Dim installed As New List(Of String)
            For Each name As String In GetAvailableThemeNames()
                installed.Add(name.ToUpperInvariant())
            Next
            For Each key As Object In HashData.Keys
                If Not installed.Contains(CStr(key)) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' True when the style sheet of the page style in use at the given folder (an application
        ''' folder or one of its style folders) sets the text direction right to left.
        ''' </summary>
        Friend Shared Function IsAppThemeRightToLeft(ByVal folder As String, ByVal version As Version) As Boolean
            If String.IsNullOrEmpty(folder) Then Return False
            For Each candidate As String In New String() {JoinPath(folder, "Styles", "Style.css"), JoinPath(folder, "Style.css")}
                If File.Exists(candidate) Then
                    Dim css As String = File.ReadAllText(candidate).ToLowerInvariant().Replace(" ", "")
                    Return css.Contains("direction:rtl")
                End If
            Next
            Return False
        End Function

#End Region

#Region "Version"

        Private Shared Function ProgramAssembly() As [Assembly]
            Return GetType(SharedUtils).Assembly
        End Function

        Friend Shared ReadOnly Property GetAssemblyName() As String
            Get
                Return ProgramAssembly().GetName().Name
            End Get
        End Property

        ''' <summary>The program's version, all four parts.</summary>
        Friend Shared ReadOnly Property GetVersionFull() As String
            Get
                Return ProgramAssembly().GetName().Version.ToString()
            End Get
        End Property

        Friend Shared Function GetVersion() As Version
            Return ProgramAssembly().GetName().Version
        End Function

        Friend Shared Function GetVersionMajorMinorBuild() As String
            Return GetVersion().ToString(3)
        End Function

        Friend Shared Function GetVersionMajorMinor() As String
            Return GetVersion().ToString(2)
        End Function

#End Region

#Region "Files"

        ''' <summary>
        ''' The whole text of a file.
        ''' </summary>
        Friend Shared Function GetFileContent(ByVal filename As String) As String
            Return File.ReadAllText(filename)
        End Function

        ''' <summary>
        ''' Writes (or, with append, adds to the end of) a text file in UTF-8. With
        ''' createDirectory the folder is made first when it is missing.
        ''' </summary>
        Friend Shared Sub WriteTextFile(ByVal filename As String, ByVal text As String, ByVal append As Boolean, Optional ByVal createDirectory As Boolean = True)
            Dim folder As String = Path.GetDirectoryName(filename)
            If createDirectory AndAlso folder <> "" AndAlso Not Directory.Exists(folder) Then
                Directory.CreateDirectory(folder)
            End If
            If append Then
                File.AppendAllText(filename, text, Encoding.UTF8)
            Else
                File.WriteAllText(filename, text, Encoding.UTF8)
            End If
        End Sub

        ''' <summary>
        ''' Taken by WriteXmlFile and CommonUtils.ReadTextFile: the main window's start thread reads
        ''' Designer.config while the window writes it, and a write opened while a read is open
        ''' fails (under Mono after emptying the file).
        ''' </summary>
        Protected Shared ReadOnly FileAccessLock As New Object()

        ''' <summary>
        ''' Saves an XML document indented, in UTF-8 unless another encoding is given.
        ''' </summary>
        Friend Shared Sub WriteXmlFile(ByVal filename As String, ByVal doc As XmlDocument, Optional ByVal encoding As Encoding = Nothing)
            Dim folder As String = Path.GetDirectoryName(filename)
            If folder <> "" AndAlso Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            Dim settings As New XmlWriterSettings()
            settings.Indent = True
            settings.Encoding = If(encoding, New UTF8Encoding(False))
            SyncLock FileAccessLock
                Using writer As XmlWriter = XmlWriter.Create(filename, settings)
                    doc.Save(writer)
                End Using
            End SyncLock
        End Sub

#End Region

    End Class

End Namespace
