Imports GalvaVik.CSharpUtilities.CustomControls

Namespace DesignerUI
	Partial Class TableSelectionPanel
		Inherits System.Windows.Forms.UserControl

		'UserControl overrides dispose to clean up the component list.
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing Then
				If Not (_components Is Nothing) Then
					_components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

		' Required by the Windows Form Designer
		Private _components As System.ComponentModel.IContainer

		Friend WithEvents ServerTree As TreeView
		Friend WithEvents SelectedTablesTree As MultiSelectTreeView
		Friend WithEvents AvailableTablesTree As MultiSelectTreeView
		Friend WithEvents ShowSystemDatabasesBox As CheckBox
		Friend WithEvents SelectedTablesLabel As Label
		Friend WithEvents RemoveButton As System.Windows.Forms.Button
		Friend WithEvents AddButton As System.Windows.Forms.Button
		Friend WithEvents AvailableTablesLabel As Label
		Friend WithEvents DatabasesLabel As Label


	    'Required by the Windows Form Designer: creates the controls the class uses.
	    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	        Me._components = New System.ComponentModel.Container()
	        Me.ServerTree = New TreeView()
	        Me.SelectedTablesTree = New MultiSelectTreeView()
	        Me.AvailableTablesTree = New MultiSelectTreeView()
	        Me.ShowSystemDatabasesBox = New CheckBox()
	        Me.SelectedTablesLabel = New Label()
	        Me.RemoveButton = New System.Windows.Forms.Button()
	        Me.AddButton = New System.Windows.Forms.Button()
	        Me.AvailableTablesLabel = New Label()
	        Me.DatabasesLabel = New Label()
	        Me.SuspendLayout()
	        '
	        'ServerTree
	        '
	        Me.ServerTree.Name = "ServerTree"
	        Me.ServerTree.Location = New System.Drawing.Point(8, 8)
	        Me.ServerTree.Size = New System.Drawing.Size(320, 96)
	        Me.ServerTree.TabIndex = 0
	        Me.Controls.Add(Me.ServerTree)
	        '
	        'SelectedTablesTree
	        '
	        Me.SelectedTablesTree.Name = "SelectedTablesTree"
	        Me.SelectedTablesTree.Location = New System.Drawing.Point(8, 110)
	        Me.SelectedTablesTree.Size = New System.Drawing.Size(320, 96)
	        Me.SelectedTablesTree.TabIndex = 1
	        Me.Controls.Add(Me.SelectedTablesTree)
	        '
	        'AvailableTablesTree
	        '
	        Me.AvailableTablesTree.Name = "AvailableTablesTree"
	        Me.AvailableTablesTree.Location = New System.Drawing.Point(8, 212)
	        Me.AvailableTablesTree.Size = New System.Drawing.Size(320, 96)
	        Me.AvailableTablesTree.TabIndex = 2
	        Me.Controls.Add(Me.AvailableTablesTree)
	        '
	        'ShowSystemDatabasesBox
	        '
	        Me.ShowSystemDatabasesBox.Name = "ShowSystemDatabasesBox"
	        Me.ShowSystemDatabasesBox.Location = New System.Drawing.Point(8, 314)
	        Me.ShowSystemDatabasesBox.Size = New System.Drawing.Size(320, 20)
	        Me.ShowSystemDatabasesBox.TabIndex = 3
	        Me.ShowSystemDatabasesBox.Text = "Show System Databases Box"
	        Me.Controls.Add(Me.ShowSystemDatabasesBox)
	        '
	        'SelectedTablesLabel
	        '
	        Me.SelectedTablesLabel.Name = "SelectedTablesLabel"
	        Me.SelectedTablesLabel.Location = New System.Drawing.Point(8, 340)
	        Me.SelectedTablesLabel.Size = New System.Drawing.Size(320, 20)
	        Me.SelectedTablesLabel.TabIndex = 4
	        Me.SelectedTablesLabel.Text = "Selected Tables"
	        Me.Controls.Add(Me.SelectedTablesLabel)
	        '
	        'RemoveButton
	        '
	        Me.RemoveButton.Name = "RemoveButton"
	        Me.RemoveButton.Location = New System.Drawing.Point(8, 366)
	        Me.RemoveButton.Size = New System.Drawing.Size(90, 24)
	        Me.RemoveButton.TabIndex = 5
	        Me.RemoveButton.Text = "Remove"
	        Me.Controls.Add(Me.RemoveButton)
	        '
	        'AddButton
	        '
	        Me.AddButton.Name = "AddButton"
	        Me.AddButton.Location = New System.Drawing.Point(8, 396)
	        Me.AddButton.Size = New System.Drawing.Size(90, 24)
	        Me.AddButton.TabIndex = 6
	        Me.AddButton.Text = "Add"
	        Me.Controls.Add(Me.AddButton)
	        '
	        'AvailableTablesLabel
	        '
	        Me.AvailableTablesLabel.Name = "AvailableTablesLabel"
	        Me.AvailableTablesLabel.Location = New System.Drawing.Point(8, 426)
	        Me.AvailableTablesLabel.Size = New System.Drawing.Size(320, 20)
	        Me.AvailableTablesLabel.TabIndex = 7
	        Me.AvailableTablesLabel.Text = "Available Tables"
	        Me.Controls.Add(Me.AvailableTablesLabel)
	        '
	        'DatabasesLabel
	        '
	        Me.DatabasesLabel.Name = "DatabasesLabel"
	        Me.DatabasesLabel.Location = New System.Drawing.Point(8, 452)
	        Me.DatabasesLabel.Size = New System.Drawing.Size(320, 20)
	        Me.DatabasesLabel.TabIndex = 8
	        Me.DatabasesLabel.Text = "Databases"
	        Me.Controls.Add(Me.DatabasesLabel)
	        '
	        'TableSelectionPanel
	        '
	        Me.AutoScroll = True
	        Me.Size = New System.Drawing.Size(480, 486)
	        Me.Name = "TableSelectionPanel"
	        Me.ResumeLayout(False)
	    End Sub
	End Class
End Namespace
