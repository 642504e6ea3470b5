Imports System.Management
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Licensing

Namespace DesignerUI
    Partial Friend Class ApplicationSettingsStep

        ''' <summary>
        ''' Fills the step from the application. When the wizard edits one, its name, folder and
        ''' namespace are shown read-only; a new one gets a new name, its folder under the default
        ''' folder and the name as namespace. Code language, framework and SQL generation follow the
        ''' application's settings.
        ''' </summary>
        Private Sub projectInfoStep_ShowStep()
            Dim parentWizard As AppWizard = TryCast(Me.Wizard, AppWizard)
            _isEditing = parentWizard IsNot Nothing AndAlso parentWizard.Mode = AppWizard.EditMode.EditAppliction
            If _isEditing Then
                _appName = ApplicationFunctions.GetApplicationName
                _appDirectory = CommonUtils.GetApplicationPath("", "")
                _appNamespace = ApplicationFunctions.GetApplicationNamespace
                _virtualDirectory = ApplicationFunctions.GetApplicationVirtualDirectory
            Else
                _appName = AppWizardUtils.GetNewApplicationName
                _appNamespace = _appName
                _appDirectory = DesignerSettings.Current.Defaultdirectory
                If Not _appDirectory.EndsWith("\") AndAlso Not _appDirectory.EndsWith("/") Then
                    _appDirectory &= "\"
                End If
                _appDirectory &= _appName
                _virtualDirectory = _appName
            End If
            txtAppName.Text = _appName
            txtAppDirectory.Text = _appDirectory
            txtAppNamespace.Text = _appNamespace
            txtAppVirtualDirectory.Text = _virtualDirectory
            tbxAppNameVal.Text = _appName
            tbxAppDirectoryVal.Text = _appDirectory
            lblAppNameSpaceVal.Text = _appNamespace
            txtAppName.Visible = Not _isEditing
            txtAppDirectory.Visible = Not _isEditing
            txtAppNamespace.Visible = Not _isEditing
            btnBrowseFolder.Visible = Not _isEditing
            tbxAppNameVal.Visible = _isEditing
            tbxAppDirectoryVal.Visible = _isEditing
            lblAppNameSpaceVal.Visible = _isEditing

            setCompilerUI(DesignerApplicationSettings.Current.CodeLanguage)
            rbtn35.Checked = (DesignerApplicationSettings.Current.FrameworkVersion = DesignerSettings.WhichFrameworkVersion.V3_5)
            rbtn20.Checked = Not rbtn35.Checked
            ' Stored procedures are preselected only when the saved setting and the license both
            ' allow them.
            If DesignerApplicationSettings.Current.GenerateStoredProcedures AndAlso LicenseManager.IsFeatureEnabled(LicenseManager.Features.StoredProcedure) Then
                rbtnStoredProcedures.Checked = True
            Else
                rbtnInline.Checked = True
            End If
        End Sub

    End Class

    Partial Friend Class EditModeStep

        ''' <summary>The group boxes keep their left margin and take the step's width.</summary>
        Private Sub PageSizeChanged(ByVal sender As Object, ByVal e As EventArgs)
            gbxApplication.Width = Math.Max(0, Me.ClientSize.Width - 2 * gbxApplication.Left)
            gbxAdvancedSettings.Width = Math.Max(0, Me.ClientSize.Width - 2 * gbxAdvancedSettings.Left)
        End Sub

    End Class
End Namespace
