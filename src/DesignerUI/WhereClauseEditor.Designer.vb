Namespace DesignerUI

	Partial Friend Class WhereClauseEditor
		Inherits System.Windows.Forms.UserControl

		'UserControl overrides dispose to clean up the component list.
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso Components IsNot Nothing Then
				Components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		Friend Components As System.ComponentModel.IContainer

		Friend WithEvents WhereClausesPanelControl As System.Windows.Forms.Panel
		Friend WithEvents SelectRecordsPanelControl As System.Windows.Forms.Panel
		Friend WithEvents WhereLabelControl As System.Windows.Forms.Label
		Friend WithEvents SelectRecordsTableNameControl As System.Windows.Forms.Label
		Friend WithEvents SelectRecordsFromTextControl As System.Windows.Forms.Label
		Friend WithEvents RecordOrRecordsLabel As System.Windows.Forms.Label
		Friend WithEvents SelectRecordsTextLabel As System.Windows.Forms.Label
		Friend WithEvents QueryInfoPanel As System.Windows.Forms.Panel
		Friend WithEvents RenameQueryButtonControl As System.Windows.Forms.Button
		Friend WithEvents QueryNameLabel As System.Windows.Forms.Label
		Friend WithEvents VpkPromptButtonControl As System.Windows.Forms.Button
		Friend WithEvents ToolTipControl As System.Windows.Forms.ToolTip
		Friend WithEvents VpkHelpPictureBoxControl As System.Windows.Forms.PictureBox

	End Class
End Namespace
