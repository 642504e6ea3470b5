Namespace DesignerUI
	Partial Class SignOutStep
		Inherits TSWizards.BaseStep

		''' <summary>
		''' Clean up any resources being used.
		''' </summary>
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If Not (components Is Nothing) Then components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Private components As System.ComponentModel.IContainer

		Friend WithEvents lblPageStyle As System.Windows.Forms.Label
		Friend WithEvents lblPageName As System.Windows.Forms.Label
		Friend WithEvents lbxTemplateList As System.Windows.Forms.ListBox
		Friend WithEvents tbxMenuText As System.Windows.Forms.TextBox
		Friend WithEvents lblPageTemplate As System.Windows.Forms.Label
		Friend WithEvents lblPageStyleName As System.Windows.Forms.Label
		Friend WithEvents tbxPageName As System.Windows.Forms.TextBox
		Friend WithEvents lblAspx As System.Windows.Forms.Label
		Friend WithEvents lblMenuText As System.Windows.Forms.Label
		Friend WithEvents pbxSignOutImage As System.Windows.Forms.PictureBox
		Friend WithEvents lblPageFolder As System.Windows.Forms.Label
		Friend WithEvents tbxPageFolder As System.Windows.Forms.TextBox
		Friend WithEvents btnBrowseFolder As System.Windows.Forms.Button
		Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider

		'NOTE: The following procedure is required by the Windows Form Designer
		'Do not modify it using the code editor.
		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
			Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SignOutStep))
			Me.lblPageStyle = New System.Windows.Forms.Label
			Me.lblPageName = New System.Windows.Forms.Label
			Me.lbxTemplateList = New System.Windows.Forms.ListBox
			Me.lblPageFolder = New System.Windows.Forms.Label
			Me.tbxPageFolder = New System.Windows.Forms.TextBox
			Me.btnBrowseFolder = New System.Windows.Forms.Button
			Me.tbxMenuText = New System.Windows.Forms.TextBox
			Me.lblPageTemplate = New System.Windows.Forms.Label
			Me.lblPageStyleName = New System.Windows.Forms.Label
			Me.tbxPageName = New System.Windows.Forms.TextBox
			Me.lblAspx = New System.Windows.Forms.Label
			Me.pbxSignOutImage = New System.Windows.Forms.PictureBox
			Me.lblMenuText = New System.Windows.Forms.Label
			Me.errProvider = New System.Windows.Forms.ErrorProvider
			Me.pnlStepDescription.SuspendLayout()
			Me.SuspendLayout()
			'
			'pnlStepDescription
			'
			Me.pnlStepDescription.Name = "pnlStepDescription"
			'
			'lblStepDescription
			'
			Me.lblStepDescription.Name = "lblStepDescription"
			Me.lblStepDescription.Size = New System.Drawing.Size(440, 16)
			Me.lblStepDescription.Text = "Specify the page style and location for your application's Sign Out Confirmation " & _
			"page."
			'
			'lblPageStyle
			'
			Me.lblPageStyle.Location = New System.Drawing.Point(8, 24)
			Me.lblPageStyle.Name = "lblPageStyle"
			Me.lblPageStyle.Size = New System.Drawing.Size(80, 23)
			Me.lblPageStyle.TabIndex = 1
			Me.lblPageStyle.Text = "Page style:"
			Me.lblPageStyle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'lblPageName
			'
			Me.lblPageName.Location = New System.Drawing.Point(8, 223)
			Me.lblPageName.Name = "lblPageName"
			Me.lblPageName.Size = New System.Drawing.Size(80, 23)
			Me.lblPageName.TabIndex = 17
			Me.lblPageName.Text = "&Page name:"
			Me.lblPageName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'lbxTemplateList
			'
			Me.lbxTemplateList.Location = New System.Drawing.Point(88, 56)
			Me.lbxTemplateList.Name = "lbxTemplateList"
			Me.lbxTemplateList.Size = New System.Drawing.Size(120, 43)
			Me.lbxTemplateList.TabIndex = 12
			Me.lbxTemplateList.HorizontalScrollbar = True
			'
			'lblPageFolder
			'
			Me.lblPageFolder.Location = New System.Drawing.Point(8, 247)
			Me.lblPageFolder.Name = "lblPageFolder"
			Me.lblPageFolder.Size = New System.Drawing.Size(80, 23)
			Me.lblPageFolder.TabIndex = 20
			Me.lblPageFolder.Text = "Page f&older:"
			Me.lblPageFolder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'tbxPageFolder
			'
			Me.tbxPageFolder.Location = New System.Drawing.Point(88, 248)
			Me.tbxPageFolder.Name = "tbxPageFolder"
			Me.tbxPageFolder.Size = New System.Drawing.Size(296, 20)
			Me.tbxPageFolder.TabIndex = 21
			Me.tbxPageFolder.Text = ""
			'
			'btnBrowseFolder
			'
			Me.btnBrowseFolder.FlatStyle = System.Windows.Forms.FlatStyle.System
			Me.btnBrowseFolder.Location = New System.Drawing.Point(392, 247)
			Me.btnBrowseFolder.Name = "btnBrowseFolder"
			Me.btnBrowseFolder.Size = New System.Drawing.Size(64, 23)
			Me.btnBrowseFolder.TabIndex = 22
			Me.btnBrowseFolder.Text = "B&rowse..."
			'
			'tbxMenuText
			'
			Me.tbxMenuText.Location = New System.Drawing.Point(88, 200)
			Me.tbxMenuText.Name = "tbxMenuText"
			Me.tbxMenuText.Size = New System.Drawing.Size(120, 20)
			Me.tbxMenuText.TabIndex = 16
			Me.tbxMenuText.Text = "Sign Out"
			'
			'lblPageTemplate
			'
			Me.lblPageTemplate.Location = New System.Drawing.Point(8, 56)
			Me.lblPageTemplate.Name = "lblPageTemplate"
			Me.lblPageTemplate.Size = New System.Drawing.Size(80, 23)
			Me.lblPageTemplate.TabIndex = 10
			Me.lblPageTemplate.Text = "Page &template:"
			'
			'lblPageStyleName
			'
			Me.lblPageStyleName.Location = New System.Drawing.Point(88, 24)
			Me.lblPageStyleName.Name = "lblPageStyleName"
			Me.lblPageStyleName.Size = New System.Drawing.Size(120, 23)
			Me.lblPageStyleName.TabIndex = 11
			Me.lblPageStyleName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'tbxPageName
			'
			Me.errProvider.SetIconAlignment(Me.tbxPageName, System.Windows.Forms.ErrorIconAlignment.BottomRight)
			Me.errProvider.SetIconPadding(Me.tbxPageName, 32)
			Me.tbxPageName.Location = New System.Drawing.Point(88, 224)
			Me.tbxPageName.Name = "tbxPageName"
			Me.tbxPageName.Size = New System.Drawing.Size(120, 20)
			Me.tbxPageName.TabIndex = 18
			Me.tbxPageName.Text = "SignOut"
			'
			'lblAspx
			'
			Me.lblAspx.Location = New System.Drawing.Point(208, 224)
			Me.lblAspx.Name = "lblAspx"
			Me.lblAspx.Size = New System.Drawing.Size(32, 23)
			Me.lblAspx.TabIndex = 19
			Me.lblAspx.Text = ".aspx"
			Me.lblAspx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'pbxSignOutImage
			'
			Me.pbxSignOutImage.Location = New System.Drawing.Point(232, 56)
			Me.pbxSignOutImage.Name = "pbxSignOutImage"
			Me.pbxSignOutImage.Size = New System.Drawing.Size(200, 130)
			Me.pbxSignOutImage.TabIndex = 14
			Me.pbxSignOutImage.TabStop = False
			'
			'lblMenuText
			'
			Me.lblMenuText.Location = New System.Drawing.Point(8, 199)
			Me.lblMenuText.Name = "lblMenuText"
			Me.lblMenuText.Size = New System.Drawing.Size(80, 23)
			Me.lblMenuText.TabIndex = 15
			Me.lblMenuText.Text = "&Menu text:"
			Me.lblMenuText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
			'
			'errProvider
			'
			Me.errProvider.ContainerControl = Me
			Me.errProvider.Icon = CType(resources.GetObject("errProvider.Icon"), System.Drawing.Icon)
			'
			'SignOutStep
			'
			Me.Controls.Add(Me.lblMenuText)
			Me.Controls.Add(Me.pbxSignOutImage)
			Me.Controls.Add(Me.lblAspx)
			Me.Controls.Add(Me.tbxPageName)
			Me.Controls.Add(Me.lblPageStyleName)
			Me.Controls.Add(Me.lblPageTemplate)
			Me.Controls.Add(Me.tbxMenuText)
			Me.Controls.Add(Me.btnBrowseFolder)
			Me.Controls.Add(Me.tbxPageFolder)
			Me.Controls.Add(Me.lblPageFolder)
			Me.Controls.Add(Me.lbxTemplateList)
			Me.Controls.Add(Me.lblPageName)
			Me.Controls.Add(Me.lblPageStyle)
			Me.Name = "SignOutStep"
			Me.NextStep = "Step6"
			Me.PreviousStep = "Step4"
			Me.Size = New System.Drawing.Size(472, 280)
			Me.StepDescription = "Specify the page style and location for your application's Sign Out Confirmation " & _
			"page."
			Me.StepTitle = "Sign Out"
			Me.Controls.SetChildIndex(Me.lblPageStyle, 0)
			Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
			Me.Controls.SetChildIndex(Me.lblPageName, 0)
			Me.Controls.SetChildIndex(Me.lbxTemplateList, 0)
			Me.Controls.SetChildIndex(Me.lblPageFolder, 0)
			Me.Controls.SetChildIndex(Me.tbxPageFolder, 0)
			Me.Controls.SetChildIndex(Me.btnBrowseFolder, 0)
			Me.Controls.SetChildIndex(Me.tbxMenuText, 0)
			Me.Controls.SetChildIndex(Me.lblPageTemplate, 0)
			Me.Controls.SetChildIndex(Me.lblPageStyleName, 0)
			Me.Controls.SetChildIndex(Me.tbxPageName, 0)
			Me.Controls.SetChildIndex(Me.lblAspx, 0)
			Me.Controls.SetChildIndex(Me.pbxSignOutImage, 0)
			Me.Controls.SetChildIndex(Me.lblMenuText, 0)
			Me.pnlStepDescription.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub

	End Class
End Namespace
