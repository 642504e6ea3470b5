Option Strict On
Option Explicit On
Imports System.Xml
Imports BaseClasses.Utils
Imports GalvaVik.Designer.ComponentDefinitions

Namespace Designer.CodeGenerator

    Partial Friend Class ComponentCodeGenerator
        Inherits ControlGenerator

        Friend ComponentList As New ArrayList 'In one aspx, there will be multiple layered componetns on view.
        Friend FileName As String
        Friend IsCached As Boolean = False
        Friend IsEnabled As Boolean = True
        Friend LastModified As DateTime = DateTime.MinValue
        Friend CurrentDefinition As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
        Friend CurrentDefinitionElement As System.Xml.XmlElement
        Friend PrimaryContext As TableDefinitionLoader = Nothing
        Friend Const FirstSectionName As String = "Section 1"
        Friend Const SecondSectionName As String = "Section 2"

        Friend Shared RepeaterCache As New Hashtable(10)

        Private ReadOnly Property GeneratedCode() As String
            Get
                Return "Generated Code"
            End Get
        End Property

        Private Property CurrentComponents() As ArrayList
            Get
                Return ComponentList
            End Get
            Set(ByVal value As ArrayList)
                ComponentList = value
            End Set
        End Property

        Protected Overrides Property OutputPath() As String
            Get
                If MyBase.OutputPath Is Nothing OrElse MyBase.OutputPath.Trim() = "" Then
                    Me.OutputPath = Me.GetFullyResolvedComponentPathName()
                End If
                Return MyBase.OutputPath
            End Get
            Set(ByVal value As String)
                MyBase.OutputPath = value
            End Set
        End Property

        Friend Shared Function GetRepeaterName(ByVal componentName As String) As String
            Dim componentNameUC As String = StringUtils.InvariantUCase(componentName)
            If Not RepeaterCache.Contains(componentNameUC) Then
                Dim componentWebControlClassName As String = componentName + "Repeater"
                RepeaterCache.Add(componentNameUC, componentWebControlClassName)
                Return componentWebControlClassName
            End If
            Return DirectCast(RepeaterCache(componentNameUC), String)

        End Function

        Private Shared Sub ClearRepeaterCache()
            RepeaterCache.Clear()
        End Sub

        Protected Overridable Function GetXmlFileName() As String
            Dim visualBasicName As String = Me.GetAspxFileName()
            Dim aspxClassName As New System.Text.StringBuilder(visualBasicName)
            If visualBasicName.EndsWith(".html") Then
                aspxClassName.Replace(".html", ".xml")
            ElseIf visualBasicName.EndsWith(".htm") Then
                aspxClassName.Replace(".htm", ".xml")
            End If
            Return aspxClassName.ToString
        End Function

        Friend Overridable Function SetGenerationTime(ByVal componentCdfModifyTime As DateTime) As Integer
            LastModified = componentCdfModifyTime
            If Me.CodeFilesExist() Then
                Return 3
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Generate the various code modules for the component.
        ''' </summary>
        Friend Overridable Function CreateGeneratedItems(ByVal onEntry As DateTime, ByVal generator As XslCodeGenerator, ByVal messageHandler As MessageHandler, ByVal incrementHandler As GenerationUtilities.ProgressIncrementHandler) As IList
            ClearRepeaterCache()
            Dim frameworkCurrentSetting As DesignerSettings.WhichFrameworkVersion
            Dim componentFiles As IList = New ArrayList
            Me.LastModified = onEntry
            frameworkCurrentSetting = AppInfoSettings.Current.GetFrameworkFromString()

            Select Case frameworkCurrentSetting
                Case DesignerSettings.WhichFrameworkVersion.v3
                    Me.GenerateAll(componentFiles, generator, messageHandler, incrementHandler)
                Case Else
                    Me.GenerateComponentFiles(componentFiles, generator, messageHandler, incrementHandler)
            End Select

            Return componentFiles
        End Function

        Protected Overridable Sub AddRegisterDirectives()
            'Add the namespace to tagprefix mappings for this aspx page.
            Dim assemblyName As String
            Dim baseNamespace As String = Me.ApplicationClassName
            assemblyName = DesignerContext.GetApplicationShortName()

            Me.AspxTextWriter.AddDirective("<%@ Register Tagprefix=""BaseClasses"" Namespace=""BaseClasses.Web.UI.WebControls"" Assembly=""BaseClasses"" %>")
            Dim compRegSB As New System.Text.StringBuilder(Me.GetRegisterDirective())
            compRegSB.Replace("${TagPrefix}", "Selectors")
            compRegSB.Replace("${NameSpace}", baseNamespace)
            compRegSB.Replace("${Assembly}", assemblyName)
            Me.AspxTextWriter.AddDirective(compRegSB.ToString())
            If Me.IsComponentSectionLevel() Then
                compRegSB = New System.Text.StringBuilder(Me.GetRegisterDirective())
                compRegSB.Replace("${TagPrefix}", DesignerContext.GetApplicationShortName())
                compRegSB.Replace("${NameSpace}", baseNamespace + ".UI.Controls." + Me.GetBaseName())
                compRegSB.Replace("${Assembly}", assemblyName)
                Me.AspxTextWriter.AddDirective(compRegSB.ToString())
            End If
        End Sub

        ''' <summary>
        ''' Adds the AJAX register directive for framework versions that support it.
        ''' </summary>
        Protected Overridable Sub AddAjaxDirective()
            If AppInfoSettings.Current.GetFrameworkFromString() <> DesignerSettings.WhichFrameworkVersion.v1_0 Then
                If AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.v1_1 Then
                    Exit Sub
                End If

                Dim registerDirective As New System.Text.StringBuilder(Me.GetAjaxDirective())

                If registerDirective IsNot Nothing Then
                    Me.AspxTextWriter.AddDirective(registerDirective.ToString)
                End If
            End If
        End Sub

        Protected Overridable Sub AddAllDirectives()
            Me.PrepareOutput()
            Me.AddRegisterDirectives()
            Me.AddAjaxDirective()
        End Sub

        Protected Overridable Sub WriteXmlText(ByVal componentRepeaterNode As System.Xml.XmlText, Optional ByRef isContainedInTable As Boolean = False)
            Me.AspxTextWriter.Write(componentRepeaterNode.Value)
        End Sub

        Protected Overridable Sub OnInitialize()

        End Sub

        Private Function GetNamespaceMappedValue(ByVal baseName As String, ByVal appNameSpace As String, ByVal controlSafeClassName As String) As String
            Dim mappedValue As String
            mappedValue = baseName.Replace("${AppNameSpace}", appNameSpace)
            mappedValue = mappedValue.Replace("${ControlSafeClassName}", controlSafeClassName)
            Return mappedValue
        End Function

        Protected Sub GenerateAll(ByVal componentFiles As IList, ByVal generator As XslCodeGenerator, ByVal messageHandler As MessageHandler, ByVal incrementHandler As GenerationUtilities.ProgressIncrementHandler)
            Me.GenerateComponentFiles(componentFiles, generator, messageHandler, incrementHandler)
        End Sub

        ''' <summary>
        ''' Fills up the component files list and clears the cached entries of the generated files.
        ''' </summary>
        Protected Sub GenerateComponentFiles(ByVal componentFiles As IList, ByVal generator As XslCodeGenerator, ByVal messageHandler As MessageHandler, ByVal incrementHandler As GenerationUtilities.ProgressIncrementHandler)
            generator.ComponentFile = Me.GetComponentFileName()
            Me.GenerateMarkupFile(componentFiles, generator, messageHandler, incrementHandler)
            Me.GenerateCodeBehindFile(componentFiles, generator, messageHandler, incrementHandler)
            Me.GenerateSafeClassFile(componentFiles, generator, messageHandler, incrementHandler)
            Me.GenerateDependentFiles(componentFiles, messageHandler, incrementHandler)
            Dim xmlFile As String
            Dim customControlsPath As String = DesignerUtilities.GetCustomControlsPath(generator.ComponentFile)
            Dim codeFile As String
            If AppInfoSettings.Current.GetCodeLanguageFromString() = System.Management.CodeLanguage.CSharp Then
                codeFile = generator.ComponentFile + ".cs"
            Else
                codeFile = generator.ComponentFile + ".vb"
            End If
            ' The component's path up to the first dot of its file name.
            Dim componentBase As String = generator.ComponentFile.Substring(0, generator.ComponentFile.IndexOf(".", generator.ComponentFile.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1))
            xmlFile = componentBase + ".xml"
            Dim htmlFile As String = componentBase + ".html"
            DesignerCache.RemoveComponentDefinition(xmlFile)
            DesignerCache.RemoveCachedFile(xmlFile)
            DesignerCache.RemoveCachedFile(codeFile)
            DesignerCache.RemoveCachedFile(customControlsPath)
            DesignerCache.RemoveLayoutDefinition(htmlFile)
        End Sub

        Friend Overridable Function LoadComponent(ByVal componentName As String) As ControlGenerator
            Dim referencedComponent As ControlGenerator
            Dim componentElement As System.Xml.XmlElement = Me.FindComponentElement(componentName)
            If IsNothing(componentElement) Then
                Return Nothing
            End If

            referencedComponent = Me.CreateFromElement(componentElement)
            Return referencedComponent

        End Function

        Friend Overridable Function BuildNameFromPath(ByVal aspxFilePath As String) As String
            If Len(aspxFilePath) < 1 Then
                Return Nothing
            End If
            Dim pathNameComponents As String() = aspxFilePath.Split(".".ToCharArray())
            Dim pathNameComponentsList As New ArrayList(pathNameComponents.Length)

            For i As Integer = 0 To pathNameComponents.Length - 1
                If i = 0 Then
                    pathNameComponentsList.Add(GeneratedFileHelper.RemoveSpacesAndGetUCCSFromSentence(pathNameComponents(i)))
                Else
                    pathNameComponentsList.Add(pathNameComponents(i))
                End If
            Next i

            Return Me.ResolveQualifiedName(pathNameComponentsList)
        End Function

        Protected Overridable Function ResolveQualifiedName(ByVal pathNameComponentsList As ArrayList) As String
            Dim firstPart As String = GeneratedFileHelper.NormalizeName(CStr(pathNameComponentsList(0)))

            Select Case firstPart
                Case "Self", "Page"
                    If pathNameComponentsList.Count = 1 Then
                        Return CStr(pathNameComponentsList(0))
                    End If
                    Return Nothing
            End Select

            Dim firstComp As ControlGenerator = Me.LoadComponent(firstPart)
            If IsNothing(firstComp) Then
                Return Nothing
            ElseIf Not firstComp.IsContainedInPanel() Then
                Return Nothing
            ElseIf firstComp.IsMultiRecord() Then
                Return Nothing
            End If

            If pathNameComponentsList.Count > 1 AndAlso TypeOf firstComp Is ComponentCodeGenerator Then
                Dim childComponent As ComponentCodeGenerator = DirectCast(firstComp, ComponentCodeGenerator)
                Dim firstCompName As String = CStr(pathNameComponentsList(0))
                If pathNameComponentsList.Count > 1 Then
                    Dim pathNameComponentsListWithoutFirst As New ArrayList(pathNameComponentsList.Count - 1)
                    pathNameComponentsListWithoutFirst.AddRange(pathNameComponentsList)
                    pathNameComponentsListWithoutFirst.RemoveAt(0)
                    Dim childCompName As String = childComponent.ResolveQualifiedName(pathNameComponentsListWithoutFirst)
                    If Len(childCompName) < 1 Then
                        Return Nothing
                    End If
                    firstCompName = firstCompName + "." + childCompName
                End If
                Return firstCompName
            ElseIf pathNameComponentsList.Count = 1 Then
                Return CStr(pathNameComponentsList(0))
            End If

            Return Nothing
        End Function

        Protected Overridable Function HasDefinition() As Boolean
            If IsNothing(Me.ControlBean) Then
                Return False
            End If
            Return True
        End Function

        Protected Overridable Property ComponentCdf() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
            Get
                Return CurrentDefinition
            End Get
            Set(ByVal value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
                CurrentDefinition = value
            End Set
        End Property

        Protected Overridable Property ComponentRepeaterElement() As System.Xml.XmlElement
            Get
                Return CurrentDefinitionElement
            End Get
            Set(ByVal value As System.Xml.XmlElement)
                CurrentDefinitionElement = value
            End Set
        End Property

        ''' <summary>The root of a layout (a user control's) writes the layout's tags.</summary>
        Friend Overrides Function IsContainer() As Boolean
            Return m_Element IsNot Nothing AndAlso m_Element Is m_Element.OwnerDocument.DocumentElement
        End Function

        Friend Overridable Function GetComponentFileType() As GeneratedFileHelper.GeneratedFileType
            Return GeneratedFileHelper.GeneratedFileType.Component
        End Function
        Friend Overridable Function GetGeneratedClassFileType() As GeneratedFileHelper.GeneratedFileType
            Return GeneratedFileHelper.GeneratedFileType.ComponentGeneratedClass
        End Function
        Friend Overridable Function GetSafeClassFileType() As GeneratedFileHelper.GeneratedFileType
            Return GeneratedFileHelper.GeneratedFileType.ComponentSafeClass
        End Function

        Friend Overridable Function GetGeneratedFileName() As String
            Return GeneratedFileHelper.InvariantLCaseFirstLetter(Me.GetFullyResolvedComponentPathName())
        End Function

        Friend Overridable Function GetBaseName() As String
            Return Me.GetFullyResolvedComponentPathName()
        End Function

        Friend Overridable Function GetInterfaceName() As String
            Return "I" + Me.GetBaseName()
        End Function

        Friend Overridable Function GetControlDirective() As String
            If AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.v3 OrElse AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.v2 Then
                Return "<%@ Control Language=""${CodeLanguage}"" AutoEventWireup=""false"" CodeFile=""${CodeBehindFile}"" Inherits=""${AppNameSpace}.${SafeClassName}"" %>"
            Else
                Return "<%@ Control Language=""${CodeLanguage}"" TargetSchema='http://schemas.microsoft.com/intellisense/ie5' AutoEventWireup=""false"" CodeBehind=""${CodeBehindFile}"" Inherits=""${AppNameSpace}.${SafeClassName}"" %>"
            End If
        End Function

        Friend Overridable Function DesignerFiles() As String
            If AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.v3 OrElse _
                      AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.v2 Then
                Return "<%@ Page Language=""${CodeLanguage}"" EnableEventValidation=""false"" AutoEventWireup=""false"" CodeFile=""${CodeBehindFile}"" Culture=""${CultureName}"" Inherits=""${AppNameSpace}.${SafeClassName}"" %>"

            End If

            Return "<%@ Page Language=""${CodeLanguage}"" AutoEventWireup=""false"" Codebehind=""${CodeBehindFile}"" Inherits=""${AppNameSpace}.${SafeClassName}"" %>"
        End Function

        Friend Overridable Function GetRegisterDirective() As String
            If AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.v3 OrElse AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.v2 Then
                Return "<%@ Register Tagprefix=""${TagPrefix}"" Namespace=""${NameSpace}"" %>" + vbCrLf
            Else
                Return "<%@ Register Tagprefix=""${TagPrefix}"" Namespace=""${NameSpace}"" Assembly=""${Assembly}"" %>" + vbCrLf
            End If

        End Function

        Friend Overridable Function GetAjaxDirective() As String
            Dim frameworkVersion As DesignerSettings.WhichFrameworkVersion = AppInfoSettings.Current.GetFrameworkFromString()
            If frameworkVersion = DesignerSettings.WhichFrameworkVersion.v3 OrElse frameworkVersion = DesignerSettings.WhichFrameworkVersion.v2 Then
                Return "<%@ Register Assembly=""AjaxControlToolkit"" Namespace=""AjaxControlToolkit"" TagPrefix=""asp"" %>"
            End If
            Return Nothing
        End Function


        Friend Overrides Function ResolveRoot() As ComponentCodeGenerator
            If Me.HasDefinition() Then
                Return MyBase.ResolveRoot()
            End If
            Return Me
        End Function

        Friend Overrides Function GetFilePath() As String
            Return Me.GetAspxFileName(Me.OutputPath)
        End Function

        Friend Overrides Function GetPrimaryContext() As TableDefinitionLoader
            If IsNothing(Me.PrimaryContext) Then
                Me.PrimaryContext = DesignerCache.GetTableLoader("primary")
            End If
            Return Me.PrimaryContext
        End Function

        Private Sub PrintMessageIfNeeded(ByVal delegateForMessaging As MessageHandler, ByVal messageKey As String, ByVal messageLevel As MessageHub.MessageLevel, ByVal messagepriority As MessageHub.MessagePriority)
            If delegateForMessaging IsNot Nothing Then
                delegateForMessaging.Invoke(Nothing, New StatusMessageEventArgs(messageKey, messageLevel, messagepriority))
            End If
        End Sub
    End Class
End Namespace
