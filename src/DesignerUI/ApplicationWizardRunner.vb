' Carries the settings gathered by the application wizard and hands some of them to AppCreator,
' which builds the application. The constructor only copies its arguments into the Friend fields.
' CreateApplication then builds an AppCreator from these values: the creation flag, wizard state,
' processor, table and page-template lists, the build and error callbacks, the progress dialog and
' the run-after-create flag. It then calls performApplicationCreation. _wizardState and _processor
' are not set by the constructor, so whatever a caller assigns to them before CreateApplication is
' what AppCreator receives.
Imports GalvaVik.Designer

Namespace DesignerUI
    Friend Class ApplicationWizardRunner
        ' Fields
        Friend _creatingNewApp As Boolean
        Friend _appWiz As AppWizard
        Friend _appName As String
        Friend _appNameSpace As String
        Friend _directoryName As String
        Friend _virtualDirectoryName As String
        Friend _codeLanguage As System.Management.CodeLanguage
        Friend _frameworkVersion As GalvaVik.Designer.DesignerSettings.WhichFrameworkVersion
        Friend _formatting As String
        Friend _messages As String
        Friend _isRightToLeft As Boolean
        Friend _compilerValue As GalvaVik.Designer.DesignerSettings.WhichCompilerValue
        Friend _generateStoredProcedures As Boolean
        Friend _multiLingual As Boolean
        Friend _selectedLanguages As ArrayList
        Friend _theme As String
        ''' <summary>
        ''' Like _processor below, this is never assigned in this class; unless a caller sets it
        ''' before CreateApplication, AppCreator receives Nothing.
        ''' </summary>
        Friend _wizardState As GalvaVik.Designer.Schema.ApplicationDataCache
        Friend _processor As Checksums
        Friend _tablesToProcess As ArrayList
        Friend _pageTemplates As ButtonActionCatalog()
        Friend _finalWork As AppWizard.BuildRequestHandler
        Friend _showErrorMsg As AppWizard.ErrorsHandler
        Friend _updateAppInfoForEditMode As AppWizard.FrameworkChangedHandler
        Friend _processThemeChange As ThemeWizardStep.BuildDialogHandler
        Friend _runAfterCreate As Boolean
        Friend _buildDialog As BuildProgressForm

        ' Methods
        Friend Sub New(ByVal creatingNewApp As Boolean, ByVal appWiz As AppWizard, ByVal newCodeLang As System.Management.CodeLanguage, ByVal newFramework As GalvaVik.Designer.DesignerSettings.WhichFrameworkVersion, ByVal appName As String, ByVal appNameSpace As String, ByVal directoryName As String, _
         ByVal virtualDirectoryName As String, ByVal formatting As String, ByVal messages As String, ByVal isRightToLeftLanguage As Boolean, ByVal compiler As GalvaVik.Designer.DesignerSettings.WhichCompilerValue, ByVal generateStoredProcedures As Boolean, ByVal multiLingual As Boolean, ByVal selectedLanguages As ArrayList, ByVal theme As String, ByVal tablesToProcessList As ArrayList, _
         ByVal pageTemplatesToCreate As ButtonActionCatalog(), ByVal processThemeChange As ThemeWizardStep.BuildDialogHandler, ByVal finalWork As AppWizard.BuildRequestHandler, ByVal showErrorMsg As AppWizard.ErrorsHandler, ByVal updateAppInfoForEditMode As AppWizard.FrameworkChangedHandler, ByVal buildDlg As BuildProgressForm, ByVal run As Boolean)

            ' Each argument is stored as is; the ArrayLists and the template array are kept by
            ' reference, so changes the caller makes to them later are seen when CreateApplication
            ' runs.
            Me._creatingNewApp = creatingNewApp
            Me._appWiz = appWiz
            Me._codeLanguage = newCodeLang
            Me._frameworkVersion = newFramework
            Me._appName = appName
            Me._appNameSpace = appNameSpace
            Me._directoryName = directoryName
            Me._virtualDirectoryName = virtualDirectoryName
            Me._formatting = formatting
            Me._messages = messages
            Me._isRightToLeft = isRightToLeftLanguage
            Me._compilerValue = compiler
            Me._generateStoredProcedures = generateStoredProcedures
            Me._multiLingual = multiLingual
            Me._selectedLanguages = selectedLanguages
            Me._tablesToProcess = tablesToProcessList
            Me._pageTemplates = pageTemplatesToCreate
            Me._theme = theme
            Me._finalWork = finalWork
            Me._showErrorMsg = showErrorMsg
            Me._updateAppInfoForEditMode = updateAppInfoForEditMode
            Me._processThemeChange = processThemeChange
            Me._buildDialog = buildDlg
            Me._runAfterCreate = run
        End Sub 'New

        Friend Sub CreateApplication()
            ' Any exception from constructing AppCreator or from the creation itself ends here. It
            ' is shown to the user and not rethrown, so the caller of CreateApplication gets no
            ' sign of failure.
            Try
                Dim wizProcess As New AppCreator(_creatingNewApp, _wizardState, _processor, _tablesToProcess, _pageTemplates, _finalWork, _buildDialog, _showErrorMsg, _appWiz, _runAfterCreate)
                wizProcess.performApplicationCreation()
            Catch e As Exception
                ' The message has a Nothing owner and includes only e.Message, so inner exceptions
                ' and the stack trace are not shown.
                DesignerUtilities2.ShowMessage(Nothing, "Application Wizard", "There was an error creating the application. The error was " & e.Message)
            End Try
        End Sub 'CreateApplication

        ''' <summary>
        ''' Forwards a status message to logFunc with a Nothing sender; when logFunc is Nothing the
        ''' message is dropped.
        ''' </summary>
        Private Shared Sub msgBox(ByRef logFunc As SectionHandler, ByVal msg As String, ByVal level As GalvaVik.Designer.MessageHub.MessageLevel, ByVal priority As GalvaVik.Designer.MessageHub.MessagePriority)
            If logFunc IsNot Nothing Then
                logFunc.Invoke(Nothing, New StatusMessageEventArgs(msg, level, priority))
            End If
        End Sub 'msgBox

    End Class 'ApplicationWizardRunner
End Namespace
