Namespace DesignerUI
Partial Class MenuConfigurationStep
    Inherits BaseAppWizardStep

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MenuConfigurationStep))
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlRightSide = New System.Windows.Forms.Panel
        Me.pnlContent = New System.Windows.Forms.Panel
        Me.pnlHeader = New System.Windows.Forms.Panel
        Me.lblPageName = New System.Windows.Forms.Label
        Me.lblMenuName = New System.Windows.Forms.Label
        Me.pnlRowSelection = New System.Windows.Forms.Panel
        Me.pnlGap = New System.Windows.Forms.Panel
        Me.pnlMainPreview = New System.Windows.Forms.Panel
        Me.chkDummyForEnter = New System.Windows.Forms.CheckBox
        Me.userWebBrowserControl = New GalvaVik.DesignerUI.WebBrowserControl
        Me.lblPreview = New System.Windows.Forms.Label
        Me.pnlButtonBarContainer = New System.Windows.Forms.Panel
        Me.pnlButtonBar = New System.Windows.Forms.Panel
        Me.btnSort = New System.Windows.Forms.Button
        Me.btnInsert = New System.Windows.Forms.Button
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnMoveDown = New System.Windows.Forms.Button
        Me.btnMoveUp = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.lblDescription = New System.Windows.Forms.Label
        Me.userDescriptionTip = New GalvaVik.DesignerUI.InfoTip
        Me.ttButtons = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMain.SuspendLayout()
        Me.pnlRightSide.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.pnlMainPreview.SuspendLayout()
        Me.pnlButtonBarContainer.SuspendLayout()
        Me.pnlButtonBar.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStepDescription.Name = "pnlStepDescription"
        Me.pnlStepDescription.Size = New System.Drawing.Size(600, 16)
        Me.pnlStepDescription.Visible = False
        '
        'lblStepDescription
        '
        Me.lblStepDescription.AutoSize = True
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Size = New System.Drawing.Size(233, 16)
        Me.lblStepDescription.Text = "Configure your application's navigation menu (optional)"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlRightSide)
        Me.pnlMain.Controls.Add(Me.pnlButtonBarContainer)
        Me.pnlMain.Controls.Add(Me.pnlTop)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(600, 320)
        Me.pnlMain.TabIndex = 1
        '
        'pnlRightSide
        '
        Me.pnlRightSide.Controls.Add(Me.pnlContent)
        Me.pnlRightSide.Controls.Add(Me.pnlHeader)
        Me.pnlRightSide.Controls.Add(Me.pnlGap)
        Me.pnlRightSide.Controls.Add(Me.pnlMainPreview)
        Me.pnlRightSide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRightSide.Location = New System.Drawing.Point(32, 20)
        Me.pnlRightSide.Name = "pnlRightSide"
        Me.pnlRightSide.Size = New System.Drawing.Size(568, 300)
        Me.pnlRightSide.TabIndex = 11
        '
        'pnlContent
        '
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 132)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(568, 168)
        Me.pnlContent.TabIndex = 8
        Me.pnlContent.TabStop = True
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.pnlHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlHeader.Controls.Add(Me.lblPageName)
        Me.pnlHeader.Controls.Add(Me.lblMenuName)
        Me.pnlHeader.Controls.Add(Me.pnlRowSelection)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 100)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(568, 32)
        Me.pnlHeader.TabIndex = 10
        '
        'lblPageName
        '
        Me.lblPageName.Location = New System.Drawing.Point(208, 5)
        Me.lblPageName.Name = "lblPageName"
        Me.lblPageName.Size = New System.Drawing.Size(480, 23)
        Me.lblPageName.TabIndex = 1
        Me.lblPageName.Text = "URL"
        Me.lblPageName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMenuName
        '
        Me.lblMenuName.Location = New System.Drawing.Point(16, 5)
        Me.lblMenuName.Name = "lblMenuName"
        Me.lblMenuName.Size = New System.Drawing.Size(184, 23)
        Me.lblMenuName.TabIndex = 0
        Me.lblMenuName.Text = "Menu Name"
        Me.lblMenuName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlRowSelection
        '
        Me.pnlRowSelection.Location = New System.Drawing.Point(0, 5)
        Me.pnlRowSelection.Name = "pnlRowSelection"
        Me.pnlRowSelection.Size = New System.Drawing.Size(16, 23)
        Me.pnlRowSelection.TabIndex = 7
        '
        'pnlGap
        '
        Me.pnlGap.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlGap.Location = New System.Drawing.Point(0, 90)
        Me.pnlGap.Name = "pnlGap"
        Me.pnlGap.Size = New System.Drawing.Size(568, 10)
        Me.pnlGap.TabIndex = 0
        '
        'pnlMainPreview
        '
        Me.pnlMainPreview.Controls.Add(Me.chkDummyForEnter)
        Me.pnlMainPreview.Controls.Add(Me.userWebBrowserControl)
        Me.pnlMainPreview.Controls.Add(Me.lblPreview)
        Me.pnlMainPreview.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMainPreview.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainPreview.Name = "pnlMainPreview"
        Me.pnlMainPreview.Size = New System.Drawing.Size(568, 90)
        Me.pnlMainPreview.TabIndex = 5
        '
        'chkDummyForEnter
        '
        Me.chkDummyForEnter.Location = New System.Drawing.Point(-100, 0)
        Me.chkDummyForEnter.Name = "chkDummyForEnter"
        Me.chkDummyForEnter.Size = New System.Drawing.Size(16, 24)
        Me.chkDummyForEnter.TabIndex = 3
        '
        'userWebBrowserControl
        '
        Me.userWebBrowserControl.AutoScroll = True
        Me.userWebBrowserControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.userWebBrowserControl.Location = New System.Drawing.Point(0, 16)
        Me.userWebBrowserControl.Name = "userWebBrowserControl"
        Me.userWebBrowserControl.Size = New System.Drawing.Size(568, 74)
        Me.userWebBrowserControl.TabIndex = 0
        '
        'lblPreview
        '
        Me.lblPreview.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPreview.Location = New System.Drawing.Point(0, 0)
        Me.lblPreview.Name = "lblPreview"
        Me.lblPreview.Size = New System.Drawing.Size(568, 16)
        Me.lblPreview.TabIndex = 2
        Me.lblPreview.Text = "Menu Preview:"
        '
        'pnlButtonBarContainer
        '
        Me.pnlButtonBarContainer.Controls.Add(Me.pnlButtonBar)
        Me.pnlButtonBarContainer.Controls.Add(Me.btnRefresh)
        Me.pnlButtonBarContainer.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlButtonBarContainer.Location = New System.Drawing.Point(0, 20)
        Me.pnlButtonBarContainer.Name = "pnlButtonBarContainer"
        Me.pnlButtonBarContainer.Size = New System.Drawing.Size(32, 300)
        Me.pnlButtonBarContainer.TabIndex = 10
        '
        'pnlButtonBar
        '
        Me.pnlButtonBar.Controls.Add(Me.btnSort)
        Me.pnlButtonBar.Controls.Add(Me.btnInsert)
        Me.pnlButtonBar.Controls.Add(Me.btnEdit)
        Me.pnlButtonBar.Controls.Add(Me.btnDelete)
        Me.pnlButtonBar.Controls.Add(Me.btnMoveDown)
        Me.pnlButtonBar.Controls.Add(Me.btnMoveUp)
        Me.pnlButtonBar.Location = New System.Drawing.Point(0, 120)
        Me.pnlButtonBar.Name = "pnlButtonBar"
        Me.pnlButtonBar.Size = New System.Drawing.Size(24, 184)
        Me.pnlButtonBar.TabIndex = 9
        '
        'btnSort
        '
        Me.btnSort.Image = CType(resources.GetObject("btnSort.Image"), System.Drawing.Image)
        Me.btnSort.Location = New System.Drawing.Point(0, 96)
        Me.btnSort.Name = "btnSort"
        Me.btnSort.Size = New System.Drawing.Size(24, 23)
        Me.btnSort.TabIndex = 6
        Me.ttButtons.SetToolTip(Me.btnSort, "Sort ALL menus into ascending alphabetical order")
        '
        'btnInsert
        '
        Me.btnInsert.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsert.Location = New System.Drawing.Point(0, 8)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(24, 23)
        Me.btnInsert.TabIndex = 3
        Me.btnInsert.Text = "+"
        Me.ttButtons.SetToolTip(Me.btnInsert, "Create new menu item above the first selected menu item")
        '
        'btnEdit
        '
        Me.btnEdit.Image = CType(resources.GetObject("btnEdit.Image"), System.Drawing.Image)
        Me.btnEdit.Location = New System.Drawing.Point(0, 32)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(24, 23)
        Me.btnEdit.TabIndex = 4
        Me.ttButtons.SetToolTip(Me.btnEdit, "Edit first selected menu item")
        '
        'btnDelete
        '
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(0, 64)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(24, 23)
        Me.btnDelete.TabIndex = 5
        Me.ttButtons.SetToolTip(Me.btnDelete, "Delete selected menu item(s)")
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.Location = New System.Drawing.Point(0, 152)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveDown.TabIndex = 8
        Me.btnMoveDown.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ttButtons.SetToolTip(Me.btnMoveDown, "Move selected menu item(s) down")
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.Location = New System.Drawing.Point(0, 128)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveUp.TabIndex = 7
        Me.ttButtons.SetToolTip(Me.btnMoveUp, "Move selected menu item(s) up")
        '
        'btnRefresh
        '
        Me.btnRefresh.Enabled = False
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.Location = New System.Drawing.Point(0, 16)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(24, 23)
        Me.btnRefresh.TabIndex = 2
        Me.ttButtons.SetToolTip(Me.btnRefresh, "Save the relative ordering of the menu items and refresh the menu preview")
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblStepDescription)
        Me.pnlTop.Controls.Add(Me.lblDescription)
        Me.pnlTop.Controls.Add(Me.userDescriptionTip)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(600, 20)
        Me.pnlTop.TabIndex = 1
        Me.pnlTop.Controls.SetChildIndex(Me.userDescriptionTip, 0)
        Me.pnlTop.Controls.SetChildIndex(Me.lblDescription, 0)
        Me.pnlTop.Controls.SetChildIndex(Me.lblStepDescription, 0)
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Image = CType(resources.GetObject("lblDescription.Image"), System.Drawing.Image)
        Me.lblDescription.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(251, 16)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "      Configure your application's navigation menu (optional)"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'userDescriptionTip
        '
        Me.userDescriptionTip.AutomaticDelay = 100
        Me.userDescriptionTip.AutoPopDelay = 30000
        Me.userDescriptionTip.InfoText = "Your application will have a menu to allow navigation between your tables." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "You may change the order of the menu it" & _
        "ems, add new ones, edit menu text and URLs, and delete menu items."
        Me.userDescriptionTip.InitialDelay = 100
        Me.userDescriptionTip.Location = New System.Drawing.Point(300, 0)
        Me.userDescriptionTip.Name = "userDescriptionTip"
        Me.userDescriptionTip.Size = New System.Drawing.Size(16, 16)
        Me.userDescriptionTip.TabIndex = 19
        '
        'ttButtons
        '
        Me.ttButtons.AutomaticDelay = 100
        Me.ttButtons.AutoPopDelay = 10000
        Me.ttButtons.InitialDelay = 100
        Me.ttButtons.ReshowDelay = 20
        '
        'MenuConfigurationStep
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Name = "MenuConfigurationStep"
        Me.Size = New System.Drawing.Size(600, 320)
        Me.StepDescription = "Configure your application's navigation menu (optional)"
        Me.StepTitle = "Menu Configuration"
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlRightSide.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlMainPreview.ResumeLayout(False)
        Me.pnlButtonBarContainer.ResumeLayout(False)
        Me.pnlButtonBar.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblMenuName As System.Windows.Forms.Label
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblPageName As System.Windows.Forms.Label
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents ttButtons As System.Windows.Forms.ToolTip
    Friend WithEvents pnlRowSelection As System.Windows.Forms.Panel
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents pnlButtonBar As System.Windows.Forms.Panel
    Friend WithEvents pnlButtonBarContainer As System.Windows.Forms.Panel
    Friend WithEvents pnlRightSide As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents userWebBrowserControl As GalvaVik.DesignerUI.WebBrowserControl
    Friend WithEvents pnlMainPreview As System.Windows.Forms.Panel
    Friend WithEvents pnlGap As System.Windows.Forms.Panel
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents lblPreview As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnSort As System.Windows.Forms.Button
    Friend WithEvents chkDummyForEnter As System.Windows.Forms.CheckBox
    Friend WithEvents userDescriptionTip As GalvaVik.DesignerUI.InfoTip
End Class
End Namespace
