Namespace DesignerUI
    Partial Friend Class ApplicationSettingsStep
        Inherits WizardStep

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend _components As System.ComponentModel.IContainer

        Friend WithEvents iconBulb As System.Windows.Forms.PictureBox
        Friend WithEvents chkDummyForEnter As System.Windows.Forms.CheckBox
        Friend WithEvents rbtnVisualBasic As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnCSharp As System.Windows.Forms.RadioButton
        Friend WithEvents gbxAdvancedSettings As System.Windows.Forms.GroupBox
        Friend WithEvents txtAppVirtualDirectory As System.Windows.Forms.TextBox
        Friend WithEvents txtAppNamespace As System.Windows.Forms.TextBox
        Friend WithEvents userApplicationNameSpaceTip As InfoIconControl
        Friend WithEvents virtualDirectoryNameTip As InfoIconControl
        Friend WithEvents gbxApplication As System.Windows.Forms.GroupBox
        Friend WithEvents tbxAppDirectoryVal As System.Windows.Forms.TextBox
        Friend WithEvents tbxAppNameVal As System.Windows.Forms.TextBox
        Friend WithEvents userApplicationDirectoryTip As InfoIconControl
        Friend WithEvents userApplicationNameTip As InfoIconControl
        Friend WithEvents btnBrowseFolder As System.Windows.Forms.Button
        Friend WithEvents lblAppName As System.Windows.Forms.Label
        Friend WithEvents lblAppDirectory As System.Windows.Forms.Label
        Friend WithEvents txtAppName As System.Windows.Forms.TextBox
        Friend WithEvents txtAppDirectory As System.Windows.Forms.TextBox
        Friend WithEvents lblVirtualDir As System.Windows.Forms.Label
        Friend WithEvents lblNamespace As System.Windows.Forms.Label
        Friend WithEvents lblAppNameSpaceVal As System.Windows.Forms.Label
        Friend WithEvents rbtn20 As System.Windows.Forms.RadioButton
        Friend WithEvents rbtn35 As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnStoredProcedures As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnInline As System.Windows.Forms.RadioButton
        Friend WithEvents gbxCodeLanguage As System.Windows.Forms.GroupBox
        Friend WithEvents gbxFramework As System.Windows.Forms.GroupBox
        Friend WithEvents gbxSQLGeneration As System.Windows.Forms.GroupBox
    End Class

    Partial Friend Class EditModeStep
        Inherits WizardStep

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend _components As System.ComponentModel.IContainer

        Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
        Friend WithEvents pnlContents As System.Windows.Forms.Panel

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me._components = New System.ComponentModel.Container()
            Me.iconBulb = New System.Windows.Forms.PictureBox()
            Me.chkDummyForEnter = New System.Windows.Forms.CheckBox()
            Me.rbtnVisualBasic = New System.Windows.Forms.RadioButton()
            Me.rbtnCSharp = New System.Windows.Forms.RadioButton()
            Me.gbxAdvancedSettings = New System.Windows.Forms.GroupBox()
            Me.txtAppVirtualDirectory = New System.Windows.Forms.TextBox()
            Me.txtAppNamespace = New System.Windows.Forms.TextBox()
            Me.userApplicationNameSpaceTip = New InfoIconControl()
            Me.virtualDirectoryNameTip = New InfoIconControl()
            Me.gbxApplication = New System.Windows.Forms.GroupBox()
            Me.tbxAppDirectoryVal = New System.Windows.Forms.TextBox()
            Me.tbxAppNameVal = New System.Windows.Forms.TextBox()
            Me.userApplicationDirectoryTip = New InfoIconControl()
            Me.userApplicationNameTip = New InfoIconControl()
            Me.btnBrowseFolder = New System.Windows.Forms.Button()
            Me.lblAppName = New System.Windows.Forms.Label()
            Me.lblAppDirectory = New System.Windows.Forms.Label()
            Me.txtAppName = New System.Windows.Forms.TextBox()
            Me.txtAppDirectory = New System.Windows.Forms.TextBox()
            Me.lblVirtualDir = New System.Windows.Forms.Label()
            Me.lblNamespace = New System.Windows.Forms.Label()
            Me.lblAppNameSpaceVal = New System.Windows.Forms.Label()
            Me.rbtn20 = New System.Windows.Forms.RadioButton()
            Me.rbtn35 = New System.Windows.Forms.RadioButton()
            Me.rbtnStoredProcedures = New System.Windows.Forms.RadioButton()
            Me.rbtnInline = New System.Windows.Forms.RadioButton()
            Me.gbxCodeLanguage = New System.Windows.Forms.GroupBox()
            Me.gbxFramework = New System.Windows.Forms.GroupBox()
            Me.gbxSQLGeneration = New System.Windows.Forms.GroupBox()
            Me.PictureBox1 = New System.Windows.Forms.PictureBox()
            Me.pnlContents = New System.Windows.Forms.Panel()
            Me.SuspendLayout()
            '
            'iconBulb
            '
            Me.iconBulb.Name = "iconBulb"
            Me.iconBulb.Location = New System.Drawing.Point(8, 8)
            Me.iconBulb.Size = New System.Drawing.Size(16, 16)
            Me.iconBulb.TabIndex = 0
            Me.Controls.Add(Me.iconBulb)
            '
            'chkDummyForEnter
            '
            Me.chkDummyForEnter.Name = "chkDummyForEnter"
            Me.chkDummyForEnter.Location = New System.Drawing.Point(8, 30)
            Me.chkDummyForEnter.Size = New System.Drawing.Size(320, 20)
            Me.chkDummyForEnter.TabIndex = 1
            Me.chkDummyForEnter.Text = "Dummy For Enter"
            Me.Controls.Add(Me.chkDummyForEnter)
            '
            'rbtnVisualBasic
            '
            Me.rbtnVisualBasic.Name = "rbtnVisualBasic"
            Me.rbtnVisualBasic.Location = New System.Drawing.Point(8, 56)
            Me.rbtnVisualBasic.Size = New System.Drawing.Size(320, 20)
            Me.rbtnVisualBasic.TabIndex = 2
            Me.rbtnVisualBasic.Text = "Visual Basic"
            Me.Controls.Add(Me.rbtnVisualBasic)
            '
            'rbtnCSharp
            '
            Me.rbtnCSharp.Name = "rbtnCSharp"
            Me.rbtnCSharp.Location = New System.Drawing.Point(8, 82)
            Me.rbtnCSharp.Size = New System.Drawing.Size(320, 20)
            Me.rbtnCSharp.TabIndex = 3
            Me.rbtnCSharp.Text = "CSharp"
            Me.Controls.Add(Me.rbtnCSharp)
            '
            'gbxAdvancedSettings
            '
            Me.gbxAdvancedSettings.Name = "gbxAdvancedSettings"
            Me.gbxAdvancedSettings.Location = New System.Drawing.Point(8, 108)
            Me.gbxAdvancedSettings.Size = New System.Drawing.Size(320, 96)
            Me.gbxAdvancedSettings.TabIndex = 4
            Me.gbxAdvancedSettings.Text = "Gbx Advanced Settings"
            Me.Controls.Add(Me.gbxAdvancedSettings)
            '
            'txtAppVirtualDirectory
            '
            Me.txtAppVirtualDirectory.Name = "txtAppVirtualDirectory"
            Me.txtAppVirtualDirectory.Location = New System.Drawing.Point(8, 210)
            Me.txtAppVirtualDirectory.Size = New System.Drawing.Size(320, 20)
            Me.txtAppVirtualDirectory.TabIndex = 5
            Me.Controls.Add(Me.txtAppVirtualDirectory)
            '
            'txtAppNamespace
            '
            Me.txtAppNamespace.Name = "txtAppNamespace"
            Me.txtAppNamespace.Location = New System.Drawing.Point(8, 236)
            Me.txtAppNamespace.Size = New System.Drawing.Size(320, 20)
            Me.txtAppNamespace.TabIndex = 6
            Me.Controls.Add(Me.txtAppNamespace)
            '
            'userApplicationNameSpaceTip
            '
            Me.userApplicationNameSpaceTip.Name = "userApplicationNameSpaceTip"
            Me.userApplicationNameSpaceTip.Location = New System.Drawing.Point(8, 262)
            Me.userApplicationNameSpaceTip.Size = New System.Drawing.Size(16, 16)
            Me.userApplicationNameSpaceTip.TabIndex = 7
            Me.Controls.Add(Me.userApplicationNameSpaceTip)
            '
            'virtualDirectoryNameTip
            '
            Me.virtualDirectoryNameTip.Name = "virtualDirectoryNameTip"
            Me.virtualDirectoryNameTip.Location = New System.Drawing.Point(8, 284)
            Me.virtualDirectoryNameTip.Size = New System.Drawing.Size(16, 16)
            Me.virtualDirectoryNameTip.TabIndex = 8
            Me.Controls.Add(Me.virtualDirectoryNameTip)
            '
            'gbxApplication
            '
            Me.gbxApplication.Name = "gbxApplication"
            Me.gbxApplication.Location = New System.Drawing.Point(8, 306)
            Me.gbxApplication.Size = New System.Drawing.Size(320, 96)
            Me.gbxApplication.TabIndex = 9
            Me.gbxApplication.Text = "Gbx Application"
            Me.Controls.Add(Me.gbxApplication)
            '
            'tbxAppDirectoryVal
            '
            Me.tbxAppDirectoryVal.Name = "tbxAppDirectoryVal"
            Me.tbxAppDirectoryVal.Location = New System.Drawing.Point(8, 408)
            Me.tbxAppDirectoryVal.Size = New System.Drawing.Size(320, 20)
            Me.tbxAppDirectoryVal.TabIndex = 10
            Me.Controls.Add(Me.tbxAppDirectoryVal)
            '
            'tbxAppNameVal
            '
            Me.tbxAppNameVal.Name = "tbxAppNameVal"
            Me.tbxAppNameVal.Location = New System.Drawing.Point(8, 434)
            Me.tbxAppNameVal.Size = New System.Drawing.Size(320, 20)
            Me.tbxAppNameVal.TabIndex = 11
            Me.Controls.Add(Me.tbxAppNameVal)
            '
            'userApplicationDirectoryTip
            '
            Me.userApplicationDirectoryTip.Name = "userApplicationDirectoryTip"
            Me.userApplicationDirectoryTip.Location = New System.Drawing.Point(8, 460)
            Me.userApplicationDirectoryTip.Size = New System.Drawing.Size(16, 16)
            Me.userApplicationDirectoryTip.TabIndex = 12
            Me.Controls.Add(Me.userApplicationDirectoryTip)
            '
            'userApplicationNameTip
            '
            Me.userApplicationNameTip.Name = "userApplicationNameTip"
            Me.userApplicationNameTip.Location = New System.Drawing.Point(8, 482)
            Me.userApplicationNameTip.Size = New System.Drawing.Size(16, 16)
            Me.userApplicationNameTip.TabIndex = 13
            Me.Controls.Add(Me.userApplicationNameTip)
            '
            'btnBrowseFolder
            '
            Me.btnBrowseFolder.Name = "btnBrowseFolder"
            Me.btnBrowseFolder.Location = New System.Drawing.Point(8, 504)
            Me.btnBrowseFolder.Size = New System.Drawing.Size(90, 24)
            Me.btnBrowseFolder.TabIndex = 14
            Me.btnBrowseFolder.Text = "Browse Folder"
            Me.Controls.Add(Me.btnBrowseFolder)
            '
            'lblAppName
            '
            Me.lblAppName.Name = "lblAppName"
            Me.lblAppName.Location = New System.Drawing.Point(8, 534)
            Me.lblAppName.Size = New System.Drawing.Size(320, 20)
            Me.lblAppName.TabIndex = 15
            Me.lblAppName.Text = "App Name"
            Me.Controls.Add(Me.lblAppName)
            '
            'lblAppDirectory
            '
            Me.lblAppDirectory.Name = "lblAppDirectory"
            Me.lblAppDirectory.Location = New System.Drawing.Point(8, 560)
            Me.lblAppDirectory.Size = New System.Drawing.Size(320, 20)
            Me.lblAppDirectory.TabIndex = 16
            Me.lblAppDirectory.Text = "App Directory"
            Me.Controls.Add(Me.lblAppDirectory)
            '
            'txtAppName
            '
            Me.txtAppName.Name = "txtAppName"
            Me.txtAppName.Location = New System.Drawing.Point(8, 586)
            Me.txtAppName.Size = New System.Drawing.Size(320, 20)
            Me.txtAppName.TabIndex = 17
            Me.Controls.Add(Me.txtAppName)
            '
            'txtAppDirectory
            '
            Me.txtAppDirectory.Name = "txtAppDirectory"
            Me.txtAppDirectory.Location = New System.Drawing.Point(8, 612)
            Me.txtAppDirectory.Size = New System.Drawing.Size(320, 20)
            Me.txtAppDirectory.TabIndex = 18
            Me.Controls.Add(Me.txtAppDirectory)
            '
            'lblVirtualDir
            '
            Me.lblVirtualDir.Name = "lblVirtualDir"
            Me.lblVirtualDir.Location = New System.Drawing.Point(8, 638)
            Me.lblVirtualDir.Size = New System.Drawing.Size(320, 20)
            Me.lblVirtualDir.TabIndex = 19
            Me.lblVirtualDir.Text = "Virtual Dir"
            Me.Controls.Add(Me.lblVirtualDir)
            '
            'lblNamespace
            '
            Me.lblNamespace.Name = "lblNamespace"
            Me.lblNamespace.Location = New System.Drawing.Point(8, 664)
            Me.lblNamespace.Size = New System.Drawing.Size(320, 20)
            Me.lblNamespace.TabIndex = 20
            Me.lblNamespace.Text = "Namespace"
            Me.Controls.Add(Me.lblNamespace)
            '
            'lblAppNameSpaceVal
            '
            Me.lblAppNameSpaceVal.Name = "lblAppNameSpaceVal"
            Me.lblAppNameSpaceVal.Location = New System.Drawing.Point(8, 690)
            Me.lblAppNameSpaceVal.Size = New System.Drawing.Size(320, 20)
            Me.lblAppNameSpaceVal.TabIndex = 21
            Me.lblAppNameSpaceVal.Text = "App Name Space Val"
            Me.Controls.Add(Me.lblAppNameSpaceVal)
            '
            'rbtn20
            '
            Me.rbtn20.Name = "rbtn20"
            Me.rbtn20.Location = New System.Drawing.Point(8, 716)
            Me.rbtn20.Size = New System.Drawing.Size(320, 20)
            Me.rbtn20.TabIndex = 22
            Me.rbtn20.Text = "Rbtn20"
            Me.Controls.Add(Me.rbtn20)
            '
            'rbtn35
            '
            Me.rbtn35.Name = "rbtn35"
            Me.rbtn35.Location = New System.Drawing.Point(8, 742)
            Me.rbtn35.Size = New System.Drawing.Size(320, 20)
            Me.rbtn35.TabIndex = 23
            Me.rbtn35.Text = "Rbtn35"
            Me.Controls.Add(Me.rbtn35)
            '
            'rbtnStoredProcedures
            '
            Me.rbtnStoredProcedures.Name = "rbtnStoredProcedures"
            Me.rbtnStoredProcedures.Location = New System.Drawing.Point(8, 768)
            Me.rbtnStoredProcedures.Size = New System.Drawing.Size(320, 20)
            Me.rbtnStoredProcedures.TabIndex = 24
            Me.rbtnStoredProcedures.Text = "Stored Procedures"
            Me.Controls.Add(Me.rbtnStoredProcedures)
            '
            'rbtnInline
            '
            Me.rbtnInline.Name = "rbtnInline"
            Me.rbtnInline.Location = New System.Drawing.Point(8, 794)
            Me.rbtnInline.Size = New System.Drawing.Size(320, 20)
            Me.rbtnInline.TabIndex = 25
            Me.rbtnInline.Text = "Inline"
            Me.Controls.Add(Me.rbtnInline)
            '
            'gbxCodeLanguage
            '
            Me.gbxCodeLanguage.Name = "gbxCodeLanguage"
            Me.gbxCodeLanguage.Location = New System.Drawing.Point(8, 820)
            Me.gbxCodeLanguage.Size = New System.Drawing.Size(320, 96)
            Me.gbxCodeLanguage.TabIndex = 26
            Me.gbxCodeLanguage.Text = "Gbx Code Language"
            Me.Controls.Add(Me.gbxCodeLanguage)
            '
            'gbxFramework
            '
            Me.gbxFramework.Name = "gbxFramework"
            Me.gbxFramework.Location = New System.Drawing.Point(8, 922)
            Me.gbxFramework.Size = New System.Drawing.Size(320, 96)
            Me.gbxFramework.TabIndex = 27
            Me.gbxFramework.Text = "Gbx Framework"
            Me.Controls.Add(Me.gbxFramework)
            '
            'gbxSQLGeneration
            '
            Me.gbxSQLGeneration.Name = "gbxSQLGeneration"
            Me.gbxSQLGeneration.Location = New System.Drawing.Point(8, 1024)
            Me.gbxSQLGeneration.Size = New System.Drawing.Size(320, 96)
            Me.gbxSQLGeneration.TabIndex = 28
            Me.gbxSQLGeneration.Text = "Gbx SQLGeneration"
            Me.Controls.Add(Me.gbxSQLGeneration)
            '
            'PictureBox1
            '
            Me.PictureBox1.Name = "PictureBox1"
            Me.PictureBox1.Location = New System.Drawing.Point(8, 1126)
            Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
            Me.PictureBox1.TabIndex = 29
            Me.Controls.Add(Me.PictureBox1)
            '
            'pnlContents
            '
            Me.pnlContents.Name = "pnlContents"
            Me.pnlContents.Location = New System.Drawing.Point(8, 1148)
            Me.pnlContents.Size = New System.Drawing.Size(320, 96)
            Me.pnlContents.TabIndex = 30
            Me.Controls.Add(Me.pnlContents)
            '
            'EditModeStep
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 640)
            Me.Name = "EditModeStep"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
