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
	        '_multDbButton
	        '
	        Me._multDbButton.Name = "_multDbButton"
	        Me._multDbButton.Location = New System.Drawing.Point(8, 8)
	        Me._multDbButton.Size = New System.Drawing.Size(90, 24)
	        Me._multDbButton.TabIndex = 0
	        Me._multDbButton.Text = "Mult Db"
	        Me.Controls.Add(Me._multDbButton)
	        '
	        '_serversPanel
	        '
	        Me._serversPanel.Name = "_serversPanel"
	        Me._serversPanel.Location = New System.Drawing.Point(8, 38)
	        Me._serversPanel.Size = New System.Drawing.Size(320, 96)
	        Me._serversPanel.TabIndex = 1
	        Me.Controls.Add(Me._serversPanel)
	        '
	        '_serversGroup
	        '
	        Me._serversGroup.Name = "_serversGroup"
	        Me._serversGroup.Location = New System.Drawing.Point(8, 140)
	        Me._serversGroup.Size = New System.Drawing.Size(320, 96)
	        Me._serversGroup.TabIndex = 2
	        Me._serversGroup.Text = "Servers Group"
	        Me.Controls.Add(Me._serversGroup)
	        '
	        '_addButton
	        '
	        Me._addButton.Name = "_addButton"
	        Me._addButton.Location = New System.Drawing.Point(8, 242)
	        Me._addButton.Size = New System.Drawing.Size(90, 24)
	        Me._addButton.TabIndex = 3
	        Me._addButton.Text = "Add"
	        Me.Controls.Add(Me._addButton)
	        '
	        '_removeButton
	        '
	        Me._removeButton.Name = "_removeButton"
	        Me._removeButton.Location = New System.Drawing.Point(8, 272)
	        Me._removeButton.Size = New System.Drawing.Size(90, 24)
	        Me._removeButton.TabIndex = 4
	        Me._removeButton.Text = "Remove"
	        Me.Controls.Add(Me._removeButton)
	        '
	        '_connectedServersList
	        '
	        Me._connectedServersList.Name = "_connectedServersList"
	        Me._connectedServersList.Location = New System.Drawing.Point(8, 302)
	        Me._connectedServersList.Size = New System.Drawing.Size(320, 96)
	        Me._connectedServersList.TabIndex = 5
	        Me.Controls.Add(Me._connectedServersList)
	        '
	        '_helpLinksPanel
	        '
	        Me._helpLinksPanel.Name = "_helpLinksPanel"
	        Me._helpLinksPanel.Location = New System.Drawing.Point(8, 404)
	        Me._helpLinksPanel.Size = New System.Drawing.Size(320, 96)
	        Me._helpLinksPanel.TabIndex = 6
	        Me.Controls.Add(Me._helpLinksPanel)
	        '
	        '_helpTextBox
	        '
	        Me._helpTextBox.Name = "_helpTextBox"
	        Me._helpTextBox.Location = New System.Drawing.Point(8, 506)
	        Me._helpTextBox.Size = New System.Drawing.Size(320, 20)
	        Me._helpTextBox.TabIndex = 7
	        Me.Controls.Add(Me._helpTextBox)
	        '
	        '_systemRequirementsLink
	        '
	        Me._systemRequirementsLink.Name = "_systemRequirementsLink"
	        Me._systemRequirementsLink.Location = New System.Drawing.Point(8, 532)
	        Me._systemRequirementsLink.Size = New System.Drawing.Size(320, 20)
	        Me._systemRequirementsLink.TabIndex = 8
	        Me._systemRequirementsLink.Text = "System Requirements"
	        Me.Controls.Add(Me._systemRequirementsLink)
	        '
	        '_productionServerLink
	        '
	        Me._productionServerLink.Name = "_productionServerLink"
	        Me._productionServerLink.Location = New System.Drawing.Point(8, 558)
	        Me._productionServerLink.Size = New System.Drawing.Size(320, 20)
	        Me._productionServerLink.TabIndex = 9
	        Me._productionServerLink.Text = "Production Server"
	        Me.Controls.Add(Me._productionServerLink)
	        '
	        '_serverTypeGroup
	        '
	        Me._serverTypeGroup.Name = "_serverTypeGroup"
	        Me._serverTypeGroup.Location = New System.Drawing.Point(8, 584)
	        Me._serverTypeGroup.Size = New System.Drawing.Size(320, 96)
	        Me._serverTypeGroup.TabIndex = 10
	        Me._serverTypeGroup.Text = "Server Type Group"
	        Me.Controls.Add(Me._serverTypeGroup)
	        '
	        '_oracleRadio
	        '
	        Me._oracleRadio.Name = "_oracleRadio"
	        Me._oracleRadio.Location = New System.Drawing.Point(8, 686)
	        Me._oracleRadio.Size = New System.Drawing.Size(320, 20)
	        Me._oracleRadio.TabIndex = 11
	        Me._oracleRadio.Text = "Oracle"
	        Me.Controls.Add(Me._oracleRadio)
	        '
	        '_accessRadio
	        '
	        Me._accessRadio.Name = "_accessRadio"
	        Me._accessRadio.Location = New System.Drawing.Point(8, 712)
	        Me._accessRadio.Size = New System.Drawing.Size(320, 20)
	        Me._accessRadio.TabIndex = 12
	        Me._accessRadio.Text = "Access"
	        Me.Controls.Add(Me._accessRadio)
	        '
	        '_sqlServerRadio
	        '
	        Me._sqlServerRadio.Name = "_sqlServerRadio"
	        Me._sqlServerRadio.Location = New System.Drawing.Point(8, 738)
	        Me._sqlServerRadio.Size = New System.Drawing.Size(320, 20)
	        Me._sqlServerRadio.TabIndex = 13
	        Me._sqlServerRadio.Text = "Sql Server"
	        Me.Controls.Add(Me._sqlServerRadio)
	        '
	        '_connectionInfoPanel
	        '
	        Me._connectionInfoPanel.Name = "_connectionInfoPanel"
	        Me._connectionInfoPanel.Location = New System.Drawing.Point(8, 764)
	        Me._connectionInfoPanel.Size = New System.Drawing.Size(320, 96)
	        Me._connectionInfoPanel.TabIndex = 14
	        Me.Controls.Add(Me._connectionInfoPanel)
	        '
	        '_mySqlRadio
	        '
	        Me._mySqlRadio.Name = "_mySqlRadio"
	        Me._mySqlRadio.Location = New System.Drawing.Point(8, 866)
	        Me._mySqlRadio.Size = New System.Drawing.Size(320, 20)
	        Me._mySqlRadio.TabIndex = 15
	        Me._mySqlRadio.Text = "My Sql"
	        Me.Controls.Add(Me._mySqlRadio)
	        '
	        '_accessTip
	        '
	        Me._accessTip.Name = "_accessTip"
	        Me._accessTip.Location = New System.Drawing.Point(8, 892)
	        Me._accessTip.Size = New System.Drawing.Size(16, 16)
	        Me._accessTip.TabIndex = 16
	        Me.Controls.Add(Me._accessTip)
	        '
	        '_sqlServerTip
	        '
	        Me._sqlServerTip.Name = "_sqlServerTip"
	        Me._sqlServerTip.Location = New System.Drawing.Point(8, 914)
	        Me._sqlServerTip.Size = New System.Drawing.Size(16, 16)
	        Me._sqlServerTip.TabIndex = 17
	        Me.Controls.Add(Me._sqlServerTip)
	        '
	        '_oracleTip
	        '
	        Me._oracleTip.Name = "_oracleTip"
	        Me._oracleTip.Location = New System.Drawing.Point(8, 936)
	        Me._oracleTip.Size = New System.Drawing.Size(16, 16)
	        Me._oracleTip.TabIndex = 18
	        Me.Controls.Add(Me._oracleTip)
	        '
	        '_mySqlTip
	        '
	        Me._mySqlTip.Name = "_mySqlTip"
	        Me._mySqlTip.Location = New System.Drawing.Point(8, 958)
	        Me._mySqlTip.Size = New System.Drawing.Size(16, 16)
	        Me._mySqlTip.TabIndex = 19
	        Me.Controls.Add(Me._mySqlTip)
	        '
	        'DatabaseServerSelection
	        '
	        Me.AutoScroll = True
	        Me.Size = New System.Drawing.Size(480, 640)
	        Me.Name = "DatabaseServerSelection"
	        Me.ResumeLayout(False)
	    End Sub
	End Class
End Namespace
