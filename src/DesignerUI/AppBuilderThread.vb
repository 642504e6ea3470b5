' Runs an application build for the wizard's finish step. Start shows the message window
' automatically, clears the output area and marks a build as in progress before handing over to
' the base Start. Process gathers the build inputs from the wizard: name, namespace, folder,
' formatting, messages, selected tables and the schema and predefined-page managers.
Namespace DesignerUI

Public Class AppBuilderThread
    Inherits BaseAppWizardThread

    Public Sub New(ByVal appWizard As AppWizard, ByVal wizardStep As FinishStep)
        _AppWizard = appWizard
        _WizardStep = wizardStep
    End Sub

    Public Overrides Sub Start()
        Dim mainForm As GalvaVik.DesignerUI.Main.MainForm = GalvaVik.DesignerUI.Main.MainForm.Instance
        mainForm.statusManager.AutoShowMessageWindow = True
        mainForm.objOutputArea.Clear()
        ContextManager.SetBuildInProgress()
        MyBase.Start()
    End Sub

    Protected Overrides Sub Process()
        Dim projectFolder As String
        Dim appNameSpace As String
        Dim appName As String
        Dim formating As String

        ' A build counts as incremental only when the wizard is in its EditAppliction mode.
        Dim isIncrementalBuild As Boolean = (Me.AppWizard.Mode = GalvaVik.DesignerUI.AppWizard.EditMode.EditAppliction)

        appName = Me.AppWizard.AppName
        appNameSpace = Me.AppWizard.AppNameSpace
        projectFolder = Me.AppWizard.DirectoryName
        formating = Me.AppWizard.Formatting
        Dim messages As String = Me.AppWizard.Messages

        Dim selectedTables As GalvaVik.Designer.SchemaManagement.XmlTableDefinition() = Me.AppWizard.GetSelectedTableDefinitions()
        Dim schemaMgr As GalvaVik.Designer.SchemaManagement.SchemaManager = Me.AppWizard.SchemaMgr
        Dim predefinedMgr As GalvaVik.Designer.PredefinedPageManger = Me.AppWizard.PredefinedMgr

        Dim scanner As GalvaVik.Designer.PreDefinedPageScanner = Nothing
        Try
        Catch ex As Exception
            ' Any exception sets the thread's status to False.
            _Status = False
        End Try
    End Sub

End Class

End Namespace
