Imports CSharpUtilities.DocParser
Imports NDoc.Core
Imports NDoc.Documenter.Msdn
Imports System.Collections.Generic


Namespace Designer

' Workaround for VS.NET bug with GAC-ed assemblies
Public Class DocumentationGenerator
    Inherits MarshalByRefObject

    ''' <summary>
    ''' When called through a remoting proxy, the assignment runs in the domain that hosts this
    ''' object.
    ''' </summary>
    Public Sub UpdateApplicationState(ByVal key As String, ByVal value As Object)
        SessionState.Item(key) = value
    End Sub

    ''' <summary>
    ''' Use DocParser to extract VB Comments
    ''' </summary>
    ''' <param name="messageRecipient"></param>
    ''' <remarks>This form of the method uses the existing application name, namespace and path</remarks>
    ''' <preliminary/>
    Public Sub ExtractVBComments(ByVal messageRecipient As DocumentationMessageRecipient)
        Dim targetAppPath As String
        Dim targetAppName As String
        Dim targetAppNameSpace As String

        targetAppPath = CommonUtils.GetApplicationPath("", "")
        targetAppName = ApplicationFunctions.GetApplicationName
        ' The root namespace the application's build compiles with (none for App_Code, whose code
        ' declares the application's namespace itself); the application's without a response file.
        targetAppNameSpace = ApplicationProjectBuilder.GetRspOption(targetAppPath, "rootnamespace")
        If IsNothing(targetAppNameSpace) Then
            targetAppNameSpace = ApplicationFunctions.GetApplicationNamespace
        End If

        ' Uses the current application's path, name and namespace.
        ExtractVBComments(targetAppPath, targetAppName, targetAppNameSpace, messageRecipient)

    End Sub

    ''' <summary>
    ''' Use DocParser to extract VB Comments
    ''' </summary>
    ''' <param name="appDirectory">Target Application folder</param>
    ''' <param name="appName">Target Application Name</param>
    ''' <param name="appNameSpace">Target Application namespace</param>
    ''' <param name="messageRecipient">Documentation Message recipient object</param>
    ''' <preliminary/>
    Public Sub ExtractVBComments(ByVal appDirectory As String, ByVal appName As String, ByVal appNameSpace As String, ByVal messageRecipient As DocumentationMessageRecipient)
		Dim domain As AppDomain
		' A null recipient is replaced by a default one so the parser always has a reporter, and
		' the catch below reports through the same one.
		Dim recipient As DocumentationMessageRecipient = messageRecipient
		If IsNothing(recipient) Then recipient = New DocumentationMessageRecipient
		Try

			' Create a new DocParser object
			Dim d As New DocGenerator
			Dim parserOptions As New Options

			' Set the current directory
			System.IO.Directory.SetCurrentDirectory(appDirectory & "\bin")


			' Find all VB Files and make a list of names
			Dim dirInfo As System.IO.DirectoryInfo
			Dim fileInfo As System.IO.FileInfo

			' This has to be an ArrayList for the next call 
			Dim fileNames As New ArrayList
			' The search starts at the application root and includes subfolders.
			dirInfo = New System.IO.DirectoryInfo(appDirectory)

			' List of all files to be processed
			Dim arrFiles As System.IO.FileInfo()

			' Find all VB Files
			arrFiles = BaseClasses.Utils.FileUtils.FindFiles(dirInfo, "*.vb", True)

			' Make a list of the full paths
			For Each fileInfo In arrFiles
				' Full paths are needed because the current directory was just moved to bin, so
				' relative names would resolve against the wrong folder.
				fileNames.Add(fileInfo.FullName)
			Next

			' Create the application command options
			' Pass list of filename to be parsed

			parserOptions.Files = fileNames.ToArray(GetType(System.String))

			' fix for NDoc: VB constants are missing in Class library for VB projects 
			parserOptions.SourceEncoding = System.Text.Encoding.UTF8

			' Assembly file
			parserOptions.AssemblyFile = appName & ".dll"

			' Root application namespace
			parserOptions.RootNamespace = appNameSpace

			' Verify Output file name with doc parser
			parserOptions.OutputXML = appDirectory & "\bin\" & appName & ".xml"

			' Tell doc parser the type of prefix we are using
			parserOptions.Prefix = Trim(CodeGenUtils.GetDocCommentPrefix(System.Management.CodeLanguage.VB))


			' Set options
			d.Options = parserOptions

			' Set a status/error message reporter
			d.MessageRecipient = recipient

			' Start the parser
			d.Parse()

		Catch ex As Exception
			recipient.DisplayErrorMessage(ex.Message)
		Finally
			If Not IsNothing(domain) Then
				AppDomain.Unload(domain)
			End If
		End Try

    End Sub


    Private Sub AddNamespaceSummaries(ByVal appXmlFile As String, ByVal appName As String, ByVal appNameSpace As String)
        Dim content As String
        Dim nsSumm As String

        ' BaseClasses gets no generated namespace summary and no F: to P: rewrite.
        If appName <> "BaseClasses" Then
            content = CommonUtils.ReadTextFile(appXmlFile)
            Dim pos As Integer

            ' <member name="T:MyApp.NamespaceDoc">
            '   <summary>The root namespace for the MyApp application.</summary>
            ' </member>
            nsSumm = String.Format("<member name=""T:{0}.NamespaceDoc""><summary>The root namespace for the {1} application.</summary></member>", appNameSpace, appName)
            ' The summary is inserted only when absent, so repeated runs do not add duplicates.
            pos = content.IndexOf(nsSumm)
            If pos < 0 Then
                ' Count 1 inserts after the first <members> only; matching ignores case.
                content = Replace(content, "<members>", "<members>" + ControlChars.CrLf + "      " + nsSumm, , 1, CompareMethod.Text)
            End If

            ' Tell documenter that the fields in these are namespaces
            '  (the documenter expects that they are "P:" but they are "F:")
            content = Replace(content, "<member name=""F:", "<member name=""P:", , -1, CompareMethod.Text)
            ' The rewritten XML replaces the parser's output before NDoc reads it.
            CommonUtils.WriteTextFile(appXmlFile, content, False)
        End If
    End Sub

    ''' <summary>
    ''' Invoke NDoc to produce HTML Help
    ''' </summary>
    ''' <remarks>This form of the method uses the existing application name, namespace and path</remarks>
    ''' <param name="messageRecipient"></param>
    ''' <preliminary/>
    Public Sub Generate(ByVal messageRecipient As DocumentationMessageRecipient)
        Dim targetAppPath As String
        Dim targetAppName As String

        targetAppPath = CommonUtils.GetApplicationPath("", "")
        targetAppName = ApplicationFunctions.GetApplicationName
        ' No bin subfolder and no output directory, so the assembly is read where the build writes
        ' it and NDoc's default output location (doc in the application folder) is kept.
        Generate(targetAppPath, "", targetAppName, Nothing, messageRecipient)
    End Sub

	''' <summary>Customize the NDoc configuration to enable options
	''' for the creation of detailed and/or optimized documentation.
	'''</summary>
	''' <param name="docConfig">The NDoc configuration objects
	'''</param>
	''' <param name="bOptimizeForGenSpeedOnly">Boolean</param>
	''' <param name="bIsForBaseClasses">Boolean</param>
	''' <preliminary/>
	'''
    Private Sub InitializeDocConfig(ByVal docConfig As MsdnDocumenterConfig, ByVal bOptimizeForGenSpeedOnly As Boolean, ByVal bIsForBaseClasses As Boolean)
		'The default behavior is to create documentation which includes as many features as possible
		'(i.e. documentInternals, documentPrivates, etc.).  However, this comes at the expense of
		'slower doc gen times.
		'If DocumentationLevel = "Optimized", then options such as documentInternals, documentPrivates, etc.
		'are turned off for application layers.

		If bIsForBaseClasses AndAlso bOptimizeForGenSpeedOnly Then
			'In the case of the BaseClasses project, the defaults are left as they are, so that
			'BaseClasses documentation always behaves as DocumentationLevel = "Detailed".
		Else
			' Both flags set leaves NDoc defaults. BaseClasses otherwise documents everything. An
			' application is trimmed only when optimized; in detailed mode it keeps NDoc defaults.
			If bIsForBaseClasses Then
				docConfig.DocumentPrivates = True
				docConfig.DocumentInternals = True
				docConfig.DocumentProtected = True

				docConfig.SkipNamespacesWithoutSummaries = False 'NDoc defaults to true, which hides summary-less namespaces.
			Else
				If bOptimizeForGenSpeedOnly Then
					docConfig.DocumentPrivates = False
					docConfig.DocumentInternals = False
					docConfig.DocumentProtected = False

					docConfig.SkipNamespacesWithoutSummaries = True 'Hide summary-less namespaces in the optimized setting.
				End If

			End If

		End If

		'Disable NDoc TOC's Hierarchy option.
        docConfig.IncludeHierarchy = False

        ' Lets the NamespaceDoc summaries added by AddNamespaceSummaries become namespace pages.
        docConfig.UseNamespaceDocSummaries = True
    End Sub

    ''' <summary>
    ''' Invoke NDoc to produce HTML Help
    ''' </summary>
    ''' <param name="appDirectory">App directory</param>
    ''' <param name="binSubDir">Bin object output subdirectory</param>
    ''' <param name="appName">App name</param>
    ''' <param name="outputDirectory">Output directory and file name</param>
    ''' <param name="messageRecipient">delegate for output message</param>
    ''' <remarks></remarks>
    ''' <preliminary/>
    Public Sub Generate(ByVal appDirectory As String, ByVal binSubDir As String, ByVal appName As String, ByVal outputDirectory As String, ByVal messageRecipient As DocumentationMessageRecipient)
        Dim assemblyFile As String
        Dim xmlFile As String
        Dim namespaceName As String
        Dim optimizeOptions As Boolean
        Dim forBaseClasses As Boolean
        Dim recipient As DocumentationMessageRecipient = Nothing

        ' assembly location
        If binSubDir <> "" Then
            ' E.g. C:\Site, Debug, MyApp gives C:\Site\bin\Debug\MyApp.dll; the XML file always
            ' stays in bin itself.
            assemblyFile = appDirectory & "\bin\" & binSubDir & "\" & appName & ".dll"
        Else
            ' The assembly the application's build writes (its response file's /out:, Temp for
            ' the VS2005 and later templates); bin without one.
            assemblyFile = ApplicationProjectBuilder.GetRspOption(appDirectory, "out")
            If assemblyFile <> "" Then
                assemblyFile = appDirectory & "\" & assemblyFile
            Else
                assemblyFile = appDirectory & "\bin\" & appName & ".dll"
            End If
        End If

        ' Doc parser xml file location
        xmlFile = appDirectory & "\bin\" & appName & ".xml"


        ' Root namespace for the application
        namespaceName = ApplicationFunctions.GetApplicationNamespace

        ' Hack to work arund ndoc bug where it doesn't document members of 
        ' a namespace that doesn't have a namespace summary doc
        '    NAMESPACES ARE ONLY DOCUMENTED IF THEY HAVE SUMMARY COMMENTS! 
        '    (We add these after the DocParser makes the xml file)
        AddNamespaceSummaries(xmlFile, appName, namespaceName)


        ' Create a new project object
        Dim p As New Project

		' Clear the default documenters
		p.Documenters.Clear()
		' Let's use our subclassed DocumenterMsdn which fixed a couple of NDoc HTML Helps bugs
		p.Documenters.Add(New DesignerMsdnDocumentor())

        ' Looks up the documenter just added; the fallback further down covers a null result.
        Dim docHtmlHelp As IDocumenter = p.GetDocumenter("MSDN")
        ' Documentation output directory is optional
        If Not IsNothing(outputDirectory) Then
            docHtmlHelp.Config.SetValue("OutputDirectory", outputDirectory)
        End If

        CType(docHtmlHelp.Config, MsdnDocumenterConfig).OutputTarget = OutputType.Web
        CType(docHtmlHelp.Config, MsdnDocumenterConfig).LinkToSdkDocVersion = SdkDocVersion.SdkVersion_Both

        ' Optimized is the default; only a level of "detailed", in any case, switches it off, and
        ' a null level stays optimized.
        Dim bOptimizeForGenSpeedOnly As Boolean = True
        Dim docLevel As String = DesignerSettings.Current.DocumentationLevel
        If Not IsNothing(docLevel) Then
			bOptimizeForGenSpeedOnly = (BaseClasses.Utils.StringUtils.InvariantLCase(docLevel) <> "detailed")
        End If
        ' Exact, case-sensitive match, the same test AddNamespaceSummaries uses.
        forBaseClasses = (appName = "BaseClasses")

		'Customize the NDoc configuration to enable options
		'for the creation of detailed and/or optimized documentation.
        Dim docConfig As MsdnDocumenterConfig = CType(docHtmlHelp.Config, MsdnDocumenterConfig)
        InitializeDocConfig(docConfig, bOptimizeForGenSpeedOnly, forBaseClasses)

        docConfig.Title = appName & " Documentation"

        ' Set current directory to current application path
        ' This is so the output goes into the current project root directory)
        System.IO.Directory.SetCurrentDirectory(appDirectory)

        p.AddAssemblySlashDoc(New AssemblySlashDoc(assemblyFile, xmlFile))

        ' The first documenter is the only one added above.
        If IsNothing(docHtmlHelp) AndAlso p.Documenters.Count > 0 Then
            docHtmlHelp = CType(p.Documenters.Item(0), IDocumenter)
        End If

        If Not IsNothing(docHtmlHelp) Then
            Try
                If Not IsNothing(messageRecipient) Then
                    ' The recipient is set before the cast and Build, so the catch below can
                    ' always report through it.
                    recipient = messageRecipient
                Else
                    recipient = New DocumentationMessageRecipient
                End If
                ' Throws if the documenter is not a DesignerMsdnDocumentor; the catch reports that
                ' like a build error.
                CType(docHtmlHelp, DesignerMsdnDocumentor).MessageRecipient = recipient
                docHtmlHelp.Build(p)

            Catch exp As Exception
                recipient.DisplayErrorMessage(exp.Message)
            End Try
        End If
    End Sub

    End Class
End Namespace
