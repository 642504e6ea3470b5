Imports System.ComponentModel
Namespace DesignerUI
Partial Class DatabaseTableSelectionAW
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseTableSelectionAW))
        Me.btnClearTables = New System.Windows.Forms.Button()
        Me.lblSelectedTables = New System.Windows.Forms.Label()
        Me.tvAvailableTables = New System.Windows.Forms.TreeView()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlLeftNew = New System.Windows.Forms.Panel()
        Me.pnlLeftPictureNew = New System.Windows.Forms.Panel()
        Me.lblUnderPicture = New System.Windows.Forms.Label()
        Me.imgPage = New System.Windows.Forms.PictureBox()
        Me.splLeftNew = New System.Windows.Forms.Splitter()
        Me.pnlLeftTreeNew = New System.Windows.Forms.Panel()
        Me.btnSelectDefault = New System.Windows.Forms.Button()
        Me.btnClearPanels = New System.Windows.Forms.Button()
        Me.trPanelTypes = New System.Windows.Forms.TreeView()
        Me.lblCreateTextNew = New System.Windows.Forms.Label()
        Me.splMain = New System.Windows.Forms.Splitter()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.imgFreeEdition = New GalvaVik.DesignerUI.ImageLabelControl()
        Me.imgProEdition = New GalvaVik.DesignerUI.ImageLabelControl()
        Me.imgEnterpriseEdition = New GalvaVik.DesignerUI.ImageLabelControl()
        Me.pnlMain.SuspendLayout()
        Me.pnlLeftNew.SuspendLayout()
        Me.pnlLeftPictureNew.SuspendLayout()
        CType(Me.imgPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLeftTreeNew.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClearTables
        '
        Me.btnClearTables.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearTables.Location = New System.Drawing.Point(3, 408)
        Me.btnClearTables.Name = "btnClearTables"
        Me.btnClearTables.Size = New System.Drawing.Size(70, 23)
        Me.btnClearTables.TabIndex = 26
        Me.btnClearTables.Text = "C&lear"
        Me.btnClearTables.UseVisualStyleBackColor = True
        '
        'lblSelectedTables
        '
        Me.lblSelectedTables.AutoSize = True
        Me.lblSelectedTables.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblSelectedTables.Location = New System.Drawing.Point(1, 2)
        Me.lblSelectedTables.Name = "lblSelectedTables"
        Me.lblSelectedTables.Size = New System.Drawing.Size(114, 13)
        Me.lblSelectedTables.TabIndex = 19
        Me.lblSelectedTables.Text = "...For these &tables:"
        '
        'tvAvailableTables
        '
        Me.tvAvailableTables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvAvailableTables.CheckBoxes = True
        Me.tvAvailableTables.HideSelection = False
        Me.tvAvailableTables.Location = New System.Drawing.Point(1, 20)
        Me.tvAvailableTables.MinimumSize = New System.Drawing.Size(200, 0)
        Me.tvAvailableTables.Name = "tvAvailableTables"
        Me.tvAvailableTables.Size = New System.Drawing.Size(238, 382)
        Me.tvAvailableTables.TabIndex = 18
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlLeftNew)
        Me.pnlMain.Controls.Add(Me.splMain)
        Me.pnlMain.Controls.Add(Me.pnlRight)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(984, 437)
        Me.pnlMain.TabIndex = 25
        '
        'pnlLeftNew
        '
        Me.pnlLeftNew.Controls.Add(Me.pnlLeftPictureNew)
        Me.pnlLeftNew.Controls.Add(Me.splLeftNew)
        Me.pnlLeftNew.Controls.Add(Me.pnlLeftTreeNew)
        Me.pnlLeftNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeftNew.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftNew.Name = "pnlLeftNew"
        Me.pnlLeftNew.Size = New System.Drawing.Size(738, 437)
        Me.pnlLeftNew.TabIndex = 2
        '
        'pnlLeftPictureNew
        '
        Me.pnlLeftPictureNew.Controls.Add(Me.lblUnderPicture)
        Me.pnlLeftPictureNew.Controls.Add(Me.imgPage)
        Me.pnlLeftPictureNew.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeftPictureNew.Location = New System.Drawing.Point(233, 0)
        Me.pnlLeftPictureNew.MinimumSize = New System.Drawing.Size(2, 0)
        Me.pnlLeftPictureNew.Name = "pnlLeftPictureNew"
        Me.pnlLeftPictureNew.Size = New System.Drawing.Size(505, 437)
        Me.pnlLeftPictureNew.TabIndex = 2
        '
        'lblUnderPicture
        '
        Me.lblUnderPicture.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnderPicture.Location = New System.Drawing.Point(0, 405)
        Me.lblUnderPicture.Name = "lblUnderPicture"
        Me.lblUnderPicture.Size = New System.Drawing.Size(502, 32)
        Me.lblUnderPicture.TabIndex = 29
        '
        'imgPage
        '
        Me.imgPage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.imgPage.BackColor = System.Drawing.SystemColors.Control
        Me.imgPage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.imgPage.Location = New System.Drawing.Point(0, 20)
        Me.imgPage.Name = "imgPage"
        Me.imgPage.Size = New System.Drawing.Size(504, 382)
        Me.imgPage.TabIndex = 14
        Me.imgPage.TabStop = False
        '
        'splLeftNew
        '
        Me.splLeftNew.Location = New System.Drawing.Point(230, 0)
        Me.splLeftNew.Name = "splLeftNew"
        Me.splLeftNew.Size = New System.Drawing.Size(3, 437)
        Me.splLeftNew.TabIndex = 1
        Me.splLeftNew.TabStop = False
        '
        'pnlLeftTreeNew
        '
        Me.pnlLeftTreeNew.Controls.Add(Me.imgFreeEdition)
        Me.pnlLeftTreeNew.Controls.Add(Me.imgProEdition)
        Me.pnlLeftTreeNew.Controls.Add(Me.imgEnterpriseEdition)
        Me.pnlLeftTreeNew.Controls.Add(Me.btnSelectDefault)
        Me.pnlLeftTreeNew.Controls.Add(Me.btnClearPanels)
        Me.pnlLeftTreeNew.Controls.Add(Me.trPanelTypes)
        Me.pnlLeftTreeNew.Controls.Add(Me.lblCreateTextNew)
        Me.pnlLeftTreeNew.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftTreeNew.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftTreeNew.MinimumSize = New System.Drawing.Size(200, 0)
        Me.pnlLeftTreeNew.Name = "pnlLeftTreeNew"
        Me.pnlLeftTreeNew.Size = New System.Drawing.Size(230, 437)
        Me.pnlLeftTreeNew.TabIndex = 0
        '
        'btnSelectDefault
        '
        Me.btnSelectDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectDefault.Location = New System.Drawing.Point(77, 408)
        Me.btnSelectDefault.Name = "btnSelectDefault"
        Me.btnSelectDefault.Size = New System.Drawing.Size(97, 23)
        Me.btnSelectDefault.TabIndex = 23
        Me.btnSelectDefault.Text = "&Restore defaults"
        Me.btnSelectDefault.UseVisualStyleBackColor = True
        '
        'btnClearPanels
        '
        Me.btnClearPanels.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClearPanels.Location = New System.Drawing.Point(3, 408)
        Me.btnClearPanels.Name = "btnClearPanels"
        Me.btnClearPanels.Size = New System.Drawing.Size(70, 23)
        Me.btnClearPanels.TabIndex = 22
        Me.btnClearPanels.Text = "&Clear"
        Me.btnClearPanels.UseVisualStyleBackColor = True
        '
        'trPanelTypes
        '
        Me.trPanelTypes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trPanelTypes.CheckBoxes = True
        Me.trPanelTypes.HideSelection = False
        Me.trPanelTypes.Location = New System.Drawing.Point(3, 20)
        Me.trPanelTypes.MinimumSize = New System.Drawing.Size(200, 0)
        Me.trPanelTypes.Name = "trPanelTypes"
        Me.trPanelTypes.Size = New System.Drawing.Size(227, 382)
        Me.trPanelTypes.Sorted = False
        Me.trPanelTypes.TabIndex = 12
        '
        'lblCreateTextNew
        '
        Me.lblCreateTextNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblCreateTextNew.Location = New System.Drawing.Point(1, 0)
        Me.lblCreateTextNew.Name = "lblCreateTextNew"
        Me.lblCreateTextNew.Size = New System.Drawing.Size(176, 16)
        Me.lblCreateTextNew.TabIndex = 11
        Me.lblCreateTextNew.Text = "Create these &pages..."
        Me.lblCreateTextNew.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Right
        Me.splMain.Location = New System.Drawing.Point(738, 0)
        Me.splMain.Name = "splMain"
        Me.splMain.Size = New System.Drawing.Size(3, 437)
        Me.splMain.TabIndex = 1
        Me.splMain.TabStop = False
        '
        'pnlRight
        '
        Me.pnlRight.Controls.Add(Me.btnClearTables)
        Me.pnlRight.Controls.Add(Me.lblSelectedTables)
        Me.pnlRight.Controls.Add(Me.tvAvailableTables)
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.Location = New System.Drawing.Point(741, 0)
        Me.pnlRight.MinimumSize = New System.Drawing.Size(200, 0)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(243, 437)
        Me.pnlRight.TabIndex = 0
        '
        'imgFreeEdition
        '
        Me.imgFreeEdition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.imgFreeEdition.DisplayTimeAfter = 500
        Me.imgFreeEdition.DisplayTimeBefore = 5000
        Me.imgFreeEdition.Image = CType(resources.GetObject("imgFreeEdition.Image"), System.Drawing.Image)
        Me.imgFreeEdition.ImageDesc = "Free Edition feature"
        Me.imgFreeEdition.ImageTimeDelay = 500
        Me.imgFreeEdition.Location = New System.Drawing.Point(214, 408)
        Me.imgFreeEdition.Name = "imgFreeEdition"
        Me.imgFreeEdition.Size = New System.Drawing.Size(16, 16)
        Me.imgFreeEdition.TabIndex = 26
        Me.imgFreeEdition.TabStop = False
        Me.imgFreeEdition.Visible = False
        '
        'imgProEdition
        '
        Me.imgProEdition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.imgProEdition.DisplayTimeAfter = 500
        Me.imgProEdition.DisplayTimeBefore = 5000
        Me.imgProEdition.Image = CType(resources.GetObject("imgProEdition.Image"), System.Drawing.Image)
        Me.imgProEdition.ImageDesc = "Professional Edition feature"
        Me.imgProEdition.ImageTimeDelay = 500
        Me.imgProEdition.Location = New System.Drawing.Point(197, 408)
        Me.imgProEdition.Name = "imgProEdition"
        Me.imgProEdition.Size = New System.Drawing.Size(16, 16)
        Me.imgProEdition.TabIndex = 25
        Me.imgProEdition.TabStop = False
        Me.imgProEdition.Visible = False
        '
        'imgEnterpriseEdition
        '
        Me.imgEnterpriseEdition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.imgEnterpriseEdition.DisplayTimeAfter = 500
        Me.imgEnterpriseEdition.DisplayTimeBefore = 5000
        Me.imgEnterpriseEdition.Image = CType(resources.GetObject("imgEnterpriseEdition.Image"), System.Drawing.Image)
        Me.imgEnterpriseEdition.ImageDesc = "Enterprise Edition feature"
        Me.imgEnterpriseEdition.ImageTimeDelay = 500
        Me.imgEnterpriseEdition.Location = New System.Drawing.Point(180, 408)
        Me.imgEnterpriseEdition.Name = "imgEnterpriseEdition"
        Me.imgEnterpriseEdition.Size = New System.Drawing.Size(16, 16)
        Me.imgEnterpriseEdition.TabIndex = 24
        Me.imgEnterpriseEdition.TabStop = False
        Me.imgEnterpriseEdition.Visible = False
        '
        'DatabaseTableSelectionAW
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Name = "DatabaseTableSelectionAW"
        Me.Size = New System.Drawing.Size(984, 437)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlLeftNew.ResumeLayout(False)
        Me.pnlLeftPictureNew.ResumeLayout(False)
        CType(Me.imgPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLeftTreeNew.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlRight.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClearTables As System.Windows.Forms.Button
    Friend WithEvents lblSelectedTables As System.Windows.Forms.Label
    Friend WithEvents tvAvailableTables As System.Windows.Forms.TreeView
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlLeftNew As System.Windows.Forms.Panel
    Friend WithEvents lblUnderPicture As System.Windows.Forms.Label
    Friend WithEvents pnlLeftPictureNew As System.Windows.Forms.Panel
    Friend WithEvents imgPage As System.Windows.Forms.PictureBox
    Friend WithEvents splLeftNew As System.Windows.Forms.Splitter
    Friend WithEvents pnlLeftTreeNew As System.Windows.Forms.Panel
    Friend WithEvents imgFreeEdition As GalvaVik.DesignerUI.ImageLabelControl
    Friend WithEvents imgProEdition As GalvaVik.DesignerUI.ImageLabelControl
    Friend WithEvents imgEnterpriseEdition As GalvaVik.DesignerUI.ImageLabelControl
    Friend WithEvents btnSelectDefault As System.Windows.Forms.Button
    Friend WithEvents btnClearPanels As System.Windows.Forms.Button
    Friend WithEvents trPanelTypes As System.Windows.Forms.TreeView
    Friend WithEvents lblCreateTextNew As System.Windows.Forms.Label
    Friend WithEvents splMain As System.Windows.Forms.Splitter
    Friend WithEvents pnlRight As System.Windows.Forms.Panel

End Class
End Namespace
