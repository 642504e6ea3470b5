Namespace DesignerUI
	Partial Friend Class TableSelectionPanel2

#Region " Windows Form Designer generated code "

		'UserControl overrides dispose to clean up the component list.
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If Not (Components Is Nothing) Then
					Components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

		'Required by the Windows Form Designer
		Friend Components As System.ComponentModel.IContainer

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
		Friend WithEvents imgFreeEdition As InfoIconControl
		Friend WithEvents imgProEdition As InfoIconControl
		Friend WithEvents imgEnterpriseEdition As InfoIconControl
		Friend WithEvents btnSelectDefault As System.Windows.Forms.Button
		Friend WithEvents btnClearPanels As System.Windows.Forms.Button
		Friend WithEvents trPanelTypes As System.Windows.Forms.TreeView
		Friend WithEvents lblCreateTextNew As System.Windows.Forms.Label
		Friend WithEvents splMain As System.Windows.Forms.Splitter
		Friend WithEvents pnlRight As System.Windows.Forms.Panel
#End Region


	    Public Sub New()
	        MyBase.New()
	        'This call is required by the Windows Form Designer.
	        InitializeComponent()
	    End Sub

	    'Required by the Windows Form Designer: creates the controls the class uses.
	    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	        Me.Components = New System.ComponentModel.Container()
	        Me.btnClearTables = New System.Windows.Forms.Button()
	        Me.lblSelectedTables = New System.Windows.Forms.Label()
	        Me.tvAvailableTables = New System.Windows.Forms.TreeView()
	        Me.pnlMain = New System.Windows.Forms.Panel()
	        Me.pnlLeftNew = New System.Windows.Forms.Panel()
	        Me.lblUnderPicture = New System.Windows.Forms.Label()
	        Me.pnlLeftPictureNew = New System.Windows.Forms.Panel()
	        Me.imgPage = New System.Windows.Forms.PictureBox()
	        Me.splLeftNew = New System.Windows.Forms.Splitter()
	        Me.pnlLeftTreeNew = New System.Windows.Forms.Panel()
	        Me.imgFreeEdition = New InfoIconControl()
	        Me.imgProEdition = New InfoIconControl()
	        Me.imgEnterpriseEdition = New InfoIconControl()
	        Me.btnSelectDefault = New System.Windows.Forms.Button()
	        Me.btnClearPanels = New System.Windows.Forms.Button()
	        Me.trPanelTypes = New System.Windows.Forms.TreeView()
	        Me.lblCreateTextNew = New System.Windows.Forms.Label()
	        Me.splMain = New System.Windows.Forms.Splitter()
	        Me.pnlRight = New System.Windows.Forms.Panel()
	        Me.SuspendLayout()
	        '
	        'btnClearTables
	        '
	        Me.btnClearTables.Name = "btnClearTables"
	        Me.btnClearTables.Location = New System.Drawing.Point(8, 8)
	        Me.btnClearTables.Size = New System.Drawing.Size(90, 24)
	        Me.btnClearTables.TabIndex = 0
	        Me.btnClearTables.Text = "Clear Tables"
	        Me.Controls.Add(Me.btnClearTables)
	        '
	        'lblSelectedTables
	        '
	        Me.lblSelectedTables.Name = "lblSelectedTables"
	        Me.lblSelectedTables.Location = New System.Drawing.Point(8, 38)
	        Me.lblSelectedTables.Size = New System.Drawing.Size(320, 20)
	        Me.lblSelectedTables.TabIndex = 1
	        Me.lblSelectedTables.Text = "Selected Tables"
	        Me.Controls.Add(Me.lblSelectedTables)
	        '
	        'tvAvailableTables
	        '
	        Me.tvAvailableTables.Name = "tvAvailableTables"
	        Me.tvAvailableTables.Location = New System.Drawing.Point(8, 64)
	        Me.tvAvailableTables.Size = New System.Drawing.Size(320, 96)
	        Me.tvAvailableTables.TabIndex = 2
	        Me.Controls.Add(Me.tvAvailableTables)
	        '
	        'pnlMain
	        '
	        Me.pnlMain.Name = "pnlMain"
	        Me.pnlMain.Location = New System.Drawing.Point(8, 166)
	        Me.pnlMain.Size = New System.Drawing.Size(320, 96)
	        Me.pnlMain.TabIndex = 3
	        Me.Controls.Add(Me.pnlMain)
	        '
	        'pnlLeftNew
	        '
	        Me.pnlLeftNew.Name = "pnlLeftNew"
	        Me.pnlLeftNew.Location = New System.Drawing.Point(8, 268)
	        Me.pnlLeftNew.Size = New System.Drawing.Size(320, 96)
	        Me.pnlLeftNew.TabIndex = 4
	        Me.Controls.Add(Me.pnlLeftNew)
	        '
	        'lblUnderPicture
	        '
	        Me.lblUnderPicture.Name = "lblUnderPicture"
	        Me.lblUnderPicture.Location = New System.Drawing.Point(8, 370)
	        Me.lblUnderPicture.Size = New System.Drawing.Size(320, 20)
	        Me.lblUnderPicture.TabIndex = 5
	        Me.lblUnderPicture.Text = "Under"
	        Me.Controls.Add(Me.lblUnderPicture)
	        '
	        'pnlLeftPictureNew
	        '
	        Me.pnlLeftPictureNew.Name = "pnlLeftPictureNew"
	        Me.pnlLeftPictureNew.Location = New System.Drawing.Point(8, 396)
	        Me.pnlLeftPictureNew.Size = New System.Drawing.Size(320, 96)
	        Me.pnlLeftPictureNew.TabIndex = 6
	        Me.Controls.Add(Me.pnlLeftPictureNew)
	        '
	        'imgPage
	        '
	        Me.imgPage.Name = "imgPage"
	        Me.imgPage.Location = New System.Drawing.Point(8, 498)
	        Me.imgPage.Size = New System.Drawing.Size(16, 16)
	        Me.imgPage.TabIndex = 7
	        Me.Controls.Add(Me.imgPage)
	        '
	        'splLeftNew
	        '
	        Me.splLeftNew.Name = "splLeftNew"
	        Me.splLeftNew.Location = New System.Drawing.Point(8, 520)
	        Me.splLeftNew.Size = New System.Drawing.Size(320, 3)
	        Me.splLeftNew.TabIndex = 8
	        Me.Controls.Add(Me.splLeftNew)
	        '
	        'pnlLeftTreeNew
	        '
	        Me.pnlLeftTreeNew.Name = "pnlLeftTreeNew"
	        Me.pnlLeftTreeNew.Location = New System.Drawing.Point(8, 529)
	        Me.pnlLeftTreeNew.Size = New System.Drawing.Size(320, 96)
	        Me.pnlLeftTreeNew.TabIndex = 9
	        Me.Controls.Add(Me.pnlLeftTreeNew)
	        '
	        'imgFreeEdition
	        '
	        Me.imgFreeEdition.Name = "imgFreeEdition"
	        Me.imgFreeEdition.Location = New System.Drawing.Point(8, 631)
	        Me.imgFreeEdition.Size = New System.Drawing.Size(16, 16)
	        Me.imgFreeEdition.TabIndex = 10
	        Me.Controls.Add(Me.imgFreeEdition)
	        '
	        'imgProEdition
	        '
	        Me.imgProEdition.Name = "imgProEdition"
	        Me.imgProEdition.Location = New System.Drawing.Point(8, 653)
	        Me.imgProEdition.Size = New System.Drawing.Size(16, 16)
	        Me.imgProEdition.TabIndex = 11
	        Me.Controls.Add(Me.imgProEdition)
	        '
	        'imgEnterpriseEdition
	        '
	        Me.imgEnterpriseEdition.Name = "imgEnterpriseEdition"
	        Me.imgEnterpriseEdition.Location = New System.Drawing.Point(8, 675)
	        Me.imgEnterpriseEdition.Size = New System.Drawing.Size(16, 16)
	        Me.imgEnterpriseEdition.TabIndex = 12
	        Me.Controls.Add(Me.imgEnterpriseEdition)
	        '
	        'btnSelectDefault
	        '
	        Me.btnSelectDefault.Name = "btnSelectDefault"
	        Me.btnSelectDefault.Location = New System.Drawing.Point(8, 697)
	        Me.btnSelectDefault.Size = New System.Drawing.Size(90, 24)
	        Me.btnSelectDefault.TabIndex = 13
	        Me.btnSelectDefault.Text = "Select Default"
	        Me.Controls.Add(Me.btnSelectDefault)
	        '
	        'btnClearPanels
	        '
	        Me.btnClearPanels.Name = "btnClearPanels"
	        Me.btnClearPanels.Location = New System.Drawing.Point(8, 727)
	        Me.btnClearPanels.Size = New System.Drawing.Size(90, 24)
	        Me.btnClearPanels.TabIndex = 14
	        Me.btnClearPanels.Text = "Clear Panels"
	        Me.Controls.Add(Me.btnClearPanels)
	        '
	        'trPanelTypes
	        '
	        Me.trPanelTypes.Name = "trPanelTypes"
	        Me.trPanelTypes.Location = New System.Drawing.Point(8, 757)
	        Me.trPanelTypes.Size = New System.Drawing.Size(320, 96)
	        Me.trPanelTypes.TabIndex = 15
	        Me.Controls.Add(Me.trPanelTypes)
	        '
	        'lblCreateTextNew
	        '
	        Me.lblCreateTextNew.Name = "lblCreateTextNew"
	        Me.lblCreateTextNew.Location = New System.Drawing.Point(8, 859)
	        Me.lblCreateTextNew.Size = New System.Drawing.Size(320, 20)
	        Me.lblCreateTextNew.TabIndex = 16
	        Me.lblCreateTextNew.Text = "Create Text New"
	        Me.Controls.Add(Me.lblCreateTextNew)
	        '
	        'splMain
	        '
	        Me.splMain.Name = "splMain"
	        Me.splMain.Location = New System.Drawing.Point(8, 885)
	        Me.splMain.Size = New System.Drawing.Size(320, 3)
	        Me.splMain.TabIndex = 17
	        Me.Controls.Add(Me.splMain)
	        '
	        'pnlRight
	        '
	        Me.pnlRight.Name = "pnlRight"
	        Me.pnlRight.Location = New System.Drawing.Point(8, 894)
	        Me.pnlRight.Size = New System.Drawing.Size(320, 96)
	        Me.pnlRight.TabIndex = 18
	        Me.Controls.Add(Me.pnlRight)
	        '
	        'TableSelectionPanel2
	        '
	        Me.AutoScroll = True
	        Me.Size = New System.Drawing.Size(480, 640)
	        Me.Name = "TableSelectionPanel2"
	        Me.ResumeLayout(False)
	    End Sub
	End Class
End Namespace
