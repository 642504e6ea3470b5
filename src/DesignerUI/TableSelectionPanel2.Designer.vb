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

	End Class
End Namespace
