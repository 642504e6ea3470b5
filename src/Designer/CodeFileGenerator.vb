' Decides, table by table, which generated source files need to be rebuilt, and can rebuild them
' through TemplateGenerator. It returns how many files it counted. The path helpers build the
' data-access and designer folders with a trailing backslash, so file names from NameFormatter can
' be appended directly. CountOutOfDateFiles runs the same checks whether actuallyDo is False or
' True, so a dry count matches a real pass when inputs and files are unchanged. BuildFileHeader
' produces a timestamped banner in the target language's comment syntax.
Imports System.Management
Imports System.Text
Imports System.IO

Namespace Designer
	Class CodeFileGenerator

		''' <summary>
		''' Builds the DataAccess template folder under the code path, inside a subfolder named
		''' after the current project file format. A backslash is added to the code path only when
		''' it is missing, so that join never doubles the separator, and the result also ends with a
		''' backslash.
		''' </summary>
		Friend Shared Function GetTemplateDataAccessPath() As String
            Dim appPath As String = SharedUtils.GetCodePath()
            If Not appPath.EndsWith("\") Then
                appPath += "\"
            End If
            Return appPath + "Designer\CodeGenerator\Templates\" + ApplicationProjectBuilder.GetProjectFileFormat().ToString() + "\DataAccess\"
        End Function

        ''' <summary>
        ''' Both path helpers append a backslash to the folder that DesignerUtilities returns. This
        ''' lets callers concatenate a bare file name, as CountOutOfDateFiles does.
        ''' </summary>
        Friend Shared Function GetProjectPath() As String
            Return DesignerUtilities.GetDataAccessPath("", "") & "\"
        End Function

        Friend Shared Function GetDesignerPath() As String
            Return DesignerUtilities.GetBusinessLayerPath("", "") & "\"
        End Function

        ''' <summary>
        ''' Returns three CRLF-terminated lines, each starting with the language's comment prefix: a
        ''' rule of asterisks, a "Generated on" line with the local time in the current culture's
        ''' format, and another rule. Because of the timestamp, calls made in different seconds
        ''' return different text.
        ''' </summary>
        Friend Shared Function BuildFileHeader(ByVal language As System.Management.CodeLanguage) As String

            Dim comment As String = CodeSyntax.CommentPrefix(language)

            Dim msg As StringBuilder = New StringBuilder(128)

            msg.Append(comment)
            msg.Append("***************************************************")
            msg.Append(vbCrLf)

            msg.Append(comment)
            msg.Append("Generated on ")
            msg.Append(DateTime.Now.ToString())
            msg.Append(vbCrLf)

            msg.Append(comment)
            msg.Append("***************************************************")
            msg.Append(vbCrLf)

            Return msg.ToString()
        End Function

        ''' <summary>
        ''' Walks every table name and returns the number of files counted as needed. Counting
        ''' happens either way, but generation happens only when actuallyDo is True. Passing
        ''' DateTime.MaxValue as regenerateIfOlder selects the regenerate-everything branch; any
        ''' other value runs a staleness check per file. An empty tables array returns zero.
        ''' </summary>
        Friend Shared Function CountOutOfDateFiles(ByVal tables As String(), ByVal regenerateIfOlder As DateTime, ByVal actuallyDo As Boolean, ByVal section As SectionHandler, ByVal incrementHandler As BuildProgressForm.IncrementHandler) As Integer

            Dim tableName As String = ""
            Dim fileCount As Integer = 0
            Dim language As CodeLanguage = DesignerContext.GetCodeLanguage()

            Dim classTemplate As TemplateGenerator
            For Each tableName In tables

                ' Reset for each table, so a TemplateGenerator is built lazily, at most once per
                ' table, and only when a file for that table is actually generated.
                classTemplate = Nothing
                ' The table's definition file. The record, table, controller and interface files
                ' are compared against it below.
                Dim definitionFilePathAndName As String = DesignerUtilities.GetDataAccessPath("", NameFormatter.GetDefinitionFileName(tableName))

                ' MaxValue works as a flag for full regeneration. When actuallyDo is set, every
                ' table gets GenerateFiles regardless of timestamps.
                If DateTime.Compare(regenerateIfOlder, DateTime.MaxValue) = 0 Then
                    Dim baseFilename As String = NameFormatter.GetBaseFileName(tableName, Nothing, False)
                    Dim baseFilePathAndName As String = GetProjectPath() + NameFormatter.GetBaseClassFileName(tableName, language)
                    Dim factoryClassName As String = NameFormatter.GetFactoryClassName(tableName)
                    Dim factoryFilePathAndName As String = GetDesignerPath() + NameFormatter.GetFactoryFileName(tableName, language)
                    Dim viewClassName As String = NameFormatter.GetViewClassName(tableName)
                    Dim viewFilePathAndName As String = GetDesignerPath() + NameFormatter.GetViewFileName(tableName, language)

                    ' Each missing base, factory or view file adds one to the count, ahead of the
                    ' fixed increment for the table further down.
                    If Not File.Exists(baseFilePathAndName) Then
                        fileCount += 1
                    End If
                    If Not File.Exists(factoryFilePathAndName) Then
                        fileCount += 1
                    End If
                    If Not File.Exists(viewFilePathAndName) Then
                        fileCount += 1
                    End If

                    If classTemplate Is Nothing Then
                        classTemplate = New TemplateGenerator(tableName, section, incrementHandler)
                    End If

                    If actuallyDo Then
                        classTemplate.GenerateFiles()
                    End If

                    fileCount += 4
                Else
                    Dim dependencies As IList

                    Dim recordClassName As String = NameFormatter.GetRecordClassName(tableName)
                    Dim recordFilePathAndName As String = GetProjectPath() + NameFormatter.GetRecordFileName(tableName, language)
                    Dim needRecordClass As Boolean = False
                    ' A global threshold read from the application options. It defaults to
                    ' MinValue when the option is unset.
                    Dim regenerateFilesOlderThan As DateTime = AppInfoSettings.Current.GetOptionDate("RegenerateFilesOlderThan", Nothing, DateTime.MinValue)
                    ' A file is stale when regenerateIfOlder is later than both its last write
                    ' time (MinValue is passed as the fallback) and the global threshold. Example:
                    ' written 10:00, threshold 09:00, regenerateIfOlder 11:00; the later of the
                    ' first two is 10:00, and 11:00 is later still, so the record class is needed.
                    ' With regenerateIfOlder 09:30 it is not, and the dependency check below
                    ' decides.
                    needRecordClass = DateTime.Compare(regenerateIfOlder, BaseClasses.Utils.MiscUtils.Max(BaseClasses.Utils.FileUtils.GetLastWriteTime(recordFilePathAndName, DateTime.MinValue), regenerateFilesOlderThan)) > 0
                    ' The definition-file dependency check runs only when the timestamp rule finds
                    ' the file current, so either test alone is enough to regenerate.
                    If Not needRecordClass Then
                        dependencies = New ArrayList
                        dependencies.Add(definitionFilePathAndName)
                        needRecordClass = DependencyChecker.IsOutOfDate(recordFilePathAndName, dependencies)
                    End If

                    ' The count goes up even when actuallyDo is False, which keeps dry-run and
                    ' real counts identical.
                    If needRecordClass Then
                        If actuallyDo Then
                            If classTemplate Is Nothing Then
                                classTemplate = New TemplateGenerator(tableName, section, incrementHandler)
                            End If
                            classTemplate.GenerateRecordClass()
                        End If

                        fileCount += 1
                    End If

                    Dim baseFilename As String = NameFormatter.GetBaseFileName(tableName, Nothing, False)
                    Dim baseFilePathAndName As String = GetProjectPath() + NameFormatter.GetBaseClassFileName(tableName, language)
                    Dim needBaseClass As Boolean = False
                    ' The base, view and factory files skip the date threshold and rely only on
                    ' DependencyChecker.
                    dependencies = New ArrayList
                    dependencies.Add(baseFilePathAndName)
                    needBaseClass = DependencyChecker.IsOutOfDate(baseFilePathAndName, dependencies)

                    If needBaseClass Then
                        If actuallyDo Then
                            If classTemplate Is Nothing Then
                                classTemplate = New TemplateGenerator(tableName, section, incrementHandler)
                            End If
                            classTemplate.GenerateBaseClass()
                        End If

                        fileCount += 1
                    End If

                    ' The table, controller and interface classes repeat the record-class pattern:
                    ' the date threshold first, then the definition-file dependency.
                    Dim tableClassName As String = NameFormatter.GetTableClassName(tableName)
                    Dim tableFilePathAndName As String = GetProjectPath() + NameFormatter.GetTableFileName(tableName, language)
                    Dim needTableClass As Boolean = False
                    needTableClass = DateTime.Compare(regenerateIfOlder, BaseClasses.Utils.MiscUtils.Max(BaseClasses.Utils.FileUtils.GetLastWriteTime(tableFilePathAndName, DateTime.MinValue), regenerateFilesOlderThan)) > 0
                    If Not needTableClass Then
                        dependencies = New ArrayList
                        dependencies.Add(definitionFilePathAndName)
                        needTableClass = DependencyChecker.IsOutOfDate(tableFilePathAndName, dependencies)
                    End If

                    If needTableClass Then
                        If actuallyDo Then
                            If classTemplate Is Nothing Then
                                classTemplate = New TemplateGenerator(tableName, section, incrementHandler)
                            End If
                            classTemplate.GenerateTableClass()
                        End If

                        fileCount += 1
                    End If

                    Dim viewClassName As String = NameFormatter.GetViewClassName(tableName)
                    Dim viewFilePathAndName As String = GetDesignerPath() + NameFormatter.GetViewFileName(tableName, language)
                    Dim needViewClass As Boolean = False
                    dependencies = New ArrayList
                    dependencies.Add(viewFilePathAndName)
                    needViewClass = DependencyChecker.IsOutOfDate(viewFilePathAndName, dependencies)

                    If needViewClass Then
                        If actuallyDo Then
                            If classTemplate Is Nothing Then
                                classTemplate = New TemplateGenerator(tableName, section, incrementHandler)
                            End If
                            classTemplate.GenerateViewClass()
                        End If

                        fileCount += 1
                    End If

                    Dim controllerClassName As String = NameFormatter.GetControllerClassName(tableName)
                    Dim controllerFilePathAndName As String = GetDesignerPath() + NameFormatter.GetControllerFileName(tableName, language)
                    Dim needControllerClass As Boolean = False
                    needControllerClass = DateTime.Compare(regenerateIfOlder, BaseClasses.Utils.MiscUtils.Max(BaseClasses.Utils.FileUtils.GetLastWriteTime(controllerFilePathAndName, DateTime.MinValue), regenerateFilesOlderThan)) > 0
                    If Not needControllerClass Then
                        dependencies = New ArrayList
                        dependencies.Add(definitionFilePathAndName)
                        needControllerClass = DependencyChecker.IsOutOfDate(controllerFilePathAndName, dependencies)
                    End If

                    If needControllerClass Then
                        If actuallyDo Then
                            If classTemplate Is Nothing Then
                                classTemplate = New TemplateGenerator(tableName, section, incrementHandler)
                            End If
                            classTemplate.GenerateControllerClass()
                        End If

                        fileCount += 1
                    End If

                    Dim factoryClassName As String = NameFormatter.GetFactoryClassName(tableName)
                    Dim factoryFilePathAndName As String = GetDesignerPath() + NameFormatter.GetFactoryFileName(tableName, language)
                    Dim needFactoryClass As Boolean = False
                    dependencies = New ArrayList
                    dependencies.Add(factoryFilePathAndName)
                    needFactoryClass = DependencyChecker.IsOutOfDate(factoryFilePathAndName, dependencies)

                    If needFactoryClass Then
                        If actuallyDo Then
                            If classTemplate Is Nothing Then
                                classTemplate = New TemplateGenerator(tableName, section, incrementHandler)
                            End If
                            classTemplate.GenerateFactoryClass()
                        End If

                        fileCount += 1
                    End If

                    Dim interfaceClassName As String = NameFormatter.GetInterfaceClassName(tableName)
                    Dim interfaceFilePathAndName As String = GetDesignerPath() + NameFormatter.GetInterfaceFileName(tableName, language)
                    Dim needInterface As Boolean = False
                    needInterface = DateTime.Compare(regenerateIfOlder, BaseClasses.Utils.MiscUtils.Max(BaseClasses.Utils.FileUtils.GetLastWriteTime(interfaceFilePathAndName, DateTime.MinValue), regenerateFilesOlderThan)) > 0
                    If Not needInterface Then
                        dependencies = New ArrayList
                        dependencies.Add(definitionFilePathAndName)
                        needInterface = DependencyChecker.IsOutOfDate(interfaceFilePathAndName, dependencies)
                    End If

                    If needInterface Then
                        If actuallyDo Then
                            If classTemplate Is Nothing Then
                                classTemplate = New TemplateGenerator(tableName, section, incrementHandler)
                            End If
                            classTemplate.GenerateInterfaceClass()
                        End If

                        fileCount += 1
                    End If

                End If
            Next tableName

            ' This is the sum across all tables. Within a table, files are generated in the order
            ' record, base, table, view, controller, factory, interface.
            Return fileCount
        End Function

    End Class
End Namespace
