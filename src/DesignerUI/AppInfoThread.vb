Imports System.IO
Imports GalvaVik.Designer

Namespace DesignerUI
    ''' <summary>
    ''' Worker of the Application Information step. For a new application it creates the
    ''' application folder from the project template of the chosen code language and framework
    ''' and writes its AppInfo.xml; for an open one it writes the changed information to its
    ''' AppInfo.xml. The outcome goes back to the step's ProcessingDone.
    ''' </summary>
    Public Class AppInfoThread
        Inherits BaseAppWizardThread

        Public Sub New(ByVal appWizard As AppWizard, ByVal wizardStep As ApplicationInfoStep)
            _AppWizard = appWizard
            _WizardStep = wizardStep
        End Sub

        Protected Overrides Sub Process()
            Dim errors As New ArrayList()
            Dim infoStep As ApplicationInfoStep = CType(_WizardStep, ApplicationInfoStep)
            Try
                Dim appDirectory As String = _AppWizard.DirectoryName
                Dim settings As AppInfoSettings
                If _AppWizard.Mode = AppWizard.EditMode.NewApplication Then
                    settings = AppInfoSettings.GetApplicationSettings(appDirectory)
                    SetOptions(settings, infoStep, appDirectory)
                    Dim format As ApplicationProjectBuilder.ProjectFileFormatValue = ApplicationProjectBuilder.MapFrameworkToFormat(infoStep.FrameworkVersion)
                    ApplicationProjectBuilder.CreateProject(infoStep.AppName, infoStep.AppNameSpace, infoStep.AppCodeLang, format, appDirectory, _
                        DesignerUtilities.GetProjectTemplatePath(infoStep.AppCodeLang, format))
                Else
                    settings = AppInfoSettings.Current
                    SetOptions(settings, infoStep, appDirectory)
                End If
                settings.SaveAppSettings()
            Catch ex As Exception
                _Status = False
                errors.Add("There was an error creating the application. The error was " & ex.Message)
            End Try
            ReportProcessingDone(errors)
        End Sub

        Private Sub SetOptions(ByVal settings As AppInfoSettings, ByVal infoStep As ApplicationInfoStep, ByVal appDirectory As String)
            settings.SetOptionValue("Name", infoStep.AppName, Nothing)
            settings.SetOptionValue("Namespace", infoStep.AppNameSpace, Nothing)
            settings.SetOptionValue("Directory", appDirectory, Nothing)
            settings.SetOptionValue("VirtualDirectory", infoStep.VirtualDirectoryName, Nothing)
            settings.SetOptionValue("CodeLanguage", infoStep.AppCodeLang.ToString(), Nothing)
            settings.SetOptionValue("FrameworkVersion", infoStep.FrameworkVersion.ToString(), Nothing)
            settings.SetOptionValue("GenerateStoredProcedures", infoStep.GenerateStoredProcedures.ToString(), Nothing)
        End Sub
    End Class
End Namespace
