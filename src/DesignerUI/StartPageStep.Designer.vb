Namespace DesignerUI
	Partial Public Class StartPageStep
		Inherits GalvaVik.DesignerUI.BaseAppWizardStep

		'Required by the Windows Form Designer
		Private components As System.ComponentModel.IContainer

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso Not components Is Nothing Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Friend WithEvents ttButtons As System.Windows.Forms.ToolTip
		Friend WithEvents pnlMain As System.Windows.Forms.Panel
		Friend WithEvents lblDescription As System.Windows.Forms.Label
		Friend WithEvents cmbStartPage As System.Windows.Forms.ComboBox
		Friend WithEvents lblStartPage As System.Windows.Forms.Label
		Friend WithEvents pnlTop As System.Windows.Forms.Panel
		Friend WithEvents pnlBottom As System.Windows.Forms.Panel
		Friend WithEvents userWebBrowserControl As WebBrowserControl
		Friend WithEvents rbTableAndRecordPages As System.Windows.Forms.RadioButton
		Friend WithEvents rbTablePages As System.Windows.Forms.RadioButton

		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Me.components = New System.ComponentModel.Container()
			Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StartPageStep))
			Me.pnlMain = New System.Windows.Forms.Panel()
			Me.pnlBottom = New System.Windows.Forms.Panel()
			Me.userWebBrowserControl = New GalvaVik.DesignerUI.WebBrowserControl()
			Me.pnlTop = New System.Windows.Forms.Panel()
			Me.rbTablePages = New System.Windows.Forms.RadioButton()
			Me.rbTableAndRecordPages = New System.Windows.Forms.RadioButton()
			Me.cmbStartPage = New System.Windows.Forms.ComboBox()
			Me.lblStartPage = New System.Windows.Forms.Label()
			Me.lblDescription = New System.Windows.Forms.Label()
			Me.ttButtons = New System.Windows.Forms.ToolTip(Me.components)
			Me.pnlMain.SuspendLayout()
			Me.pnlBottom.SuspendLayout()
			Me.pnlTop.SuspendLayout()
			Me.SuspendLayout()
			'
			'pnlStepDescription
			'
			Me.pnlStepDescription.Dock = System.Windows.Forms.DockStyle.Top
			Me.pnlStepDescription.Name = "pnlStepDescription"
			Me.pnlStepDescription.Size = New System.Drawing.Size(472, 16)
			Me.pnlStepDescription.Visible = False
			'
			'lblStepDescription
			'
			Me.lblStepDescription.Location = New System.Drawing.Point(24, 0)
			Me.lblStepDescription.Name = "lblStepDescription"
			Me.lblStepDescription.Text = "Select your application's start page."
			Me.lblStepDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'pnlMain
			'
			Me.pnlMain.AutoScroll = True
			Me.pnlMain.Controls.Add(Me.pnlBottom)
			Me.pnlMain.Controls.Add(Me.pnlTop)
			Me.pnlMain.Controls.Add(Me.lblDescription)
			Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
			Me.pnlMain.Location = New System.Drawing.Point(0, 0)
			Me.pnlMain.Name = "pnlMain"
			Me.pnlMain.Size = New System.Drawing.Size(788, 384)
			Me.pnlMain.TabIndex = 1
			'
			'pnlBottom
			'
			Me.pnlBottom.Controls.Add(Me.userWebBrowserControl)
			Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
			Me.pnlBottom.Location = New System.Drawing.Point(0, 64)
			Me.pnlBottom.Name = "pnlBottom"
			Me.pnlBottom.Size = New System.Drawing.Size(788, 320)
			Me.pnlBottom.TabIndex = 18
			'
			'userWebBrowserControl
			'
			Me.userWebBrowserControl.AutoScroll = True
			Me.userWebBrowserControl.Dock = System.Windows.Forms.DockStyle.Fill
			Me.userWebBrowserControl.Location = New System.Drawing.Point(0, 0)
			Me.userWebBrowserControl.Name = "userWebBrowserControl"
			Me.userWebBrowserControl.Size = New System.Drawing.Size(788, 320)
			Me.userWebBrowserControl.TabIndex = 1
			'
			'pnlTop
			'
			Me.pnlTop.Controls.Add(Me.rbTablePages)
			Me.pnlTop.Controls.Add(Me.rbTableAndRecordPages)
			Me.pnlTop.Controls.Add(Me.cmbStartPage)
			Me.pnlTop.Controls.Add(Me.lblStartPage)
			Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
			Me.pnlTop.Location = New System.Drawing.Point(0, 20)
			Me.pnlTop.Name = "pnlTop"
			Me.pnlTop.Size = New System.Drawing.Size(788, 44)
			Me.pnlTop.TabIndex = 17
			'
			'rbTablePages
			'
			Me.rbTablePages.Location = New System.Drawing.Point(600, 0)
			Me.rbTablePages.Name = "rbTablePages"
			Me.rbTablePages.Size = New System.Drawing.Size(184, 20)
			Me.rbTablePages.TabIndex = 20
			Me.rbTablePages.Text = "Show table pages &only"
			'
			'rbTableAndRecordPages
			'
			Me.rbTableAndRecordPages.Location = New System.Drawing.Point(600, 22)
			Me.rbTableAndRecordPages.Name = "rbTableAndRecordPages"
			Me.rbTableAndRecordPages.Size = New System.Drawing.Size(192, 20)
			Me.rbTableAndRecordPages.TabIndex = 19
			Me.rbTableAndRecordPages.Text = "Show table and &record pages"
			'
			'cmbStartPage
			'
			Me.cmbStartPage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
			Me.cmbStartPage.Location = New System.Drawing.Point(104, 0)
			Me.cmbStartPage.MaxDropDownItems = 28
			Me.cmbStartPage.Name = "cmbStartPage"
			Me.cmbStartPage.Size = New System.Drawing.Size(480, 21)
			Me.cmbStartPage.Sorted = True
			Me.cmbStartPage.TabIndex = 18
			'
			'lblStartPage
			'
			Me.lblStartPage.AutoSize = True
			Me.lblStartPage.Location = New System.Drawing.Point(8, 2)
			Me.lblStartPage.Name = "lblStartPage"
			Me.lblStartPage.Size = New System.Drawing.Size(59, 16)
			Me.lblStartPage.TabIndex = 17
			Me.lblStartPage.Text = "&Start page:"
			Me.lblStartPage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'lblDescription
			'
			Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Top
			Me.lblDescription.Image = CType(resources.GetObject("lblDescription.Image"), System.Drawing.Image)
			Me.lblDescription.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
			Me.lblDescription.Location = New System.Drawing.Point(0, 0)
			Me.lblDescription.Name = "lblDescription"
			Me.lblDescription.Size = New System.Drawing.Size(788, 20)
			Me.lblDescription.TabIndex = 0
			Me.lblDescription.Text = "      Select your application's start page."
			Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'ttButtons
			'
			Me.ttButtons.AutomaticDelay = 100
			Me.ttButtons.AutoPopDelay = 10000
			Me.ttButtons.InitialDelay = 100
			Me.ttButtons.ReshowDelay = 20
			'
			'StartPageStep
			'
			Me.Controls.Add(Me.pnlMain)
			Me.Name = "StartPageStep"
			Me.Size = New System.Drawing.Size(788, 384)
			Me.StepDescription = "Select your application's start page."
			Me.StepTitle = "Start Page Configuration"
			Me.Controls.SetChildIndex(Me.pnlMain, 0)
			Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
			Me.pnlMain.ResumeLayout(False)
			Me.pnlBottom.ResumeLayout(False)
			Me.pnlTop.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub

	End Class
End Namespace
