' Produces page and user-control code by running a component definition through one of two cached
' XSLT stylesheets: PageTransform for C# and VisualBasicTransform for VB. The instance's
' LanguageValue picks between them. Configure validates and stores application-wide settings in
' shared fields. LoadPageTransform and LoadVisualBasicTransform compile each stylesheet at most
' once per process, and these are the only shown code that fills the transform fields. Every
' render method hands TransformComponent a mode string. The ForBase and Safe variants first
' replace the gClassType parameter in the instance's TransformArguments, which must already hold
' an XsltArgumentList. A language other than C# or VB makes every render method return Nothing.
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Namespace Designer.CodeGenerator

    Partial Friend Class XslCodeGenerator

        ''' <summary>
        ''' Stored by Configure in ActiveDataAccessType; nothing shown here validates or branches on
        ''' it.
        ''' </summary>
        Friend Enum DataAccessTypeEnum
            Inline
            StoredProcedure
        End Enum

        Friend Enum ISDEditionEnum
            Enterprise
            Professional
            Free
        End Enum

        ''' <summary>
        ''' Shared by every instance and written together by Configure, only after all its checks
        ''' pass, so a rejected call leaves the previous values in place.
        ''' </summary>
        Friend Shared ApplicationName As String
        Friend Shared ApplicationNamespace As String
        Friend Shared ApplicationFolder As String
        Friend Shared ActiveLanguage As System.Management.CodeLanguage
        Friend Shared ActiveFrameworkVersion As DesignerSettings.WhichFrameworkVersion
        Friend Shared ActiveEdition As ISDEditionEnum
        Friend Shared ActiveDataAccessType As DataAccessTypeEnum
        Friend Shared TemplatesFolder As String
        Friend Shared ActiveCodeFunctions As XSLTCodeGenFunctions
        ''' <summary>
        ''' Shared, yet set through the instance ComponentFile setter, so whichever instance set a
        ''' file last decides these for all instances.
        ''' </summary>
        Friend Shared ComponentPath As String
        Friend Shared ComponentFolder As String = ""

        ''' <summary>
        ''' Per-instance backing fields for the properties below. LanguageValue alone chooses which
        ''' transform the render methods run; the shared ActiveLanguage does not.
        ''' </summary>
        Friend LanguageValue As System.Management.CodeLanguage
        Friend SourceNameValue As String
        Friend FrameworkVersionValue As DesignerSettings.WhichFrameworkVersion
        Friend EditionValue As ISDEditionEnum
        Friend DataAccessTypeValue As DataAccessTypeEnum
        Friend PageClassNameValue As String
        Friend BaseClassNameValue As String
        Friend TypeNameValue As String
        Friend ComponentFileValue As String
        Friend ComponentSuffixValue As String
        Friend CodeFunctionsValue As XSLTCodeGenFunctions

        '---------------------------------------------------------------------------
        Friend Const PageMode As String = "Page"
        ''' <summary>
        ''' These mode strings are what the render methods pass to TransformComponent. Page is used
        ''' by CodeFunctions, and each Render method uses the constant matching its name.
        ''' </summary>
        Friend Const PageControlsMode As String = "PageControls"

        Friend Const UserControlMode As String = "UserControl"
        Friend Const UserControlControlsMode As String = "UserControlControls"

        Friend Const IUserControlMode As String = "IUserControl"

        ''' <summary>
        ''' Enables both the XSLT document() function and embedded script. Both Load methods compile
        ''' with these same settings.
        ''' </summary>
        Friend Shared TransformSettings As XsltSettings = New XsltSettings(True, True)
        ''' <summary>
        ''' Each Loaded flag turns true only after its Load succeeds, so a failed compile is
        ''' attempted again on the next call.
        ''' </summary>
        Friend Shared PageTransform As XslCompiledTransform
        Friend Shared PageTransformLoaded As Boolean
        Friend Shared VisualBasicTransform As XslCompiledTransform
        Friend Shared VisualBasicTransformLoaded As Boolean = False

        ''' <summary>
        ''' ForBase and Safe calls leave their gClassType in place. A later plain render on the same
        ''' instance therefore still carries "base" or "safe".
        ''' </summary>
        Friend TransformArguments As XsltArgumentList

        ''' <summary>
        ''' These private properties only wrap the Friend fields with no checks, and the fields can
        ''' be written directly as well.
        ''' </summary>
        Private Property Language() As System.Management.CodeLanguage
            Get
                Return LanguageValue
            End Get
            Set(ByVal value As System.Management.CodeLanguage)
                LanguageValue = value
            End Set
        End Property

        Private Property SourceName() As String
            Get
                Return SourceNameValue
            End Get
            Set(ByVal value As String)
                SourceNameValue = value
            End Set
        End Property

        Private Property FrameworkVersion() As DesignerSettings.WhichFrameworkVersion
            Get
                Return FrameworkVersionValue
            End Get
            Set(ByVal value As DesignerSettings.WhichFrameworkVersion)
                FrameworkVersionValue = value
            End Set
        End Property

        Private Property Edition() As ISDEditionEnum
            Get
                Return EditionValue
            End Get
            Set(ByVal value As ISDEditionEnum)
                EditionValue = value
            End Set
        End Property

        Private Property DataAccessType() As DataAccessTypeEnum
            Get
                Return DataAccessTypeValue
            End Get
            Set(ByVal value As DataAccessTypeEnum)
                DataAccessTypeValue = value
            End Set
        End Property

        Private Property PageClassName() As String
            Get
                Return PageClassNameValue
            End Get
            Set(ByVal value As String)
                PageClassNameValue = value
            End Set
        End Property

        Private Property BaseClassName() As String
            Get
                Return BaseClassNameValue
            End Get
            Set(ByVal value As String)
                BaseClassNameValue = value
            End Set
        End Property

        Private Property TypeName() As String
            Get
                Return TypeNameValue
            End Get
            Set(ByVal value As String)
                TypeNameValue = value
            End Set
        End Property

        ''' <summary>
        ''' Acts only when the value changes. A ".ascx" found past position 0 points both the suffix
        ''' and the shared ComponentFolder at the user-control folder. For example, "Orders.ascx"
        ''' gives index 6, so the user-control folder is used, while "Orders.aspx" gives -1, so both
        ''' become empty. The match is case-sensitive, so ".ASCX" counts as a page.
        ''' </summary>
        Friend Property ComponentFile() As String
            Get
                Return ComponentFileValue
            End Get
            Set(ByVal value As String)
                If value <> ComponentFileValue Then
                    If value.IndexOf(".ascx") > 0 Then
                        ComponentSuffixValue = GeneratedFileHelper.GetUserControlFolder()
                        ComponentFolder = GeneratedFileHelper.GetUserControlFolder()
                    Else
                        ComponentSuffixValue = ""
                        ComponentFolder = ""
                    End If
                    ComponentPath = value
                    ComponentFileValue = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Changes only as a side effect of setting ComponentFile.
        ''' </summary>
        Friend ReadOnly Property ComponentSuffix() As String
            Get
                Return ComponentSuffixValue
            End Get
        End Property

        Private Property CodeGenFunctions() As XSLTCodeGenFunctions
            Get
                Return CodeFunctionsValue
            End Get
            Set(ByVal value As XSLTCodeGenFunctions)
                CodeFunctionsValue = value
            End Set
        End Property

        ''' <summary>
        ''' Returns at once once loaded. Otherwise it compiles MainCodeXSL.cs.xsl from the
        ''' designer's template path, using an XmlUrlResolver so the stylesheet's includes and
        ''' imports resolve against its own location. It logs the elapsed seconds to the console.
        ''' </summary>
        Friend Shared Sub LoadPageTransform()
            Try
                If PageTransformLoaded Then
                    Return
                End If
                Dim enableDebug As Boolean = False
                PageTransform = New XslCompiledTransform(enableDebug)
                Dim startTime As DateTime = DateTime.Now
                PageTransform.Load(SharedUtils.GetDesignerPath("\CodeGenerator\Templates", "MainCodeXSL.cs.xsl"), TransformSettings, New XmlUrlResolver())
                Dim elapsed As TimeSpan = DateTime.Now.Subtract(startTime)
                Console.WriteLine("'''''''''''LOADED Code - CS in" & elapsed.TotalSeconds.ToString() & "SECONDS")
                PageTransformLoaded = True
            Catch ex As Exception
                ' Walks to the innermost exception so callers see the root cause rather than its
                ' wrappers. Rethrowing it with Throw replaces that exception's original stack
                ' trace.
                Dim innerEx As Exception = ex
                While Not IsNothing(innerEx.InnerException)
                    innerEx = innerEx.InnerException
                End While
                Throw innerEx
            End Try
        End Sub

        ''' <summary>
        ''' Mirrors LoadPageTransform for the VB stylesheet MainCodeXSL.vb.xsl, with its own flag,
        ''' so loading one language never loads the other.
        ''' </summary>
        Friend Shared Sub LoadVisualBasicTransform()
            Try
                If VisualBasicTransformLoaded Then
                    Return
                End If
                Dim enableDebug As Boolean = False
                VisualBasicTransform = New XslCompiledTransform(enableDebug)
                Dim startTime As DateTime = DateTime.Now
                ' Uses the same shared TransformSettings as the C# load, so both stylesheets get
                ' the same document() and script permissions.
                VisualBasicTransform.Load(SharedUtils.GetDesignerPath("\CodeGenerator\Templates", "MainCodeXSL.vb.xsl"), TransformSettings, New XmlUrlResolver())
                Dim elapsed As TimeSpan = DateTime.Now.Subtract(startTime)
                Console.WriteLine("'''''''''''LOADED Code - VB in" & elapsed.TotalSeconds.ToString() & "SECONDS")
                VisualBasicTransformLoaded = True
            Catch ex As Exception
                Dim innerEx As Exception = ex
                While Not IsNothing(innerEx.InnerException)
                    innerEx = innerEx.InnerException
                End While
                Throw innerEx
            End Try
        End Sub

        '===========================================================================
        Public Shared Sub Configure(ByVal appFolder As String, ByVal appName As String, ByVal appNamespace As String, _
            ByVal appLanguage As System.Management.CodeLanguage, ByVal appFramework As DesignerSettings.WhichFrameworkVersion, ByVal isdEdition As ISDEditionEnum, _
            ByVal appDataAccessType As DataAccessTypeEnum, ByVal templatesPath As String)

            ' Checks run in a fixed order: folder presence and existence, name, namespace, then
            ' language, and within the language branch framework and templates folder. The first
            ' failure throws a plain Exception. isdEdition and appDataAccessType are stored
            ' without checks.
            If appFolder Is Nothing OrElse appFolder.Trim = "" Then
                Throw New Exception("The application folder " & appFolder & " cannot be empty or nothing.")
            End If
            If Directory.Exists(appFolder) = False Then
                Throw New Exception("The application folder does not exist.")
            End If
            If appName Is Nothing OrElse appName.Trim = "" Then
                Throw New Exception("The application name cannot be empty or nothing.")
            End If
            If appNamespace Is Nothing OrElse appNamespace.Trim = "" Then
                Throw New Exception("The application namespace cannot be empty or nothing.")
            End If
            ' Framework and templates are validated only for C# or VB, so an unsupported language
            ' throws before they are looked at. Framework 1.0 is rejected; only 1.1, 2.0 and 3.5
            ' pass.
            Select Case appLanguage
                Case System.Management.CodeLanguage.CSharp, System.Management.CodeLanguage.VB
                    If appFramework <> DesignerSettings.WhichFrameworkVersion.Framework11 AndAlso appFramework <> DesignerSettings.WhichFrameworkVersion.Framework20 AndAlso appFramework <> DesignerSettings.WhichFrameworkVersion.Framework35 Then
                        Throw New Exception("The framework version " & appFramework.ToString() & " is not supported.")
                    End If
                    If templatesPath Is Nothing OrElse templatesPath.Trim = "" Then
                        Throw New Exception("The templates folder cannot be empty or nothing.")
                    End If
                    If Directory.Exists(templatesPath) = False Then
                        Throw New Exception("The template folder " & templatesPath & " does not exist.")
                    End If
                    ' Reached only when every check has passed, so the shared settings are never
                    ' left half-updated.
                    ApplicationFolder = appFolder
                    ApplicationName = appName
                    ApplicationNamespace = appNamespace
                    ActiveLanguage = appLanguage
                    ActiveFrameworkVersion = appFramework
                    ActiveEdition = isdEdition
                    ActiveDataAccessType = appDataAccessType
                    TemplatesFolder = templatesPath
                Case Else
                    Throw New Exception("The language " & appLanguage.ToString & " is not supported.")
            End Select

        End Sub

        ''' <summary>
        ''' Renders in Page mode with the transform matching LanguageValue. For any other language
        ''' it returns Nothing without transforming.
        ''' </summary>
        Friend Function CodeFunctions(ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            If LanguageValue = System.Management.CodeLanguage.CSharp Then
                Return Me.TransformComponent(PageTransform, PageMode, component)
            End If
            If LanguageValue = System.Management.CodeLanguage.VB Then
                Return Me.TransformComponent(VisualBasicTransform, PageMode, component)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Unlike the ForBase and Safe variants, this leaves gClassType as the arguments currently
        ''' hold it.
        ''' </summary>
        Friend Function RenderPageControls(ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            If LanguageValue = System.Management.CodeLanguage.CSharp Then
                Return Me.TransformComponent(PageTransform, PageControlsMode, component)
            End If
            If LanguageValue = System.Management.CodeLanguage.VB Then
                Return Me.TransformComponent(VisualBasicTransform, PageControlsMode, component)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The old value is removed first because XsltArgumentList.AddParam throws on a duplicate
        ''' name and namespace. RemoveParam returns Nothing when the parameter is absent, so the
        ''' first call also works.
        ''' </summary>
        Friend Function RenderPageControlsForBase(ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            TransformArguments.RemoveParam("gClassType", "")
            TransformArguments.AddParam("gClassType", "", "base")
            If LanguageValue = System.Management.CodeLanguage.CSharp Then
                Return Me.TransformComponent(PageTransform, PageControlsMode, component)
            End If
            If LanguageValue = System.Management.CodeLanguage.VB Then
                Return Me.TransformComponent(VisualBasicTransform, PageControlsMode, component)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Same as RenderPageControlsForBase except gClassType is set to "safe". The value stays on
        ''' the instance for later calls.
        ''' </summary>
        Friend Function RenderPageControlsSafe(ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            TransformArguments.RemoveParam("gClassType", "")
            TransformArguments.AddParam("gClassType", "", "safe")
            If LanguageValue = System.Management.CodeLanguage.CSharp Then
                Return Me.TransformComponent(PageTransform, PageControlsMode, component)
            End If
            If LanguageValue = System.Management.CodeLanguage.VB Then
                Return Me.TransformComponent(VisualBasicTransform, PageControlsMode, component)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Renders in UserControl mode through the transform matching LanguageValue, and returns
        ''' Nothing for other languages.
        ''' </summary>
        Friend Function RenderUserControl(ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            If LanguageValue = System.Management.CodeLanguage.CSharp Then
                Return Me.TransformComponent(PageTransform, UserControlMode, component)
            End If
            If LanguageValue = System.Management.CodeLanguage.VB Then
                Return Me.TransformComponent(VisualBasicTransform, UserControlMode, component)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Leaves gClassType as it currently stands, like RenderPageControls.
        ''' </summary>
        Friend Function RenderUserControlControls(ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            If LanguageValue = System.Management.CodeLanguage.CSharp Then
                Return Me.TransformComponent(PageTransform, UserControlControlsMode, component)
            End If
            If LanguageValue = System.Management.CodeLanguage.VB Then
                Return Me.TransformComponent(VisualBasicTransform, UserControlControlsMode, component)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets gClassType to "base", using the same remove-then-add step, before rendering in
        ''' UserControlControls mode.
        ''' </summary>
        Friend Function RenderUserControlControlsForBase(ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            TransformArguments.RemoveParam("gClassType", "")
            TransformArguments.AddParam("gClassType", "", "base")
            If LanguageValue = System.Management.CodeLanguage.CSharp Then
                Return Me.TransformComponent(PageTransform, UserControlControlsMode, component)
            End If
            If LanguageValue = System.Management.CodeLanguage.VB Then
                Return Me.TransformComponent(VisualBasicTransform, UserControlControlsMode, component)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets gClassType to "safe" before rendering in UserControlControls mode; later renders on
        ''' this instance inherit it.
        ''' </summary>
        Friend Function RenderUserControlControlsSafe(ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            TransformArguments.RemoveParam("gClassType", "")
            TransformArguments.AddParam("gClassType", "", "safe")
            If LanguageValue = System.Management.CodeLanguage.CSharp Then
                Return Me.TransformComponent(PageTransform, UserControlControlsMode, component)
            End If
            If LanguageValue = System.Management.CodeLanguage.VB Then
                Return Me.TransformComponent(VisualBasicTransform, UserControlControlsMode, component)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Renders in IUserControl mode. gClassType is not touched, so it carries whatever an
        ''' earlier call left.
        ''' </summary>
        Friend Function RenderIUserControl(ByVal component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition) As String
            If LanguageValue = System.Management.CodeLanguage.CSharp Then
                Return Me.TransformComponent(PageTransform, IUserControlMode, component)
            End If
            If LanguageValue = System.Management.CodeLanguage.VB Then
                Return Me.TransformComponent(VisualBasicTransform, IUserControlMode, component)
            End If
            Return Nothing
        End Function

    End Class

End Namespace
