Namespace DesignerUI

	Partial Class DatabaseServerSelection
		Inherits System.Windows.Forms.UserControl

		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso _components IsNot Nothing Then
				_components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Friend _components As System.ComponentModel.IContainer
		Friend WithEvents _serversPanel As System.Windows.Forms.Panel
		Friend WithEvents _serversGroup As System.Windows.Forms.GroupBox
		Friend WithEvents _addButton As System.Windows.Forms.Button
		Friend WithEvents _removeButton As System.Windows.Forms.Button
		Friend WithEvents _connectedServersList As System.Windows.Forms.ListBox
		Friend WithEvents _helpLinksPanel As System.Windows.Forms.Panel
		Friend WithEvents _helpTextBox As System.Windows.Forms.TextBox
		Friend WithEvents _systemRequirementsLink As System.Windows.Forms.LinkLabel
		Friend WithEvents _productionServerLink As System.Windows.Forms.LinkLabel
		Friend WithEvents _serverTypeGroup As System.Windows.Forms.GroupBox
		Friend WithEvents _oracleRadio As System.Windows.Forms.RadioButton
		Friend WithEvents _accessRadio As System.Windows.Forms.RadioButton
		Friend WithEvents _sqlServerRadio As System.Windows.Forms.RadioButton
		Friend WithEvents _connectionInfoPanel As System.Windows.Forms.Panel
		Friend WithEvents _mySqlRadio As System.Windows.Forms.RadioButton
		Friend WithEvents _accessTip As InfoIconControl
		Friend WithEvents _sqlServerTip As InfoIconControl
		Friend WithEvents _oracleTip As InfoIconControl
		Friend WithEvents _mySqlTip As InfoIconControl


	    'Required by the Windows Form Designer: creates the controls the class uses.
	    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	        Me._components = New System.ComponentModel.Container()
	        Me._multDbButton = New Button()
	        Me._serversPanel = New System.Windows.Forms.Panel()
	        Me._serversGroup = New System.Windows.Forms.GroupBox()
	        Me._addButton = New System.Windows.Forms.Button()
	        Me._removeButton = New System.Windows.Forms.Button()
	        Me._connectedServersList = New System.Windows.Forms.ListBox()
	        Me._helpLinksPanel = New System.Windows.Forms.Panel()
	        Me._helpTextBox = New System.Windows.Forms.TextBox()
	        Me._systemRequirementsLink = New System.Windows.Forms.LinkLabel()
	        Me._productionServerLink = New System.Windows.Forms.LinkLabel()
	        Me._serverTypeGroup = New System.Windows.Forms.GroupBox()
	        Me._oracleRadio = New System.Windows.Forms.RadioButton()
	        Me._accessRadio = New System.Windows.Forms.RadioButton()
	        Me._sqlServerRadio = New System.Windows.Forms.RadioButton()
	        Me._connectionInfoPanel = New System.Windows.Forms.Panel()
	        Me._mySqlRadio = New System.Windows.Forms.RadioButton()
	        Me._accessTip = New InfoIconControl()
	        Me._sqlServerTip = New InfoIconControl()
	        Me._oracleTip = New InfoIconControl()
	        Me._mySqlTip = New InfoIconControl()
	        Me.SuspendLayout()
	        '
	        '_serversPanel: the servers of the application, on the left
	        '
	        Me._serversPanel.Name = "_serversPanel"
	        Me._serversPanel.Location = New System.Drawing.Point(0, 0)
	        Me._serversPanel.Size = New System.Drawing.Size(276, 340)
	        Me._serversPanel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
	        Me._serversPanel.TabIndex = 0
	        Me._serversPanel.Controls.Add(Me._serversGroup)
	        Me.Controls.Add(Me._serversPanel)
	        '
	        '_serversGroup
	        '
	        Me._serversGroup.Name = "_serversGroup"
	        Me._serversGroup.Dock = System.Windows.Forms.DockStyle.Fill
	        Me._serversGroup.TabIndex = 0
	        Me._serversGroup.Text = "Database Servers"
	        Me._serversGroup.Controls.Add(Me._connectedServersList)
	        Me._serversGroup.Controls.Add(Me._addButton)
	        Me._serversGroup.Controls.Add(Me._removeButton)
	        Me._serversGroup.Controls.Add(Me._multDbButton)
	        '
	        '_connectedServersList
	        '
	        Me._connectedServersList.Name = "_connectedServersList"
	        Me._connectedServersList.Location = New System.Drawing.Point(10, 20)
	        Me._connectedServersList.Size = New System.Drawing.Size(256, 276)
	        Me._connectedServersList.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
	        Me._connectedServersList.IntegralHeight = False
	        Me._connectedServersList.TabIndex = 0
	        '
	        '_addButton
	        '
	        Me._addButton.Name = "_addButton"
	        Me._addButton.Location = New System.Drawing.Point(10, 306)
	        Me._addButton.Size = New System.Drawing.Size(70, 24)
	        Me._addButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
	        Me._addButton.TabIndex = 1
	        Me._addButton.Text = "&Add"
	        '
	        '_removeButton
	        '
	        Me._removeButton.Name = "_removeButton"
	        Me._removeButton.Location = New System.Drawing.Point(86, 306)
	        Me._removeButton.Size = New System.Drawing.Size(70, 24)
	        Me._removeButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
	        Me._removeButton.TabIndex = 2
	        Me._removeButton.Text = "&Remove"
	        '
	        '_multDbButton: another database on the selected server
	        '
	        Me._multDbButton.Name = "_multDbButton"
	        Me._multDbButton.Location = New System.Drawing.Point(162, 306)
	        Me._multDbButton.Size = New System.Drawing.Size(104, 24)
	        Me._multDbButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
	        Me._multDbButton.TabIndex = 3
	        Me._multDbButton.Text = "Add &Database"
	        '
	        '_serverTypeGroup
	        '
	        Me._serverTypeGroup.Name = "_serverTypeGroup"
	        Me._serverTypeGroup.Location = New System.Drawing.Point(284, 0)
	        Me._serverTypeGroup.Size = New System.Drawing.Size(444, 72)
	        Me._serverTypeGroup.TabIndex = 1
	        Me._serverTypeGroup.Text = "Database Server Type"
	        Me._serverTypeGroup.Controls.Add(Me._accessRadio)
	        Me._serverTypeGroup.Controls.Add(Me._accessTip)
	        Me._serverTypeGroup.Controls.Add(Me._sqlServerRadio)
	        Me._serverTypeGroup.Controls.Add(Me._sqlServerTip)
	        Me._serverTypeGroup.Controls.Add(Me._mySqlRadio)
	        Me._serverTypeGroup.Controls.Add(Me._mySqlTip)
	        Me._serverTypeGroup.Controls.Add(Me._oracleRadio)
	        Me._serverTypeGroup.Controls.Add(Me._oracleTip)
	        '
	        '_accessRadio
	        '
	        Me._accessRadio.Name = "_accessRadio"
	        Me._accessRadio.Location = New System.Drawing.Point(12, 20)
	        Me._accessRadio.Size = New System.Drawing.Size(180, 20)
	        Me._accessRadio.TabIndex = 0
	        Me._accessRadio.Text = "Microsoft Access"
	        Me._accessTip.Name = "_accessTip"
	        Me._accessTip.Location = New System.Drawing.Point(194, 22)
	        Me._accessTip.Size = New System.Drawing.Size(16, 16)
	        Me._accessTip.TabStop = False
	        '
	        '_sqlServerRadio
	        '
	        Me._sqlServerRadio.Name = "_sqlServerRadio"
	        Me._sqlServerRadio.Location = New System.Drawing.Point(12, 44)
	        Me._sqlServerRadio.Size = New System.Drawing.Size(180, 20)
	        Me._sqlServerRadio.TabIndex = 1
	        Me._sqlServerRadio.Text = "Microsoft SQL Server"
	        Me._sqlServerTip.Name = "_sqlServerTip"
	        Me._sqlServerTip.Location = New System.Drawing.Point(194, 46)
	        Me._sqlServerTip.Size = New System.Drawing.Size(16, 16)
	        Me._sqlServerTip.TabStop = False
	        '
	        '_mySqlRadio
	        '
	        Me._mySqlRadio.Name = "_mySqlRadio"
	        Me._mySqlRadio.Location = New System.Drawing.Point(232, 20)
	        Me._mySqlRadio.Size = New System.Drawing.Size(180, 20)
	        Me._mySqlRadio.TabIndex = 2
	        Me._mySqlRadio.Text = "MySQL"
	        Me._mySqlTip.Name = "_mySqlTip"
	        Me._mySqlTip.Location = New System.Drawing.Point(414, 22)
	        Me._mySqlTip.Size = New System.Drawing.Size(16, 16)
	        Me._mySqlTip.TabStop = False
	        '
	        '_oracleRadio
	        '
	        Me._oracleRadio.Name = "_oracleRadio"
	        Me._oracleRadio.Location = New System.Drawing.Point(232, 44)
	        Me._oracleRadio.Size = New System.Drawing.Size(180, 20)
	        Me._oracleRadio.TabIndex = 3
	        Me._oracleRadio.Text = "Oracle"
	        Me._oracleTip.Name = "_oracleTip"
	        Me._oracleTip.Location = New System.Drawing.Point(414, 46)
	        Me._oracleTip.Size = New System.Drawing.Size(16, 16)
	        Me._oracleTip.TabStop = False
	        '
	        '_connectionInfoPanel: holds ConnectionInfoControl
	        '
	        Me._connectionInfoPanel.Name = "_connectionInfoPanel"
	        Me._connectionInfoPanel.Location = New System.Drawing.Point(284, 80)
	        Me._connectionInfoPanel.Size = New System.Drawing.Size(444, 130)
	        Me._connectionInfoPanel.TabIndex = 2
	        Me.Controls.Add(Me._serverTypeGroup)
	        Me.Controls.Add(Me._connectionInfoPanel)
	        '
	        '_helpLinksPanel
	        '
	        Me._helpLinksPanel.Name = "_helpLinksPanel"
	        Me._helpLinksPanel.Location = New System.Drawing.Point(284, 216)
	        Me._helpLinksPanel.Size = New System.Drawing.Size(444, 124)
	        Me._helpLinksPanel.TabIndex = 3
	        Me._helpLinksPanel.Controls.Add(Me._helpTextBox)
	        Me._helpLinksPanel.Controls.Add(Me._systemRequirementsLink)
	        Me._helpLinksPanel.Controls.Add(Me._productionServerLink)
	        Me.Controls.Add(Me._helpLinksPanel)
	        '
	        '_helpTextBox
	        '
	        Me._helpTextBox.Name = "_helpTextBox"
	        Me._helpTextBox.Location = New System.Drawing.Point(8, 0)
	        Me._helpTextBox.Size = New System.Drawing.Size(430, 64)
	        Me._helpTextBox.Multiline = True
	        Me._helpTextBox.ReadOnly = True
	        Me._helpTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
	        Me._helpTextBox.TabStop = False
	        Me._helpTextBox.Text = "Click Add to add a database server, choose its type and enter its connection information. " & _
	            "Add Database adds another database of the selected server. The connection is tested when you click Next or Finish."
	        '
	        '_systemRequirementsLink
	        '
	        Me._systemRequirementsLink.Name = "_systemRequirementsLink"
	        Me._systemRequirementsLink.Location = New System.Drawing.Point(8, 72)
	        Me._systemRequirementsLink.Size = New System.Drawing.Size(300, 18)
	        Me._systemRequirementsLink.TabIndex = 0
	        Me._systemRequirementsLink.Text = "System Requirements"
	        '
	        '_productionServerLink
	        '
	        Me._productionServerLink.Name = "_productionServerLink"
	        Me._productionServerLink.Location = New System.Drawing.Point(8, 96)
	        Me._productionServerLink.Size = New System.Drawing.Size(300, 18)
	        Me._productionServerLink.TabIndex = 1
	        Me._productionServerLink.Text = "Production Server"
	        '
	        'DatabaseServerSelection
	        '
	        Me.AutoScroll = True
	        Me.Size = New System.Drawing.Size(736, 344)
	        Me.Name = "DatabaseServerSelection"
	        Me.ResumeLayout(False)
	    End Sub
	End Class
End Namespace
