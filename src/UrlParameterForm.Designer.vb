Partial Class UrlParameterForm
    Inherits System.Windows.Forms.Form

    Friend components As System.ComponentModel.IContainer

    Friend WithEvents pnParameterName As GalvaVik.DesignerUI.LineEditorControl
	Friend WithEvents pvParameterValue As GalvaVik.DesignerUI.LineEditorControl
	Friend WithEvents pnlParameterValue As System.Windows.Forms.Panel
	Friend WithEvents uURLencoding As GalvaVik.DesignerUI.LineEditorControl
	Friend WithEvents lblParameterName As System.Windows.Forms.Label
	Friend WithEvents txtParameterName As System.Windows.Forms.TextBox
	Friend WithEvents cmbBoxRecordControl As System.Windows.Forms.ComboBox
	Friend WithEvents rbtnPrimaryKey As System.Windows.Forms.RadioButton
	Friend WithEvents rbtnForeignKey As System.Windows.Forms.RadioButton
	Friend WithEvents rbtnFieldValue As System.Windows.Forms.RadioButton
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
	Friend WithEvents Panel3 As System.Windows.Forms.Panel
	Friend WithEvents txtConstant As System.Windows.Forms.TextBox
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents Panel5 As System.Windows.Forms.Panel
	Friend WithEvents UseURLEncode As System.Windows.Forms.CheckBox
	Friend WithEvents urlEncodePanel As System.Windows.Forms.Panel
	Friend WithEvents lineBreakPanel As System.Windows.Forms.Panel
	Friend WithEvents fieldValueConversionPanel As System.Windows.Forms.Panel
	Friend WithEvents btnHelp As System.Windows.Forms.Button
	Friend WithEvents rbtnPageCount As System.Windows.Forms.RadioButton
	Friend WithEvents rbtnTableName As System.Windows.Forms.RadioButton
	Friend WithEvents Panel4 As System.Windows.Forms.Panel
	Friend WithEvents cmbFieldValue As System.Windows.Forms.ComboBox
	Friend WithEvents cmbForeignKey As System.Windows.Forms.ComboBox
	Friend WithEvents Panel6 As System.Windows.Forms.Panel
	Friend WithEvents rbtnConstant As System.Windows.Forms.RadioButton
	Friend WithEvents Panel7 As System.Windows.Forms.Panel
	Friend WithEvents rbtnDataValue As System.Windows.Forms.RadioButton
	Friend WithEvents rbtnStringConversion As System.Windows.Forms.RadioButton
	Friend WithEvents rbtnFieldDisplayFormat As System.Windows.Forms.RadioButton
	Friend WithEvents rbtnReparsable As System.Windows.Forms.RadioButton

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
End Class
