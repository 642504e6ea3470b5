Namespace DesignerUI
    Partial Friend Class FieldInputPropertiesEditor

        Friend WithEvents lblStylesFile As System.Windows.Forms.Label
        Friend WithEvents rbtnDSFileDownLoad As System.Windows.Forms.RadioButton
        Friend WithEvents pnlFileDownload As System.Windows.Forms.Panel
        Friend WithEvents lblFieldLabel As System.Windows.Forms.Label
        Friend WithEvents cmbField As System.Windows.Forms.ComboBox
        Friend WithEvents pbxFlDownLoadFldHelp As System.Windows.Forms.PictureBox
        Friend WithEvents txtTextFormat As System.Windows.Forms.TextBox
        Friend WithEvents InfoTip3 As InfoIconControl
        Friend WithEvents lblUseNullValueText As System.Windows.Forms.Label
        Friend WithEvents lblUseTextFormat As System.Windows.Forms.Label
        Friend WithEvents gbxEncoding As System.Windows.Forms.GroupBox
        Friend WithEvents rbtnNoEncoding As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnEncodeWrap As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnEncodeNoWrap As System.Windows.Forms.RadioButton

        Friend Components As System.ComponentModel.IContainer

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents gbxDisplayStyle As LineEditorControl
        Friend WithEvents lblStyleOthers As System.Windows.Forms.Label
        Friend WithEvents lblStylesButton As System.Windows.Forms.Label
        Friend WithEvents lblStyleList As System.Windows.Forms.Label
        Friend WithEvents lblStyleText As System.Windows.Forms.Label
        Friend WithEvents rbtnDSLiteral As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSTextBox As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSLabel As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSDropDownList As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSListBox As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSRadioButtonList As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSPushButton As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSLinkButton As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSImageButton As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSImage As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSFileUpload As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnDSCheckBox As System.Windows.Forms.RadioButton
        Friend WithEvents gbxDSOptions As LineEditorControl
        Friend WithEvents pnlLiteralLabelStyleOptions As System.Windows.Forms.Panel
        Friend WithEvents pnlTextBoxStyleOptions As System.Windows.Forms.Panel
        Friend WithEvents pnlCheckBoxStyleOptions As System.Windows.Forms.Panel
        Friend WithEvents pnlListStyleOptions As System.Windows.Forms.Panel

        Friend WithEvents txtNullText As System.Windows.Forms.TextBox
        Friend WithEvents InfoTip1 As InfoIconControl
        Friend WithEvents lblTextBoxColumns As System.Windows.Forms.Label
        Friend WithEvents lblTextBoxRows As System.Windows.Forms.Label
        Friend WithEvents lblASPRows As System.Windows.Forms.Label
        Friend WithEvents lblRTEHeightPixels As System.Windows.Forms.Label
        Friend WithEvents lblRTEWidthPixels As System.Windows.Forms.Label
        Friend WithEvents lblRTEHeight As System.Windows.Forms.Label
        Friend WithEvents lblRTEWidth As System.Windows.Forms.Label
        Friend WithEvents txtRTEHeight As NumericTextBox
        Friend WithEvents txtRTEWidth As NumericTextBox
        Friend WithEvents lblEditorType As System.Windows.Forms.Label
        Friend WithEvents cmbEditorType As System.Windows.Forms.ComboBox
        Friend WithEvents cmbShowAsHTML As System.Windows.Forms.ComboBox
        Friend WithEvents lblShowAsHTML As System.Windows.Forms.Label
        Friend WithEvents txtCheckedValue As System.Windows.Forms.TextBox
        Friend WithEvents txtUncheckedValue As System.Windows.Forms.TextBox
        Friend WithEvents lblCheckedValue As System.Windows.Forms.Label
        Friend WithEvents lblUncheckedValue As System.Windows.Forms.Label
        Friend WithEvents rbtnTMPassword As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnTMMultiLine As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnTMSingleLine As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnCreateFromDB As System.Windows.Forms.RadioButton
        Friend WithEvents lblMaxItemsToDisplay As System.Windows.Forms.Label
        Friend WithEvents rbtnSpecifyItems As System.Windows.Forms.RadioButton
        Friend WithEvents pnlDisplayStyle As System.Windows.Forms.Panel
        Friend WithEvents InfoTip2 As InfoIconControl
        Friend WithEvents pnlButtonStyleOptions As ButtonActionDialog
        Friend WithEvents txtSpecifiedItems As System.Windows.Forms.TextBox
        Friend WithEvents ttpToolTip As System.Windows.Forms.ToolTip
        Friend WithEvents txtTextBoxColumns As NumericTextBox
        Friend WithEvents txtTextBoxRows As NumericTextBox
        Friend WithEvents txtMaxItemsToDisplay As NumericTextBox
        Friend WithEvents pbxDisplayStyleHelp As System.Windows.Forms.PictureBox
        Friend WithEvents btnEditDisplayProperties As System.Windows.Forms.Button
        Friend WithEvents lblTableFieldLabel As System.Windows.Forms.Label
        Friend WithEvents lblTableField As System.Windows.Forms.Label
        Friend WithEvents lblNoTableField As System.Windows.Forms.Label
        Friend WithEvents lblTextMode As System.Windows.Forms.Label
        Friend WithEvents cbxSaveData As System.Windows.Forms.CheckBox
        Friend WithEvents ttpSaveDataInfoTip As InfoIconControl
        Friend WithEvents ttpDateSelectorInfoTip As InfoIconControl
        Friend WithEvents cbxUseDateSelector As System.Windows.Forms.CheckBox
        Friend WithEvents gbxDisplayFormat As LineEditorControl
        Friend WithEvents cbxVisible As System.Windows.Forms.CheckBox
        Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
        Friend WithEvents cmbDisplayFormat As System.Windows.Forms.ComboBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents pbxListStyleHelp As System.Windows.Forms.PictureBox
        Friend WithEvents cbxRequired As System.Windows.Forms.CheckBox
        Friend WithEvents pnlDateSelectorOptions As System.Windows.Forms.Panel
        Friend WithEvents rbtnUseDateSelectorPopup As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnUseDateSelectorDefault As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnUseDateSelectorAuto As System.Windows.Forms.RadioButton
        Friend WithEvents rbtnUseDateSelectorNo As System.Windows.Forms.RadioButton
        Friend WithEvents lblDateSelectorOption As System.Windows.Forms.Label
    End Class
End Namespace
