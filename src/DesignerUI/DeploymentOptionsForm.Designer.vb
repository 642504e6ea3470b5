Namespace DesignerUI
    Partial Friend Class DeploymentOptionsForm
        Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

        'Form overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If

            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents OkButtonField As System.Windows.Forms.Button
        Friend WithEvents AssemblyInformationGroupField As System.Windows.Forms.GroupBox
        Friend WithEvents BrowseButtonField As System.Windows.Forms.Button
        Friend WithEvents FolderTextBoxField As System.Windows.Forms.TextBox
        Friend WithEvents InstructionsLabelField As System.Windows.Forms.Label
        Friend WithEvents GenerateMsiInstallerCheckBoxField As System.Windows.Forms.CheckBox
        Friend WithEvents DeploymentFolderGroupField As System.Windows.Forms.GroupBox
        Friend WithEvents VersionInfoTipField As InfoIconControl
        Friend WithEvents TrademarkTextBoxField As System.Windows.Forms.TextBox
        Friend WithEvents CopyrightTextBoxField As System.Windows.Forms.TextBox
        Friend WithEvents DescriptionTextBoxField As System.Windows.Forms.TextBox
        Friend WithEvents CompanyTextBoxField As System.Windows.Forms.TextBox
        Friend WithEvents VersionTextBoxField As System.Windows.Forms.TextBox
        Friend WithEvents ProductTextBoxField As System.Windows.Forms.TextBox
        Friend WithEvents TrademarkLabelField As System.Windows.Forms.Label
        Friend WithEvents CopyrightLabelField As System.Windows.Forms.Label
        Friend WithEvents DescriptionLabelField As System.Windows.Forms.Label
        Friend WithEvents CompanyLabelField As System.Windows.Forms.Label
        Friend WithEvents VersionLabelField As System.Windows.Forms.Label
        Friend WithEvents ProductLabelField As System.Windows.Forms.Label
        Friend WithEvents CancelButtonField As System.Windows.Forms.Button
        Friend WithEvents HelpButtonField As System.Windows.Forms.Button

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeploymentOptionsForm))
            Me.OkButtonField = New System.Windows.Forms.Button
            Me.AssemblyInformationGroupField = New System.Windows.Forms.GroupBox
            Me.BrowseButtonField = New System.Windows.Forms.Button
            Me.FolderTextBoxField = New System.Windows.Forms.TextBox
            Me.InstructionsLabelField = New System.Windows.Forms.Label
            Me.GenerateMsiInstallerCheckBoxField = New System.Windows.Forms.CheckBox
            Me.DeploymentFolderGroupField = New System.Windows.Forms.GroupBox
            Me.VersionInfoTipField = New InfoIconControl
            Me.TrademarkTextBoxField = New System.Windows.Forms.TextBox
            Me.CopyrightTextBoxField = New System.Windows.Forms.TextBox
            Me.DescriptionTextBoxField = New System.Windows.Forms.TextBox
            Me.CompanyTextBoxField = New System.Windows.Forms.TextBox
            Me.VersionTextBoxField = New System.Windows.Forms.TextBox
            Me.ProductTextBoxField = New System.Windows.Forms.TextBox
            Me.TrademarkLabelField = New System.Windows.Forms.Label
            Me.CopyrightLabelField = New System.Windows.Forms.Label
            Me.DescriptionLabelField = New System.Windows.Forms.Label
            Me.CompanyLabelField = New System.Windows.Forms.Label
            Me.VersionLabelField = New System.Windows.Forms.Label
            Me.ProductLabelField = New System.Windows.Forms.Label
            Me.CancelButtonField = New System.Windows.Forms.Button
            Me.HelpButtonField = New System.Windows.Forms.Button
            Me.AssemblyInformationGroupField.SuspendLayout()
            Me.DeploymentFolderGroupField.SuspendLayout()
            Me.SuspendLayout()
            '
            'OkButtonField
            '
            Me.OkButtonField.BackColor = System.Drawing.SystemColors.Control
            Me.OkButtonField.CausesValidation = False
            Me.OkButtonField.Cursor = System.Windows.Forms.Cursors.Default
            resources.ApplyResources(Me.OkButtonField, "btnOk")
            Me.OkButtonField.Name = "btnOk"
            '
            'AssemblyInformationGroupField
            '
            Me.AssemblyInformationGroupField.BackColor = System.Drawing.SystemColors.Control
            Me.AssemblyInformationGroupField.Controls.Add(Me.BrowseButtonField)
            Me.AssemblyInformationGroupField.Controls.Add(Me.FolderTextBoxField)
            Me.AssemblyInformationGroupField.Controls.Add(Me.InstructionsLabelField)
            resources.ApplyResources(Me.AssemblyInformationGroupField, "gbxAssemblyInformation")
            Me.AssemblyInformationGroupField.Name = "gbxAssemblyInformation"
            Me.AssemblyInformationGroupField.TabStop = False
            '
            'BrowseButtonField
            '
            resources.ApplyResources(Me.BrowseButtonField, "btnBrowse")
            Me.BrowseButtonField.Name = "btnBrowse"
            '
            'FolderTextBoxField
            '
            resources.ApplyResources(Me.FolderTextBoxField, "txtFolder")
            Me.FolderTextBoxField.Name = "txtFolder"
            '
            'InstructionsLabelField
            '
            Me.InstructionsLabelField.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.InstructionsLabelField, "lblInstructions")
            Me.InstructionsLabelField.Name = "lblInstructions"
            '
            'GenerateMsiInstallerCheckBoxField
            '
            Me.GenerateMsiInstallerCheckBoxField.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.GenerateMsiInstallerCheckBoxField, "cbxGenerateMSIInstaller")
            Me.GenerateMsiInstallerCheckBoxField.Name = "cbxGenerateMSIInstaller"
            Me.GenerateMsiInstallerCheckBoxField.UseVisualStyleBackColor = False
            '
            'DeploymentFolderGroupField
            '
            Me.DeploymentFolderGroupField.BackColor = System.Drawing.SystemColors.Control
            Me.DeploymentFolderGroupField.Controls.Add(Me.VersionInfoTipField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.TrademarkTextBoxField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.CopyrightTextBoxField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.DescriptionTextBoxField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.CompanyTextBoxField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.VersionTextBoxField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.ProductTextBoxField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.TrademarkLabelField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.CopyrightLabelField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.DescriptionLabelField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.CompanyLabelField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.VersionLabelField)
            Me.DeploymentFolderGroupField.Controls.Add(Me.ProductLabelField)
            resources.ApplyResources(Me.DeploymentFolderGroupField, "gbxDeploymentFolder")
            Me.DeploymentFolderGroupField.Name = "gbxDeploymentFolder"
            Me.DeploymentFolderGroupField.TabStop = False
            '
            'VersionInfoTipField
            '
            Me.VersionInfoTipField.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.VersionInfoTipField, "infoTipVersion")
            Me.VersionInfoTipField.ForeColor = System.Drawing.SystemColors.ControlText
            Me.VersionInfoTipField.InitialDelay = 0
            Me.VersionInfoTipField.Name = "infoTipVersion"
            Me.VersionInfoTipField.ReshowDelay = 0
            Me.VersionInfoTipField.StripAmpersands = False
            Me.VersionInfoTipField.Tag = "Assembly version number in the form major.minor.build "
            '
            'TrademarkTextBoxField
            '
            resources.ApplyResources(Me.TrademarkTextBoxField, "tbxTrademark")
            Me.TrademarkTextBoxField.Name = "tbxTrademark"
            '
            'CopyrightTextBoxField
            '
            resources.ApplyResources(Me.CopyrightTextBoxField, "tbxCopyright")
            Me.CopyrightTextBoxField.Name = "tbxCopyright"
            '
            'DescriptionTextBoxField
            '
            resources.ApplyResources(Me.DescriptionTextBoxField, "tbxDescription")
            Me.DescriptionTextBoxField.Name = "tbxDescription"
            '
            'CompanyTextBoxField
            '
            resources.ApplyResources(Me.CompanyTextBoxField, "tbxCompany")
            Me.CompanyTextBoxField.Name = "tbxCompany"
            '
            'VersionTextBoxField
            '
            Me.VersionTextBoxField.AcceptsReturn = True
            resources.ApplyResources(Me.VersionTextBoxField, "tbxVersion")
            Me.VersionTextBoxField.Name = "tbxVersion"
            '
            'ProductTextBoxField
            '
            resources.ApplyResources(Me.ProductTextBoxField, "tbxProduct")
            Me.ProductTextBoxField.Name = "tbxProduct"
            '
            'TrademarkLabelField
            '
            Me.TrademarkLabelField.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.TrademarkLabelField, "lblTrademark")
            Me.TrademarkLabelField.Name = "lblTrademark"
            '
            'CopyrightLabelField
            '
            Me.CopyrightLabelField.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.CopyrightLabelField, "lblCopyright")
            Me.CopyrightLabelField.Name = "lblCopyright"
            '
            'DescriptionLabelField
            '
            Me.DescriptionLabelField.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.DescriptionLabelField, "lblDescription")
            Me.DescriptionLabelField.Name = "lblDescription"
            '
            'CompanyLabelField
            '
            Me.CompanyLabelField.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.CompanyLabelField, "lblCompany")
            Me.CompanyLabelField.Name = "lblCompany"
            '
            'VersionLabelField
            '
            Me.VersionLabelField.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.VersionLabelField, "lblVersion")
            Me.VersionLabelField.Name = "lblVersion"
            '
            'ProductLabelField
            '
            Me.ProductLabelField.BackColor = System.Drawing.SystemColors.Control
            resources.ApplyResources(Me.ProductLabelField, "lblProduct")
            Me.ProductLabelField.Name = "lblProduct"
            '
            'CancelButtonField
            '
            Me.CancelButtonField.BackColor = System.Drawing.SystemColors.Control
            Me.CancelButtonField.CausesValidation = False
            Me.CancelButtonField.Cursor = System.Windows.Forms.Cursors.Default
            resources.ApplyResources(Me.CancelButtonField, "btnCancel")
            Me.CancelButtonField.Name = "btnCancel"
            '
            'HelpButtonField
            '
            Me.HelpButtonField.BackColor = System.Drawing.SystemColors.Control
            Me.HelpButtonField.CausesValidation = False
            Me.HelpButtonField.Cursor = System.Windows.Forms.Cursors.Default
            resources.ApplyResources(Me.HelpButtonField, "btnHelp")
            Me.HelpButtonField.Name = "btnHelp"
            '
            'DeploymentOptionsForm
            '
            Me.AcceptButton = Me.OkButtonField
            resources.ApplyResources(Me, "$this")
            Me.CancelButton = Me.CancelButtonField
            Me.Controls.Add(Me.HelpButtonField)
            Me.Controls.Add(Me.CancelButtonField)
            Me.Controls.Add(Me.DeploymentFolderGroupField)
            Me.Controls.Add(Me.GenerateMsiInstallerCheckBoxField)
            Me.Controls.Add(Me.AssemblyInformationGroupField)
            Me.Controls.Add(Me.OkButtonField)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "DeploymentOptionsForm"
            Me.ShowInTaskbar = False
            Me.AssemblyInformationGroupField.ResumeLayout(False)
            Me.AssemblyInformationGroupField.PerformLayout()
            Me.DeploymentFolderGroupField.ResumeLayout(False)
            Me.DeploymentFolderGroupField.PerformLayout()
            Me.ResumeLayout(False)

        End Sub

#End Region
    End Class
End Namespace
