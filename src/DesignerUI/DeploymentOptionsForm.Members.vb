Imports GalvaVik.Designer

Namespace DesignerUI
    Partial Friend Class DeploymentOptionsForm

        ''' <summary>
        ''' Fills the assembly information from the application's AssemblyInfo file and the folder
        ''' from the application's DefaultDeploymentFolder option.
        ''' </summary>
        Private Sub DeploymentOptionsForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Me.IsUpdating = True
            Me.ProjectField = New ProjectModel()
            Me.ProductTextBoxField.Text = Me.ProjectField.Product
            Me.VersionTextBoxField.Text = Me.ProjectField.AssemblyVersion
            Me.CompanyTextBoxField.Text = Me.ProjectField.Company
            Me.DescriptionTextBoxField.Text = Me.ProjectField.Description
            Me.CopyrightTextBoxField.Text = Me.ProjectField.Copyright
            Me.TrademarkTextBoxField.Text = Me.ProjectField.Trademark
            Me.FolderTextBoxField.Text = CStr(AppInfoSettings.Current.GetOptionValue("DefaultDeploymentFolder", Nothing))
            Me.IsUpdating = False
            Me.IsModified = False
            UpdateControlStates()
        End Sub

        ''' <summary>
        ''' Checks the folder and the version (a trailing ".*" is kept as it is), writes the
        ''' assembly information and the folder, then prepares the deployment files.
        ''' </summary>
        Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim folder As String = Me.FolderTextBoxField.Text.Trim()
            If Not IsValidDeploymentFolder(folder) Then
                Me.DialogResult = DialogResult.None
                Return
            End If
            Dim version As String = Me.VersionTextBoxField.Text.Trim()
            Dim wildcard As Boolean = version.EndsWith(".*")
            If wildcard Then version = version.Substring(0, version.Length - 2)
            Dim parts As String() = version.Split("."c)
            If Not IsValidVersion(parts) Then
                MessageBox.Show("The version must be major.minor.build, with major and minor from 0 to 255 and build from 0 to 65534.", "Version", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.DialogResult = DialogResult.None
                Return
            End If
            version = JoinVersion(parts)
            If wildcard Then version &= ".*"

            Dim oldProduct As String = Me.ProjectField.Product
            Me.ProjectField.Product = Me.ProductTextBoxField.Text
            Me.ProjectField.AssemblyVersion = version
            Me.ProjectField.Company = Me.CompanyTextBoxField.Text
            Me.ProjectField.Description = Me.DescriptionTextBoxField.Text
            Me.ProjectField.Copyright = Me.CopyrightTextBoxField.Text
            Me.ProjectField.Trademark = Me.TrademarkTextBoxField.Text
            Me.ProjectField.SaveChanges()
            If oldProduct <> "" AndAlso oldProduct <> Me.ProductTextBoxField.Text Then
                ApplicationProjectBuilder.UpdateProductName(oldProduct, Me.ProductTextBoxField.Text)
            End If
            AppInfoSettings.Current.SetOptionValue("DefaultDeploymentFolder", folder, Nothing)

            ApplyInstallerSetting(Me.GenerateMsiInstallerCheckBoxField.Checked)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Using dialog As New FolderBrowserDialog()
                dialog.SelectedPath = Me.FolderTextBoxField.Text
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    Me.FolderTextBoxField.Text = dialog.SelectedPath
                    Me.IsModified = True
                End If
            End Using
        End Sub

        Private Sub GenerateMsiInstallerCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Me.IsUpdating Then Return
            Me.IsModified = True
            UpdateControlStates()
        End Sub

        Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            HelpLauncher.ShowHelpTopic(Me, "DeploymentOptions")
        End Sub

        ''' <summary>The web deployment project and the MSI installer project in the chosen folder.</summary>
        Private Sub PrepareVs2008Installer()
            ApplicationProjectBuilder.PrepareDeploymentFiles(True, Me.FolderTextBoxField.Text.Trim())
            ApplicationProjectBuilder.UpdateInstallerProperties()
        End Sub

        ''' <summary>
        ''' The application's own deployment project, from its project templates, and the web
        ''' deployment project and MSI installer project in the chosen folder, where the installer
        ''' of a 2.0 application is looked for.
        ''' </summary>
        Private Sub PrepareVs2005Installer()
            ApplicationProjectBuilder.SetupDeploymentProject()
            ApplicationProjectBuilder.PrepareDeploymentFiles(True, Me.FolderTextBoxField.Text.Trim())
            ApplicationProjectBuilder.UpdateInstallerProperties()
        End Sub

        ''' <summary>Without an installer only the web deployment project is prepared.</summary>
        Private Sub ClearInstallerSettings()
            Dim format As ApplicationProjectBuilder.ProjectFileFormatValue = ApplicationProjectBuilder.GetProjectFileFormat()
            If format = ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 OrElse format = ApplicationProjectBuilder.ProjectFileFormatValue.VS2005 Then
                ApplicationProjectBuilder.PrepareDeploymentFiles(False, Me.FolderTextBoxField.Text.Trim())
            End If
        End Sub

        ''' <summary>The installer can be generated only for the VS2005 and VS2008 project formats.</summary>
        Private Sub UpdateControlStates()
            Dim canGenerate As Boolean = False
            Try
                Dim format As ApplicationProjectBuilder.ProjectFileFormatValue = ApplicationProjectBuilder.GetProjectFileFormat()
                canGenerate = format = ApplicationProjectBuilder.ProjectFileFormatValue.VS2008 OrElse format = ApplicationProjectBuilder.ProjectFileFormatValue.VS2005
            Catch ex As Exception
                ' An unknown FrameworkVersion maps to no format.
            End Try
            Me.GenerateMsiInstallerCheckBoxField.Enabled = canGenerate
        End Sub

    End Class
End Namespace
