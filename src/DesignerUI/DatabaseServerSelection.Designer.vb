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

	End Class
End Namespace
