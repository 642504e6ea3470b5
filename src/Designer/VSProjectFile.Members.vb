Imports System.IO
Imports System.Xml
Imports System.Management

Namespace Designer

    Partial Friend Class VsProjectFile

        ''' <summary>
        ''' Loads the open application's VS.NET 2002/2003 project file: the application short name
        ''' with ".csproj" for C# or ".vbproj" otherwise, in the application folder.
        ''' </summary>
        Friend Sub New()
            Language = DesignerContext.GetCodeLanguage()
            ProjectDirectory = SharedUtils.GetApplicationDirectory()
            Dim extension As String = ".vbproj"
            If Language = CodeLanguage.CSharp Then extension = ".csproj"
            ProjectPath = Path.Combine(ProjectDirectory, DesignerContext.GetApplicationShortName() & extension)
            ProjectDocument = New XmlDocument()
            ProjectDocument.Load(ProjectPath)
            ' <VisualStudioProject><VisualBasic|CSHARP ProductVersion SchemaVersion><Build>…<Files><Include>
            ProjectNode = ProjectDocument.DocumentElement
            For Each child As XmlNode In ProjectNode.ChildNodes
                If TypeOf child Is XmlElement Then
                    ProjectElement = child
                    Exit For
                End If
            Next
            FileItemsNode = ProjectElement.SelectSingleNode("Files/Include")
            OptionsNode = ProjectElement.SelectSingleNode("Build/Settings")
            InitProjectFileFormat()
        End Sub

        ''' <summary>
        ''' The project-relative path of a file under the project folder ("C:\Web\Pages\A.aspx" with
        ''' the project in "C:\Web" gives "Pages\A.aspx").
        ''' </summary>
        Private Function GetRelPath(ByVal filePath As String) As String
            Return filePath.Replace(ProjectDirectory + "\", "")
        End Function

        ''' <summary>
        ''' Makes sure the file exists (an empty one is created when missing) and, when addItem is
        ''' set, lists it in the project: code files compile (a page's code file depends on its
        ''' page), .resx files are embedded, everything else is content.
        ''' </summary>
        Friend Sub AddFile(ByVal filePath As String, Optional ByVal addItem As Boolean = True)
            If Not File.Exists(filePath) Then
                Directory.CreateDirectory(Path.GetDirectoryName(filePath))
                File.WriteAllText(filePath, "")
            End If
            If Not addItem OrElse HasFileItem(filePath) Then Return

            Dim relPath As String = GetRelPath(filePath)
            Dim item As XmlElement = ProjectDocument.CreateElement("File")
            item.SetAttribute(RelPathAttribute, relPath)
            Dim extension As String = Path.GetExtension(relPath).ToLowerInvariant()
            If extension = ".vb" OrElse extension = ".cs" Then
                Dim owner As String = relPath.Substring(0, relPath.Length - extension.Length)
                If Path.GetExtension(owner) <> "" Then
                    item.SetAttribute("DependentUpon", Path.GetFileName(owner))
                    item.SetAttribute("SubType", AspxCodeBehindSubType.Trim(""""c))
                Else
                    item.SetAttribute("SubType", CodeSubType.Trim(""""c))
                End If
                item.SetAttribute("BuildAction", CompileBuildAction.Trim(""""c))
            ElseIf extension = ".resx" Then
                item.SetAttribute("BuildAction", EmbeddedResourceBuildAction.Trim(""""c))
            Else
                item.SetAttribute("BuildAction", ContentBuildAction.Trim(""""c))
            End If
            FileItemsNode.AppendChild(item)
            IsModified = True
        End Sub

        ''' <summary>
        ''' Drops the file's item from the project, and saves at once when saveNow is set.
        ''' </summary>
        Friend Sub RemoveFile(ByVal filePath As String, ByVal saveNow As Boolean)
            Dim relPath As String = GetRelPath(filePath)
            For Each item As XmlNode In FileItemsNode.ChildNodes
                If item.Attributes IsNot Nothing AndAlso item.Attributes(RelPathAttribute) IsNot Nothing _
                   AndAlso String.Equals(item.Attributes(RelPathAttribute).Value, relPath, StringComparison.OrdinalIgnoreCase) Then
                    FileItemsNode.RemoveChild(item)
                    IsModified = True
                    Exit For
                End If
            Next
            If saveNow Then Save(True, False)
        End Sub

        ''' <summary>
        ''' Adds an assembly reference (Name, AssemblyName, HintPath) under Build/References unless
        ''' one of that name is there, and saves at once when saveNow is set.
        ''' </summary>
        Friend Sub AddReference(ByVal name As String, ByVal assemblyName As String, ByVal hintPath As String, ByVal saveNow As Boolean)
            Dim references As XmlNode = ProjectElement.SelectSingleNode("Build/References")
            If references Is Nothing Then
                references = ProjectDocument.CreateElement("References")
                ProjectElement.SelectSingleNode("Build").AppendChild(references)
            End If
            For Each reference As XmlNode In references.ChildNodes
                If reference.Attributes IsNot Nothing AndAlso reference.Attributes("Name") IsNot Nothing _
                   AndAlso reference.Attributes("Name").Value = name Then Return
            Next
            Dim element As XmlElement = ProjectDocument.CreateElement("Reference")
            element.SetAttribute("Name", name)
            element.SetAttribute("AssemblyName", assemblyName)
            element.SetAttribute("HintPath", hintPath)
            references.AppendChild(element)
            IsModified = True
            If saveNow Then Save(True, False)
        End Sub

        ''' <summary>
        ''' Writes the project file: with onlyIfModified, only when something changed; with
        ''' forceSave, a read-only file is made writable first.
        ''' </summary>
        Friend Sub Save(ByVal onlyIfModified As Boolean, ByVal forceSave As Boolean)
            If onlyIfModified AndAlso Not IsModified Then Return
            If forceSave AndAlso File.Exists(ProjectPath) Then
                File.SetAttributes(ProjectPath, File.GetAttributes(ProjectPath) And Not FileAttributes.ReadOnly)
            End If
            SharedUtils.WriteXmlFile(ProjectPath, ProjectDocument)
            IsModified = False
        End Sub

        ''' <summary>
        ''' Switches the project file between the VS2002 and VS2003 formats by rewriting the
        ''' product and schema versions of the project element.
        ''' </summary>
        Private Sub ChangeFileFormat(ByVal format As ApplicationProjectBuilder.ProjectFileFormatValue)
            Dim element As XmlElement = CType(ProjectElement, XmlElement)
            Select Case format
                Case ApplicationProjectBuilder.ProjectFileFormatValue.VS2002
                    element.SetAttribute(ProductVersionAttribute, Vs2002ProductVersionFull)
                    element.SetAttribute(SchemaVersionAttribute, Vs2002SchemaVersion)
                Case ApplicationProjectBuilder.ProjectFileFormatValue.VS2003
                    element.SetAttribute(ProductVersionAttribute, Vs2003ProductVersionFull)
                    element.SetAttribute(SchemaVersionAttribute, Vs2003SchemaVersion)
                Case Else
                    Throw New ArgumentException("VSProjectFile.ChangeFileFormat: only the VS2002 and VS2003 formats are kept in this project file: " & format.ToString())
            End Select
            FileFormat = format
            IsModified = True
        End Sub

    End Class

End Namespace
