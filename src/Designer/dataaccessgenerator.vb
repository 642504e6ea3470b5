Imports System.Collections
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider
Imports GalvaVik.Designer.SchemaManagement
Imports System.Collections.Generic



#Region "Data Access Generator Class"

Namespace Designer
Public Class DataAccessGenerator

    Public Sub New()
    End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Correctly determines the template directory for data access templates
	''' </summary>
    ''' <preliminary/>
	''' -----------------------------------------------------------------------------
    Public Shared Function GetTempalteDir() As String
        Dim templateDir As String

        templateDir = CommonUtils.GetCodePath()

        ' The separator is added only when missing, so the path never ends in a doubled backslash.
        If Not templateDir.EndsWith("\") Then
            templateDir += "\"
        End If

		' take into consideration Visual Studio version
		templateDir += "Designer\CodeGenerator\Templates\" + ApplicationProjectBuilder.GetProjectFileFormat().ToString + "\DataAccess\"

        ' E.g. a code path of C:\App gives
        ' C:\App\Designer\CodeGenerator\Templates\{version}\DataAccess\.
        Return templateDir

	End Function


	Public Shared Function GetDataAccessDir() As String
		' The trailing backslash lets callers append a file name directly, as GenerateAll does.
		Return DesignerUtilities.GetDataAccessPath("", "") & "\"
	End Function

	Public Shared Function GetBusinessLayerDir() As String
		Return DesignerUtilities.GetBusinessLayerPath("", "") & "\"
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Generate a timestamp comment
	''' </summary>
	''' <remarks>
	''' Place this comment at the beginning of any templates to identify when a file
	''' where auto-generated.
	''' </remarks>
    ''' <preliminary/>
	''' -----------------------------------------------------------------------------
	Public Shared Function GetTimeStampComment(ByVal codeLang As System.Management.CodeLanguage) As String
        ' 128 is only the starting capacity; the builder grows if the prefix is long.
        Dim lineStart As String, stringBuilder As New System.Text.StringBuilder(128)

		lineStart = CodeGenUtils.GetCommentPrefix(codeLang)

		stringBuilder.Append(lineStart)
		stringBuilder.Append("***************************************************")
		stringBuilder.Append(ControlChars.CrLf)
		stringBuilder.Append(lineStart)
		stringBuilder.Append("Generated on ")
		' DateTime.Now uses local time and the current culture's format, so the stamp text differs
		' between machines.
		stringBuilder.Append(System.DateTime.Now.ToString)
		stringBuilder.Append(ControlChars.CrLf)
		stringBuilder.Append(lineStart)
		stringBuilder.Append("***************************************************")
		stringBuilder.Append(ControlChars.CrLf)

		Return stringBuilder.ToString
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Generates the data access components
	''' </summary>
    ''' <preliminary/>
	''' -----------------------------------------------------------------------------
	Public Shared Function GenerateAll(ByVal tableNames() As String, ByVal regenerateFilesOlderThan As DateTime, ByVal shouldGenerate As Boolean, ByVal messageDelegate As GalvaVik.Designer.SectionHandler) As Integer
		Dim name As String = ""
		Dim codeLang As System.Management.CodeLanguage
		Dim processedFileCount As Integer = 0
		Dim newerFiles As IList

		'  Determine code language to use for the Data Access Layer
		codeLang = ApplicationFunctions.GetApplicationCodeLanguage()

		' One builder per table, created only when a file needs it, so tables with nothing to
		' rebuild never construct one.
		For Each name In tableNames
			Dim builder As DataAccessBuilder = Nothing
			Dim tbfFileName As String
			' The tbf path is resolved once per table; the incremental checks below compare the
			' definition and base files against it.
			tbfFileName = DesignerUtilities.GetDataAccessPath("", NamingPolicy.GetTbfFileName(name))

			'---------------------------
			' Full generation mode
			'----------------
			If regenerateFilesOlderThan = DateTime.MaxValue Then

				' Is the sql access object missing?
				Dim sqlAccessClass As String
				Dim sqlAccessFile As String
				sqlAccessClass = NamingPolicy.GetTableSqlAccessClassName(name, Nothing, False)
				sqlAccessFile = GetDataAccessDir() & NamingPolicy.GetTableSqlAccessClassFileName(name, codeLang)

				' Is the record class object missing?
				Dim recordClass As String
				Dim recordFile As String
				recordClass = NamingPolicy.GetRecordClassName(name)
				recordFile = GetBusinessLayerDir() & NamingPolicy.GetRecordClassFileName(name, codeLang)

				' Is the table access object missing?
				Dim tableAccessClass As String
				Dim tableAccessFile As String
				tableAccessClass = NamingPolicy.GetTableAccessClassName(name)
				tableAccessFile = GetBusinessLayerDir() & NamingPolicy.GetTableAccessClassFileName(name, codeLang)

				'----------------
				' Missing generated file updates
				'----------------
				If Not System.IO.File.Exists(sqlAccessFile) Then
					processedFileCount += 1
				End If

				If Not System.IO.File.Exists(recordFile) Then
					processedFileCount += 1
				End If

				If Not System.IO.File.Exists(tableAccessFile) Then
					processedFileCount += 1
				End If

				'----------------
				' Sql Access class
				'----------------
				If builder Is Nothing Then
					builder = New DataAccessBuilder(name, messageDelegate)
				End If

				' Generate Tbf file
				If shouldGenerate = True Then builder.Build()
				' Four is always added per table, whether or not files were missing or
				' shouldGenerate is set; e.g. two of three files missing gives 2 + 4 = 6 for that
				' table.
				processedFileCount = processedFileCount + 4

			Else
				'---------------------------
				' Incremental generation mode
				' Step through the _file changes detect if the generated component needs update
				'----------------

				'----------------
				' Generate Table Access Definition class only if old, 
				' the meta data file is updated or any of the parent definition files is updated
				'----------------
				Dim tableAccessDefinitionClass As String
				Dim tableAccessDefinitionFile As String
				tableAccessDefinitionClass = NamingPolicy.GetTableAccessDefinitionClassName(name)
				tableAccessDefinitionFile = GetDataAccessDir() & NamingPolicy.GetTableAccessDefinitionClassFileName(name, codeLang)
				Dim newTableAccessDefinitionClass As Boolean = False
				Dim recreateTableAccessDefinitionClass As Boolean = False

				' Is the table access definition file older than the date we are interested in?
				recreateTableAccessDefinitionClass = DateTime.Compare(regenerateFilesOlderThan, BaseClasses.Utils.FileUtils.GetLastWriteTime(tableAccessDefinitionFile, DateTime.MinValue)) > 0

				' Is the table access definition file older than the underlying tbf file?
				If Not recreateTableAccessDefinitionClass Then
					newerFiles = New ArrayList()
					newerFiles.Add(tbfFileName)
					recreateTableAccessDefinitionClass = CommonRoutines.IsAnyPathOlder(tableAccessDefinitionFile, newerFiles)
				End If

				If recreateTableAccessDefinitionClass Then
					If shouldGenerate Then
						If builder Is Nothing Then
							builder = New DataAccessBuilder(name, messageDelegate)
						End If
						builder.GenerateEmbeddedDefinition() ' Generates the embedded table access definition class
					End If
					' Counted even when shouldGenerate is False, keeping dry runs and real runs
					' equal.
					processedFileCount += 1
				End If


				'----------------
				' Generate Sql Access class only if old, 
				' the partial parent file is updated 
				' or the referenced partial parent file is updated
				'----------------
				Dim sqlAccessClass As String
				Dim sqlAccessFile As String
				sqlAccessClass = NamingPolicy.GetTableSqlAccessClassName(name, Nothing, False)
				sqlAccessFile = GetDataAccessDir() & NamingPolicy.GetTableSqlAccessClassFileName(name, codeLang)
				Dim sqlAccessBaseFile As String
				sqlAccessBaseFile = GetDataAccessDir() & NamingPolicy.GetTableSqlAccessBaseClassFileName(name, codeLang)

				' Unlike the definition and base files, this file is not tested against the cutoff
				' date or the tbf file.
				Dim recreateSqlAccessClass As Boolean = False
				' Is the target older than its partial parent?
				newerFiles = New ArrayList()
				newerFiles.Add(sqlAccessBaseFile)
				recreateSqlAccessClass = CommonRoutines.IsAnyPathOlder(sqlAccessFile, newerFiles)

				If recreateSqlAccessClass Then
					If shouldGenerate Then
						If builder Is Nothing Then
							builder = New DataAccessBuilder(name, messageDelegate)
						End If
						builder.createSqlAccessSafe()
					End If
					processedFileCount = processedFileCount + 1
				End If


				'----------------
				' Generate Sql Access Base class only if old, 
				' the meta data file is updated or any of the parent definition files is updated
				'----------------
				Dim sqlAccessBaseClass As String
				sqlAccessBaseClass = NamingPolicy.GetTableSqlAccessBaseClassName(name)
				Dim recreateSqlAccessBaseClass As Boolean = False


				' Is the sql access base file older than the date we are interested in?
				recreateSqlAccessBaseClass = DateTime.Compare(regenerateFilesOlderThan, BaseClasses.Utils.FileUtils.GetLastWriteTime(sqlAccessBaseFile, DateTime.MinValue)) > 0

				' Is the sql access base file older than the underlying tbf file?
				If Not recreateSqlAccessBaseClass Then
					newerFiles = New ArrayList()
					newerFiles.Add(tbfFileName)
					recreateSqlAccessBaseClass = CommonRoutines.IsAnyPathOlder(sqlAccessBaseFile, newerFiles)
				End If

				If recreateSqlAccessBaseClass Then
					If shouldGenerate Then
						If builder Is Nothing Then
							builder = New DataAccessBuilder(name, messageDelegate)
						End If
						builder.createSqlAccessGen()
					End If
					processedFileCount = processedFileCount + 1
				End If


				'----------------------------------------------------------------------
				' Table Access class
				'----------------------------------------------------------------------

				Dim tableAccessClass As String
				Dim tableAccessFile As String
				tableAccessClass = NamingPolicy.GetTableAccessClassName(name)
				tableAccessFile = GetBusinessLayerDir() & NamingPolicy.GetTableAccessClassFileName(name, codeLang)
				Dim tableAccessBaseFile As String
				tableAccessBaseFile = GetBusinessLayerDir() & NamingPolicy.GetTableAccessBaseClassFileName(name, codeLang)

				' Like the sql access class, this file skips the cutoff and tbf tests.
				Dim recreateTableAccessClass As Boolean = False
				' Is the target older than its partial parent?
				newerFiles = New ArrayList()
				newerFiles.Add(tableAccessBaseFile)
				recreateTableAccessClass = CommonRoutines.IsAnyPathOlder(tableAccessFile, newerFiles)

				If recreateTableAccessClass Then
					If shouldGenerate Then
						If builder Is Nothing Then
							builder = New DataAccessBuilder(name, messageDelegate)
						End If
						builder.createTableSafe()
					End If
					processedFileCount = processedFileCount + 1
				End If


				'----------------------------------------------------------------------
				' Table Access Base class
				'----------------------------------------------------------------------
				Dim tableAccessBaseClass As String
				tableAccessBaseClass = NamingPolicy.GetTableAccessBaseClassName(name)
				Dim recreateTableAccessBaseClass As Boolean = False

				' Is the table access base file older than the date we are interested in?
				recreateTableAccessBaseClass = DateTime.Compare(regenerateFilesOlderThan, BaseClasses.Utils.FileUtils.GetLastWriteTime(tableAccessBaseFile, DateTime.MinValue)) > 0

				' Is the table access base file older than the underlying tbf file?
				If Not recreateTableAccessBaseClass Then
					newerFiles = New ArrayList()
					newerFiles.Add(tbfFileName)
					recreateTableAccessBaseClass = CommonRoutines.IsAnyPathOlder(tableAccessBaseFile, newerFiles)
				End If

				If recreateTableAccessBaseClass Then
					If shouldGenerate Then
						If builder Is Nothing Then
							builder = New DataAccessBuilder(name, messageDelegate)
						End If
						builder.createTableGen()
					End If
					processedFileCount = processedFileCount + 1
				End If


				'----------------------------------------------------------------------
				' Record class
				'----------------------------------------------------------------------
				Dim recordClass As String
				Dim recordFile As String
				recordClass = NamingPolicy.GetRecordClassName(name)
				recordFile = GetBusinessLayerDir() & NamingPolicy.GetRecordClassFileName(name, codeLang)
				Dim recordBaseFile As String
				recordBaseFile = GetBusinessLayerDir() & NamingPolicy.GetRecordBaseClassFileName(name, codeLang)

				' Like the other non-base classes, this file skips the cutoff and tbf tests.
				Dim recreateRecordClass As Boolean = False
				' Is the target older than its partial parent?
				newerFiles = New ArrayList()
				newerFiles.Add(recordBaseFile)
				recreateRecordClass = CommonRoutines.IsAnyPathOlder(recordFile, newerFiles)
				If recreateRecordClass Then
					If shouldGenerate Then
						If builder Is Nothing Then
							builder = New DataAccessBuilder(name, messageDelegate)
						End If
						builder.createRecordSafe()
					End If
					processedFileCount = processedFileCount + 1
				End If

				'----------------------------------------------------------------------
				' Record Base class
				'----------------------------------------------------------------------
				Dim recordBaseClass As String
				recordBaseClass = NamingPolicy.GetRecordBaseClassName(name)
				Dim recreateRecordBaseClass As Boolean = False

				' Is the record base file older than the date we are interested in?
				recreateRecordBaseClass = DateTime.Compare(regenerateFilesOlderThan, BaseClasses.Utils.FileUtils.GetLastWriteTime(recordBaseFile, DateTime.MinValue)) > 0

				' Is the record base file older than the underlying tbf file?
				If Not recreateRecordBaseClass Then
					newerFiles = New ArrayList()
					newerFiles.Add(tbfFileName)
					recreateRecordBaseClass = CommonRoutines.IsAnyPathOlder(recordBaseFile, newerFiles)
				End If

				If recreateRecordBaseClass Then
					If shouldGenerate Then
						If builder Is Nothing Then
							builder = New DataAccessBuilder(name, messageDelegate)
						End If
						builder.createRecordGen()
					End If
					processedFileCount = processedFileCount + 1
				End If
			End If
		Next

		' Total across all tables, both modes.
		Return processedFileCount
	End Function

End Class

''' <summary>
''' The builder of one table as the generator makes it: the table's definition from the cache,
''' written with the application's templates into its folders.
''' </summary>
Partial Public Class DataAccessBuilder
	Friend Sub New(ByVal tableName As String, ByVal messageDelegate As SectionHandler)
		Me.New(CacheUtils.GetDataAccessBuilderData(tableName), messageDelegate, DataAccessGenerator.GetTempalteDir(), DataAccessGenerator.GetDataAccessDir(), DataAccessGenerator.GetBusinessLayerDir())
	End Sub
End Class
End Namespace

#End Region
