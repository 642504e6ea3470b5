Imports System.IO
Imports System.Threading
Imports GalvaVik.Designer

Namespace DesignerUI
    ''' <summary>
    ''' Worker of the Application Information step: runs the wizard's apply delegate
    ''' (WizardHelpers.ApplyDelegate) with the step's values. For a new application it creates the
    ''' application folder from the project template of the chosen code language and framework,
    ''' with the chosen page style (the installed default until the Page Style step is passed),
    ''' and writes its AppInfo.xml; for the open one it writes the changed information to its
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
                Dim isEditMode As Boolean = (_AppWizard.Mode = AppWizard.EditMode.EditAppliction)
                Dim settings As AppInfoSettings = Nothing
                Dim theme As String = _AppWizard.SelectedTheme
                If isEditMode Then
                    settings = AppInfoSettings.Current
                    If theme Is Nothing OrElse theme = "" Then theme = settings.GetOptionString("Theme", Nothing, "")
                End If
                If theme Is Nothing OrElse theme = "" Then theme = SharedUtils.GetDefaultThemeName()
                Dim done As New AutoResetEvent(False)
                WizardHelpers.ApplyDelegate.Invoke(isEditMode, infoStep.AppName, infoStep.AppNameSpace, _AppWizard.DirectoryName, infoStep.VirtualDirectoryName, infoStep.AppCodeLang, theme, _
                    infoStep.Formatting, infoStep.Messages, CBool(infoStep.IsRightToLeftLanguage), infoStep.FrameworkVersion, infoStep.Compiler, infoStep.GenerateStoredProcedures, _
                    infoStep.MultiLingual, infoStep.SelectedLanguages, done, settings)
            Catch ex As Exception
                _Status = False
                errors.Add("There was an error creating the application. The error was " & ex.Message)
            End Try
            ReportProcessingDone(errors)
        End Sub
    End Class
End Namespace
