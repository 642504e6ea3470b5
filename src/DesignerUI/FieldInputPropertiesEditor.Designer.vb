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

        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.lblStylesFile = New System.Windows.Forms.Label()
            Me.rbtnDSFileDownLoad = New System.Windows.Forms.RadioButton()
            Me.pnlFileDownload = New System.Windows.Forms.Panel()
            Me.lblFieldLabel = New System.Windows.Forms.Label()
            Me.cmbField = New System.Windows.Forms.ComboBox()
            Me.pbxFlDownLoadFldHelp = New System.Windows.Forms.PictureBox()
            Me.txtTextFormat = New System.Windows.Forms.TextBox()
            Me.InfoTip3 = New InfoIconControl()
            Me.lblUseNullValueText = New System.Windows.Forms.Label()
            Me.lblUseTextFormat = New System.Windows.Forms.Label()
            Me.gbxEncoding = New System.Windows.Forms.GroupBox()
            Me.rbtnNoEncoding = New System.Windows.Forms.RadioButton()
            Me.rbtnEncodeWrap = New System.Windows.Forms.RadioButton()
            Me.rbtnEncodeNoWrap = New System.Windows.Forms.RadioButton()
            Me.gbxDisplayStyle = New LineEditorControl()
            Me.lblStyleOthers = New System.Windows.Forms.Label()
            Me.lblStylesButton = New System.Windows.Forms.Label()
            Me.lblStyleList = New System.Windows.Forms.Label()
            Me.lblStyleText = New System.Windows.Forms.Label()
            Me.rbtnDSLiteral = New System.Windows.Forms.RadioButton()
            Me.rbtnDSTextBox = New System.Windows.Forms.RadioButton()
            Me.rbtnDSLabel = New System.Windows.Forms.RadioButton()
            Me.rbtnDSDropDownList = New System.Windows.Forms.RadioButton()
            Me.rbtnDSListBox = New System.Windows.Forms.RadioButton()
            Me.rbtnDSRadioButtonList = New System.Windows.Forms.RadioButton()
            Me.rbtnDSPushButton = New System.Windows.Forms.RadioButton()
            Me.rbtnDSLinkButton = New System.Windows.Forms.RadioButton()
            Me.rbtnDSImageButton = New System.Windows.Forms.RadioButton()
            Me.rbtnDSImage = New System.Windows.Forms.RadioButton()
            Me.rbtnDSFileUpload = New System.Windows.Forms.RadioButton()
            Me.rbtnDSCheckBox = New System.Windows.Forms.RadioButton()
            Me.gbxDSOptions = New LineEditorControl()
            Me.pnlLiteralLabelStyleOptions = New System.Windows.Forms.Panel()
            Me.pnlTextBoxStyleOptions = New System.Windows.Forms.Panel()
            Me.pnlCheckBoxStyleOptions = New System.Windows.Forms.Panel()
            Me.pnlListStyleOptions = New System.Windows.Forms.Panel()
            Me.txtNullText = New System.Windows.Forms.TextBox()
            Me.InfoTip1 = New InfoIconControl()
            Me.lblTextBoxColumns = New System.Windows.Forms.Label()
            Me.lblTextBoxRows = New System.Windows.Forms.Label()
            Me.lblASPRows = New System.Windows.Forms.Label()
            Me.lblRTEHeightPixels = New System.Windows.Forms.Label()
            Me.lblRTEWidthPixels = New System.Windows.Forms.Label()
            Me.lblRTEHeight = New System.Windows.Forms.Label()
            Me.lblRTEWidth = New System.Windows.Forms.Label()
            Me.txtRTEHeight = New NumericTextBox()
            Me.txtRTEWidth = New NumericTextBox()
            Me.lblEditorType = New System.Windows.Forms.Label()
            Me.cmbEditorType = New System.Windows.Forms.ComboBox()
            Me.cmbShowAsHTML = New System.Windows.Forms.ComboBox()
            Me.lblShowAsHTML = New System.Windows.Forms.Label()
            Me.txtCheckedValue = New System.Windows.Forms.TextBox()
            Me.txtUncheckedValue = New System.Windows.Forms.TextBox()
            Me.lblCheckedValue = New System.Windows.Forms.Label()
            Me.lblUncheckedValue = New System.Windows.Forms.Label()
            Me.rbtnTMPassword = New System.Windows.Forms.RadioButton()
            Me.rbtnTMMultiLine = New System.Windows.Forms.RadioButton()
            Me.rbtnTMSingleLine = New System.Windows.Forms.RadioButton()
            Me.rbtnCreateFromDB = New System.Windows.Forms.RadioButton()
            Me.lblMaxItemsToDisplay = New System.Windows.Forms.Label()
            Me.rbtnSpecifyItems = New System.Windows.Forms.RadioButton()
            Me.pnlDisplayStyle = New System.Windows.Forms.Panel()
            Me.InfoTip2 = New InfoIconControl()
            Me.txtSpecifiedItems = New System.Windows.Forms.TextBox()
            Me.ttpToolTip = New System.Windows.Forms.ToolTip(Me.Components)
            Me.txtTextBoxColumns = New NumericTextBox()
            Me.txtTextBoxRows = New NumericTextBox()
            Me.txtMaxItemsToDisplay = New NumericTextBox()
            Me.pbxDisplayStyleHelp = New System.Windows.Forms.PictureBox()
            Me.btnEditDisplayProperties = New System.Windows.Forms.Button()
            Me.lblTableFieldLabel = New System.Windows.Forms.Label()
            Me.lblTableField = New System.Windows.Forms.Label()
            Me.lblNoTableField = New System.Windows.Forms.Label()
            Me.lblTextMode = New System.Windows.Forms.Label()
            Me.cbxSaveData = New System.Windows.Forms.CheckBox()
            Me.ttpSaveDataInfoTip = New InfoIconControl()
            Me.ttpDateSelectorInfoTip = New InfoIconControl()
            Me.cbxUseDateSelector = New System.Windows.Forms.CheckBox()
            Me.gbxDisplayFormat = New LineEditorControl()
            Me.cbxVisible = New System.Windows.Forms.CheckBox()
            Me.PictureBox1 = New System.Windows.Forms.PictureBox()
            Me.cmbDisplayFormat = New System.Windows.Forms.ComboBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.pbxListStyleHelp = New System.Windows.Forms.PictureBox()
            Me.cbxRequired = New System.Windows.Forms.CheckBox()
            Me.pnlDateSelectorOptions = New System.Windows.Forms.Panel()
            Me.rbtnUseDateSelectorPopup = New System.Windows.Forms.RadioButton()
            Me.rbtnUseDateSelectorDefault = New System.Windows.Forms.RadioButton()
            Me.rbtnUseDateSelectorAuto = New System.Windows.Forms.RadioButton()
            Me.rbtnUseDateSelectorNo = New System.Windows.Forms.RadioButton()
            Me.lblDateSelectorOption = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'lblStylesFile
            '
            Me.lblStylesFile.Name = "lblStylesFile"
            Me.lblStylesFile.Location = New System.Drawing.Point(8, 8)
            Me.lblStylesFile.Size = New System.Drawing.Size(320, 20)
            Me.lblStylesFile.TabIndex = 0
            Me.lblStylesFile.Text = "Styles File"
            Me.Controls.Add(Me.lblStylesFile)
            '
            'rbtnDSFileDownLoad
            '
            Me.rbtnDSFileDownLoad.Name = "rbtnDSFileDownLoad"
            Me.rbtnDSFileDownLoad.Location = New System.Drawing.Point(8, 34)
            Me.rbtnDSFileDownLoad.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSFileDownLoad.TabIndex = 1
            Me.rbtnDSFileDownLoad.Text = "DSFile Down Load"
            Me.Controls.Add(Me.rbtnDSFileDownLoad)
            '
            'pnlFileDownload
            '
            Me.pnlFileDownload.Name = "pnlFileDownload"
            Me.pnlFileDownload.Location = New System.Drawing.Point(8, 60)
            Me.pnlFileDownload.Size = New System.Drawing.Size(320, 96)
            Me.pnlFileDownload.TabIndex = 2
            Me.Controls.Add(Me.pnlFileDownload)
            '
            'lblFieldLabel
            '
            Me.lblFieldLabel.Name = "lblFieldLabel"
            Me.lblFieldLabel.Location = New System.Drawing.Point(8, 162)
            Me.lblFieldLabel.Size = New System.Drawing.Size(320, 20)
            Me.lblFieldLabel.TabIndex = 3
            Me.lblFieldLabel.Text = "Field"
            Me.Controls.Add(Me.lblFieldLabel)
            '
            'cmbField
            '
            Me.cmbField.Name = "cmbField"
            Me.cmbField.Location = New System.Drawing.Point(8, 188)
            Me.cmbField.Size = New System.Drawing.Size(320, 21)
            Me.cmbField.TabIndex = 4
            Me.Controls.Add(Me.cmbField)
            '
            'pbxFlDownLoadFldHelp
            '
            Me.pbxFlDownLoadFldHelp.Name = "pbxFlDownLoadFldHelp"
            Me.pbxFlDownLoadFldHelp.Location = New System.Drawing.Point(8, 215)
            Me.pbxFlDownLoadFldHelp.Size = New System.Drawing.Size(16, 16)
            Me.pbxFlDownLoadFldHelp.TabIndex = 5
            Me.Controls.Add(Me.pbxFlDownLoadFldHelp)
            '
            'txtTextFormat
            '
            Me.txtTextFormat.Name = "txtTextFormat"
            Me.txtTextFormat.Location = New System.Drawing.Point(8, 237)
            Me.txtTextFormat.Size = New System.Drawing.Size(320, 20)
            Me.txtTextFormat.TabIndex = 6
            Me.Controls.Add(Me.txtTextFormat)
            '
            'InfoTip3
            '
            Me.InfoTip3.Name = "InfoTip3"
            Me.InfoTip3.Location = New System.Drawing.Point(8, 263)
            Me.InfoTip3.Size = New System.Drawing.Size(16, 16)
            Me.InfoTip3.TabIndex = 7
            Me.Controls.Add(Me.InfoTip3)
            '
            'lblUseNullValueText
            '
            Me.lblUseNullValueText.Name = "lblUseNullValueText"
            Me.lblUseNullValueText.Location = New System.Drawing.Point(8, 285)
            Me.lblUseNullValueText.Size = New System.Drawing.Size(320, 20)
            Me.lblUseNullValueText.TabIndex = 8
            Me.lblUseNullValueText.Text = "Use Null Value Text"
            Me.Controls.Add(Me.lblUseNullValueText)
            '
            'lblUseTextFormat
            '
            Me.lblUseTextFormat.Name = "lblUseTextFormat"
            Me.lblUseTextFormat.Location = New System.Drawing.Point(8, 311)
            Me.lblUseTextFormat.Size = New System.Drawing.Size(320, 20)
            Me.lblUseTextFormat.TabIndex = 9
            Me.lblUseTextFormat.Text = "Use Text Format"
            Me.Controls.Add(Me.lblUseTextFormat)
            '
            'gbxEncoding
            '
            Me.gbxEncoding.Name = "gbxEncoding"
            Me.gbxEncoding.Location = New System.Drawing.Point(8, 337)
            Me.gbxEncoding.Size = New System.Drawing.Size(320, 96)
            Me.gbxEncoding.TabIndex = 10
            Me.gbxEncoding.Text = "Gbx Encoding"
            Me.Controls.Add(Me.gbxEncoding)
            '
            'rbtnNoEncoding
            '
            Me.rbtnNoEncoding.Name = "rbtnNoEncoding"
            Me.rbtnNoEncoding.Location = New System.Drawing.Point(8, 439)
            Me.rbtnNoEncoding.Size = New System.Drawing.Size(320, 20)
            Me.rbtnNoEncoding.TabIndex = 11
            Me.rbtnNoEncoding.Text = "No Encoding"
            Me.Controls.Add(Me.rbtnNoEncoding)
            '
            'rbtnEncodeWrap
            '
            Me.rbtnEncodeWrap.Name = "rbtnEncodeWrap"
            Me.rbtnEncodeWrap.Location = New System.Drawing.Point(8, 465)
            Me.rbtnEncodeWrap.Size = New System.Drawing.Size(320, 20)
            Me.rbtnEncodeWrap.TabIndex = 12
            Me.rbtnEncodeWrap.Text = "Encode Wrap"
            Me.Controls.Add(Me.rbtnEncodeWrap)
            '
            'rbtnEncodeNoWrap
            '
            Me.rbtnEncodeNoWrap.Name = "rbtnEncodeNoWrap"
            Me.rbtnEncodeNoWrap.Location = New System.Drawing.Point(8, 491)
            Me.rbtnEncodeNoWrap.Size = New System.Drawing.Size(320, 20)
            Me.rbtnEncodeNoWrap.TabIndex = 13
            Me.rbtnEncodeNoWrap.Text = "Encode No Wrap"
            Me.Controls.Add(Me.rbtnEncodeNoWrap)
            '
            'gbxDisplayStyle
            '
            Me.gbxDisplayStyle.Name = "gbxDisplayStyle"
            Me.gbxDisplayStyle.Location = New System.Drawing.Point(8, 517)
            Me.gbxDisplayStyle.Size = New System.Drawing.Size(320, 14)
            Me.gbxDisplayStyle.TabIndex = 14
            Me.Controls.Add(Me.gbxDisplayStyle)
            '
            'lblStyleOthers
            '
            Me.lblStyleOthers.Name = "lblStyleOthers"
            Me.lblStyleOthers.Location = New System.Drawing.Point(8, 537)
            Me.lblStyleOthers.Size = New System.Drawing.Size(320, 20)
            Me.lblStyleOthers.TabIndex = 15
            Me.lblStyleOthers.Text = "Style Others"
            Me.Controls.Add(Me.lblStyleOthers)
            '
            'lblStylesButton
            '
            Me.lblStylesButton.Name = "lblStylesButton"
            Me.lblStylesButton.Location = New System.Drawing.Point(8, 563)
            Me.lblStylesButton.Size = New System.Drawing.Size(320, 20)
            Me.lblStylesButton.TabIndex = 16
            Me.lblStylesButton.Text = "Styles"
            Me.Controls.Add(Me.lblStylesButton)
            '
            'lblStyleList
            '
            Me.lblStyleList.Name = "lblStyleList"
            Me.lblStyleList.Location = New System.Drawing.Point(8, 589)
            Me.lblStyleList.Size = New System.Drawing.Size(320, 20)
            Me.lblStyleList.TabIndex = 17
            Me.lblStyleList.Text = "Style List"
            Me.Controls.Add(Me.lblStyleList)
            '
            'lblStyleText
            '
            Me.lblStyleText.Name = "lblStyleText"
            Me.lblStyleText.Location = New System.Drawing.Point(8, 615)
            Me.lblStyleText.Size = New System.Drawing.Size(320, 20)
            Me.lblStyleText.TabIndex = 18
            Me.lblStyleText.Text = "Style Text"
            Me.Controls.Add(Me.lblStyleText)
            '
            'rbtnDSLiteral
            '
            Me.rbtnDSLiteral.Name = "rbtnDSLiteral"
            Me.rbtnDSLiteral.Location = New System.Drawing.Point(8, 641)
            Me.rbtnDSLiteral.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSLiteral.TabIndex = 19
            Me.rbtnDSLiteral.Text = "DSLiteral"
            Me.Controls.Add(Me.rbtnDSLiteral)
            '
            'rbtnDSTextBox
            '
            Me.rbtnDSTextBox.Name = "rbtnDSTextBox"
            Me.rbtnDSTextBox.Location = New System.Drawing.Point(8, 667)
            Me.rbtnDSTextBox.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSTextBox.TabIndex = 20
            Me.rbtnDSTextBox.Text = "DS"
            Me.Controls.Add(Me.rbtnDSTextBox)
            '
            'rbtnDSLabel
            '
            Me.rbtnDSLabel.Name = "rbtnDSLabel"
            Me.rbtnDSLabel.Location = New System.Drawing.Point(8, 693)
            Me.rbtnDSLabel.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSLabel.TabIndex = 21
            Me.rbtnDSLabel.Text = "DS"
            Me.Controls.Add(Me.rbtnDSLabel)
            '
            'rbtnDSDropDownList
            '
            Me.rbtnDSDropDownList.Name = "rbtnDSDropDownList"
            Me.rbtnDSDropDownList.Location = New System.Drawing.Point(8, 719)
            Me.rbtnDSDropDownList.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSDropDownList.TabIndex = 22
            Me.rbtnDSDropDownList.Text = "DSDrop Down List"
            Me.Controls.Add(Me.rbtnDSDropDownList)
            '
            'rbtnDSListBox
            '
            Me.rbtnDSListBox.Name = "rbtnDSListBox"
            Me.rbtnDSListBox.Location = New System.Drawing.Point(8, 745)
            Me.rbtnDSListBox.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSListBox.TabIndex = 23
            Me.rbtnDSListBox.Text = "DSList Box"
            Me.Controls.Add(Me.rbtnDSListBox)
            '
            'rbtnDSRadioButtonList
            '
            Me.rbtnDSRadioButtonList.Name = "rbtnDSRadioButtonList"
            Me.rbtnDSRadioButtonList.Location = New System.Drawing.Point(8, 771)
            Me.rbtnDSRadioButtonList.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSRadioButtonList.TabIndex = 24
            Me.rbtnDSRadioButtonList.Text = "DSRadio Button List"
            Me.Controls.Add(Me.rbtnDSRadioButtonList)
            '
            'rbtnDSPushButton
            '
            Me.rbtnDSPushButton.Name = "rbtnDSPushButton"
            Me.rbtnDSPushButton.Location = New System.Drawing.Point(8, 797)
            Me.rbtnDSPushButton.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSPushButton.TabIndex = 25
            Me.rbtnDSPushButton.Text = "DSPush"
            Me.Controls.Add(Me.rbtnDSPushButton)
            '
            'rbtnDSLinkButton
            '
            Me.rbtnDSLinkButton.Name = "rbtnDSLinkButton"
            Me.rbtnDSLinkButton.Location = New System.Drawing.Point(8, 823)
            Me.rbtnDSLinkButton.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSLinkButton.TabIndex = 26
            Me.rbtnDSLinkButton.Text = "DSLink"
            Me.Controls.Add(Me.rbtnDSLinkButton)
            '
            'rbtnDSImageButton
            '
            Me.rbtnDSImageButton.Name = "rbtnDSImageButton"
            Me.rbtnDSImageButton.Location = New System.Drawing.Point(8, 849)
            Me.rbtnDSImageButton.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSImageButton.TabIndex = 27
            Me.rbtnDSImageButton.Text = "DSImage"
            Me.Controls.Add(Me.rbtnDSImageButton)
            '
            'rbtnDSImage
            '
            Me.rbtnDSImage.Name = "rbtnDSImage"
            Me.rbtnDSImage.Location = New System.Drawing.Point(8, 875)
            Me.rbtnDSImage.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSImage.TabIndex = 28
            Me.rbtnDSImage.Text = "DSImage"
            Me.Controls.Add(Me.rbtnDSImage)
            '
            'rbtnDSFileUpload
            '
            Me.rbtnDSFileUpload.Name = "rbtnDSFileUpload"
            Me.rbtnDSFileUpload.Location = New System.Drawing.Point(8, 901)
            Me.rbtnDSFileUpload.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSFileUpload.TabIndex = 29
            Me.rbtnDSFileUpload.Text = "DSFile Upload"
            Me.Controls.Add(Me.rbtnDSFileUpload)
            '
            'rbtnDSCheckBox
            '
            Me.rbtnDSCheckBox.Name = "rbtnDSCheckBox"
            Me.rbtnDSCheckBox.Location = New System.Drawing.Point(8, 927)
            Me.rbtnDSCheckBox.Size = New System.Drawing.Size(320, 20)
            Me.rbtnDSCheckBox.TabIndex = 30
            Me.rbtnDSCheckBox.Text = "DS"
            Me.Controls.Add(Me.rbtnDSCheckBox)
            '
            'gbxDSOptions
            '
            Me.gbxDSOptions.Name = "gbxDSOptions"
            Me.gbxDSOptions.Location = New System.Drawing.Point(8, 953)
            Me.gbxDSOptions.Size = New System.Drawing.Size(320, 14)
            Me.gbxDSOptions.TabIndex = 31
            Me.Controls.Add(Me.gbxDSOptions)
            '
            'pnlLiteralLabelStyleOptions
            '
            Me.pnlLiteralLabelStyleOptions.Name = "pnlLiteralLabelStyleOptions"
            Me.pnlLiteralLabelStyleOptions.Location = New System.Drawing.Point(8, 973)
            Me.pnlLiteralLabelStyleOptions.Size = New System.Drawing.Size(320, 96)
            Me.pnlLiteralLabelStyleOptions.TabIndex = 32
            Me.Controls.Add(Me.pnlLiteralLabelStyleOptions)
            '
            'pnlTextBoxStyleOptions
            '
            Me.pnlTextBoxStyleOptions.Name = "pnlTextBoxStyleOptions"
            Me.pnlTextBoxStyleOptions.Location = New System.Drawing.Point(8, 1075)
            Me.pnlTextBoxStyleOptions.Size = New System.Drawing.Size(320, 96)
            Me.pnlTextBoxStyleOptions.TabIndex = 33
            Me.Controls.Add(Me.pnlTextBoxStyleOptions)
            '
            'pnlCheckBoxStyleOptions
            '
            Me.pnlCheckBoxStyleOptions.Name = "pnlCheckBoxStyleOptions"
            Me.pnlCheckBoxStyleOptions.Location = New System.Drawing.Point(8, 1177)
            Me.pnlCheckBoxStyleOptions.Size = New System.Drawing.Size(320, 96)
            Me.pnlCheckBoxStyleOptions.TabIndex = 34
            Me.Controls.Add(Me.pnlCheckBoxStyleOptions)
            '
            'pnlListStyleOptions
            '
            Me.pnlListStyleOptions.Name = "pnlListStyleOptions"
            Me.pnlListStyleOptions.Location = New System.Drawing.Point(8, 1279)
            Me.pnlListStyleOptions.Size = New System.Drawing.Size(320, 96)
            Me.pnlListStyleOptions.TabIndex = 35
            Me.Controls.Add(Me.pnlListStyleOptions)
            '
            'txtNullText
            '
            Me.txtNullText.Name = "txtNullText"
            Me.txtNullText.Location = New System.Drawing.Point(8, 1381)
            Me.txtNullText.Size = New System.Drawing.Size(320, 20)
            Me.txtNullText.TabIndex = 36
            Me.Controls.Add(Me.txtNullText)
            '
            'InfoTip1
            '
            Me.InfoTip1.Name = "InfoTip1"
            Me.InfoTip1.Location = New System.Drawing.Point(8, 1407)
            Me.InfoTip1.Size = New System.Drawing.Size(16, 16)
            Me.InfoTip1.TabIndex = 37
            Me.Controls.Add(Me.InfoTip1)
            '
            'lblTextBoxColumns
            '
            Me.lblTextBoxColumns.Name = "lblTextBoxColumns"
            Me.lblTextBoxColumns.Location = New System.Drawing.Point(8, 1429)
            Me.lblTextBoxColumns.Size = New System.Drawing.Size(320, 20)
            Me.lblTextBoxColumns.TabIndex = 38
            Me.lblTextBoxColumns.Text = "Text Box Columns"
            Me.Controls.Add(Me.lblTextBoxColumns)
            '
            'lblTextBoxRows
            '
            Me.lblTextBoxRows.Name = "lblTextBoxRows"
            Me.lblTextBoxRows.Location = New System.Drawing.Point(8, 1455)
            Me.lblTextBoxRows.Size = New System.Drawing.Size(320, 20)
            Me.lblTextBoxRows.TabIndex = 39
            Me.lblTextBoxRows.Text = "Text Box Rows"
            Me.Controls.Add(Me.lblTextBoxRows)
            '
            'lblASPRows
            '
            Me.lblASPRows.Name = "lblASPRows"
            Me.lblASPRows.Location = New System.Drawing.Point(8, 1481)
            Me.lblASPRows.Size = New System.Drawing.Size(320, 20)
            Me.lblASPRows.TabIndex = 40
            Me.lblASPRows.Text = "ASPRows"
            Me.Controls.Add(Me.lblASPRows)
            '
            'lblRTEHeightPixels
            '
            Me.lblRTEHeightPixels.Name = "lblRTEHeightPixels"
            Me.lblRTEHeightPixels.Location = New System.Drawing.Point(8, 1507)
            Me.lblRTEHeightPixels.Size = New System.Drawing.Size(320, 20)
            Me.lblRTEHeightPixels.TabIndex = 41
            Me.lblRTEHeightPixels.Text = "RTEHeight Pixels"
            Me.Controls.Add(Me.lblRTEHeightPixels)
            '
            'lblRTEWidthPixels
            '
            Me.lblRTEWidthPixels.Name = "lblRTEWidthPixels"
            Me.lblRTEWidthPixels.Location = New System.Drawing.Point(8, 1533)
            Me.lblRTEWidthPixels.Size = New System.Drawing.Size(320, 20)
            Me.lblRTEWidthPixels.TabIndex = 42
            Me.lblRTEWidthPixels.Text = "RTEWidth Pixels"
            Me.Controls.Add(Me.lblRTEWidthPixels)
            '
            'lblRTEHeight
            '
            Me.lblRTEHeight.Name = "lblRTEHeight"
            Me.lblRTEHeight.Location = New System.Drawing.Point(8, 1559)
            Me.lblRTEHeight.Size = New System.Drawing.Size(320, 20)
            Me.lblRTEHeight.TabIndex = 43
            Me.lblRTEHeight.Text = "RTEHeight"
            Me.Controls.Add(Me.lblRTEHeight)
            '
            'lblRTEWidth
            '
            Me.lblRTEWidth.Name = "lblRTEWidth"
            Me.lblRTEWidth.Location = New System.Drawing.Point(8, 1585)
            Me.lblRTEWidth.Size = New System.Drawing.Size(320, 20)
            Me.lblRTEWidth.TabIndex = 44
            Me.lblRTEWidth.Text = "RTEWidth"
            Me.Controls.Add(Me.lblRTEWidth)
            '
            'txtRTEHeight
            '
            Me.txtRTEHeight.Name = "txtRTEHeight"
            Me.txtRTEHeight.Location = New System.Drawing.Point(8, 1611)
            Me.txtRTEHeight.Size = New System.Drawing.Size(320, 20)
            Me.txtRTEHeight.TabIndex = 45
            Me.Controls.Add(Me.txtRTEHeight)
            '
            'txtRTEWidth
            '
            Me.txtRTEWidth.Name = "txtRTEWidth"
            Me.txtRTEWidth.Location = New System.Drawing.Point(8, 1637)
            Me.txtRTEWidth.Size = New System.Drawing.Size(320, 20)
            Me.txtRTEWidth.TabIndex = 46
            Me.Controls.Add(Me.txtRTEWidth)
            '
            'lblEditorType
            '
            Me.lblEditorType.Name = "lblEditorType"
            Me.lblEditorType.Location = New System.Drawing.Point(8, 1663)
            Me.lblEditorType.Size = New System.Drawing.Size(320, 20)
            Me.lblEditorType.TabIndex = 47
            Me.lblEditorType.Text = "Editor Type"
            Me.Controls.Add(Me.lblEditorType)
            '
            'cmbEditorType
            '
            Me.cmbEditorType.Name = "cmbEditorType"
            Me.cmbEditorType.Location = New System.Drawing.Point(8, 1689)
            Me.cmbEditorType.Size = New System.Drawing.Size(320, 21)
            Me.cmbEditorType.TabIndex = 48
            Me.Controls.Add(Me.cmbEditorType)
            '
            'cmbShowAsHTML
            '
            Me.cmbShowAsHTML.Name = "cmbShowAsHTML"
            Me.cmbShowAsHTML.Location = New System.Drawing.Point(8, 1716)
            Me.cmbShowAsHTML.Size = New System.Drawing.Size(320, 21)
            Me.cmbShowAsHTML.TabIndex = 49
            Me.Controls.Add(Me.cmbShowAsHTML)
            '
            'lblShowAsHTML
            '
            Me.lblShowAsHTML.Name = "lblShowAsHTML"
            Me.lblShowAsHTML.Location = New System.Drawing.Point(8, 1743)
            Me.lblShowAsHTML.Size = New System.Drawing.Size(320, 20)
            Me.lblShowAsHTML.TabIndex = 50
            Me.lblShowAsHTML.Text = "Show As HTML"
            Me.Controls.Add(Me.lblShowAsHTML)
            '
            'txtCheckedValue
            '
            Me.txtCheckedValue.Name = "txtCheckedValue"
            Me.txtCheckedValue.Location = New System.Drawing.Point(8, 1769)
            Me.txtCheckedValue.Size = New System.Drawing.Size(320, 20)
            Me.txtCheckedValue.TabIndex = 51
            Me.Controls.Add(Me.txtCheckedValue)
            '
            'txtUncheckedValue
            '
            Me.txtUncheckedValue.Name = "txtUncheckedValue"
            Me.txtUncheckedValue.Location = New System.Drawing.Point(8, 1795)
            Me.txtUncheckedValue.Size = New System.Drawing.Size(320, 20)
            Me.txtUncheckedValue.TabIndex = 52
            Me.Controls.Add(Me.txtUncheckedValue)
            '
            'lblCheckedValue
            '
            Me.lblCheckedValue.Name = "lblCheckedValue"
            Me.lblCheckedValue.Location = New System.Drawing.Point(8, 1821)
            Me.lblCheckedValue.Size = New System.Drawing.Size(320, 20)
            Me.lblCheckedValue.TabIndex = 53
            Me.lblCheckedValue.Text = "Checked Value"
            Me.Controls.Add(Me.lblCheckedValue)
            '
            'lblUncheckedValue
            '
            Me.lblUncheckedValue.Name = "lblUncheckedValue"
            Me.lblUncheckedValue.Location = New System.Drawing.Point(8, 1847)
            Me.lblUncheckedValue.Size = New System.Drawing.Size(320, 20)
            Me.lblUncheckedValue.TabIndex = 54
            Me.lblUncheckedValue.Text = "Unchecked Value"
            Me.Controls.Add(Me.lblUncheckedValue)
            '
            'rbtnTMPassword
            '
            Me.rbtnTMPassword.Name = "rbtnTMPassword"
            Me.rbtnTMPassword.Location = New System.Drawing.Point(8, 1873)
            Me.rbtnTMPassword.Size = New System.Drawing.Size(320, 20)
            Me.rbtnTMPassword.TabIndex = 55
            Me.rbtnTMPassword.Text = "TMPassword"
            Me.Controls.Add(Me.rbtnTMPassword)
            '
            'rbtnTMMultiLine
            '
            Me.rbtnTMMultiLine.Name = "rbtnTMMultiLine"
            Me.rbtnTMMultiLine.Location = New System.Drawing.Point(8, 1899)
            Me.rbtnTMMultiLine.Size = New System.Drawing.Size(320, 20)
            Me.rbtnTMMultiLine.TabIndex = 56
            Me.rbtnTMMultiLine.Text = "TMMulti Line"
            Me.Controls.Add(Me.rbtnTMMultiLine)
            '
            'rbtnTMSingleLine
            '
            Me.rbtnTMSingleLine.Name = "rbtnTMSingleLine"
            Me.rbtnTMSingleLine.Location = New System.Drawing.Point(8, 1925)
            Me.rbtnTMSingleLine.Size = New System.Drawing.Size(320, 20)
            Me.rbtnTMSingleLine.TabIndex = 57
            Me.rbtnTMSingleLine.Text = "TMSingle Line"
            Me.Controls.Add(Me.rbtnTMSingleLine)
            '
            'rbtnCreateFromDB
            '
            Me.rbtnCreateFromDB.Name = "rbtnCreateFromDB"
            Me.rbtnCreateFromDB.Location = New System.Drawing.Point(8, 1951)
            Me.rbtnCreateFromDB.Size = New System.Drawing.Size(320, 20)
            Me.rbtnCreateFromDB.TabIndex = 58
            Me.rbtnCreateFromDB.Text = "Create From DB"
            Me.Controls.Add(Me.rbtnCreateFromDB)
            '
            'lblMaxItemsToDisplay
            '
            Me.lblMaxItemsToDisplay.Name = "lblMaxItemsToDisplay"
            Me.lblMaxItemsToDisplay.Location = New System.Drawing.Point(8, 1977)
            Me.lblMaxItemsToDisplay.Size = New System.Drawing.Size(320, 20)
            Me.lblMaxItemsToDisplay.TabIndex = 59
            Me.lblMaxItemsToDisplay.Text = "Max Items To Display"
            Me.Controls.Add(Me.lblMaxItemsToDisplay)
            '
            'rbtnSpecifyItems
            '
            Me.rbtnSpecifyItems.Name = "rbtnSpecifyItems"
            Me.rbtnSpecifyItems.Location = New System.Drawing.Point(8, 2003)
            Me.rbtnSpecifyItems.Size = New System.Drawing.Size(320, 20)
            Me.rbtnSpecifyItems.TabIndex = 60
            Me.rbtnSpecifyItems.Text = "Specify Items"
            Me.Controls.Add(Me.rbtnSpecifyItems)
            '
            'pnlDisplayStyle
            '
            Me.pnlDisplayStyle.Name = "pnlDisplayStyle"
            Me.pnlDisplayStyle.Location = New System.Drawing.Point(8, 2029)
            Me.pnlDisplayStyle.Size = New System.Drawing.Size(320, 96)
            Me.pnlDisplayStyle.TabIndex = 61
            Me.Controls.Add(Me.pnlDisplayStyle)
            '
            'InfoTip2
            '
            Me.InfoTip2.Name = "InfoTip2"
            Me.InfoTip2.Location = New System.Drawing.Point(8, 2131)
            Me.InfoTip2.Size = New System.Drawing.Size(16, 16)
            Me.InfoTip2.TabIndex = 62
            Me.Controls.Add(Me.InfoTip2)
            '
            'txtSpecifiedItems
            '
            Me.txtSpecifiedItems.Name = "txtSpecifiedItems"
            Me.txtSpecifiedItems.Location = New System.Drawing.Point(8, 2153)
            Me.txtSpecifiedItems.Size = New System.Drawing.Size(320, 20)
            Me.txtSpecifiedItems.TabIndex = 63
            Me.Controls.Add(Me.txtSpecifiedItems)
            '
            'txtTextBoxColumns
            '
            Me.txtTextBoxColumns.Name = "txtTextBoxColumns"
            Me.txtTextBoxColumns.Location = New System.Drawing.Point(8, 2179)
            Me.txtTextBoxColumns.Size = New System.Drawing.Size(320, 20)
            Me.txtTextBoxColumns.TabIndex = 64
            Me.Controls.Add(Me.txtTextBoxColumns)
            '
            'txtTextBoxRows
            '
            Me.txtTextBoxRows.Name = "txtTextBoxRows"
            Me.txtTextBoxRows.Location = New System.Drawing.Point(8, 2205)
            Me.txtTextBoxRows.Size = New System.Drawing.Size(320, 20)
            Me.txtTextBoxRows.TabIndex = 65
            Me.Controls.Add(Me.txtTextBoxRows)
            '
            'txtMaxItemsToDisplay
            '
            Me.txtMaxItemsToDisplay.Name = "txtMaxItemsToDisplay"
            Me.txtMaxItemsToDisplay.Location = New System.Drawing.Point(8, 2231)
            Me.txtMaxItemsToDisplay.Size = New System.Drawing.Size(320, 20)
            Me.txtMaxItemsToDisplay.TabIndex = 66
            Me.Controls.Add(Me.txtMaxItemsToDisplay)
            '
            'pbxDisplayStyleHelp
            '
            Me.pbxDisplayStyleHelp.Name = "pbxDisplayStyleHelp"
            Me.pbxDisplayStyleHelp.Location = New System.Drawing.Point(8, 2257)
            Me.pbxDisplayStyleHelp.Size = New System.Drawing.Size(16, 16)
            Me.pbxDisplayStyleHelp.TabIndex = 67
            Me.Controls.Add(Me.pbxDisplayStyleHelp)
            '
            'btnEditDisplayProperties
            '
            Me.btnEditDisplayProperties.Name = "btnEditDisplayProperties"
            Me.btnEditDisplayProperties.Location = New System.Drawing.Point(8, 2279)
            Me.btnEditDisplayProperties.Size = New System.Drawing.Size(90, 24)
            Me.btnEditDisplayProperties.TabIndex = 68
            Me.btnEditDisplayProperties.Text = "Edit Display Properties"
            Me.Controls.Add(Me.btnEditDisplayProperties)
            '
            'lblTableFieldLabel
            '
            Me.lblTableFieldLabel.Name = "lblTableFieldLabel"
            Me.lblTableFieldLabel.Location = New System.Drawing.Point(8, 2309)
            Me.lblTableFieldLabel.Size = New System.Drawing.Size(320, 20)
            Me.lblTableFieldLabel.TabIndex = 69
            Me.lblTableFieldLabel.Text = "Table Field"
            Me.Controls.Add(Me.lblTableFieldLabel)
            '
            'lblTableField
            '
            Me.lblTableField.Name = "lblTableField"
            Me.lblTableField.Location = New System.Drawing.Point(8, 2335)
            Me.lblTableField.Size = New System.Drawing.Size(320, 20)
            Me.lblTableField.TabIndex = 70
            Me.lblTableField.Text = "Table"
            Me.Controls.Add(Me.lblTableField)
            '
            'lblNoTableField
            '
            Me.lblNoTableField.Name = "lblNoTableField"
            Me.lblNoTableField.Location = New System.Drawing.Point(8, 2361)
            Me.lblNoTableField.Size = New System.Drawing.Size(320, 20)
            Me.lblNoTableField.TabIndex = 71
            Me.lblNoTableField.Text = "No Table"
            Me.Controls.Add(Me.lblNoTableField)
            '
            'lblTextMode
            '
            Me.lblTextMode.Name = "lblTextMode"
            Me.lblTextMode.Location = New System.Drawing.Point(8, 2387)
            Me.lblTextMode.Size = New System.Drawing.Size(320, 20)
            Me.lblTextMode.TabIndex = 72
            Me.lblTextMode.Text = "Text Mode"
            Me.Controls.Add(Me.lblTextMode)
            '
            'cbxSaveData
            '
            Me.cbxSaveData.Name = "cbxSaveData"
            Me.cbxSaveData.Location = New System.Drawing.Point(8, 2413)
            Me.cbxSaveData.Size = New System.Drawing.Size(320, 20)
            Me.cbxSaveData.TabIndex = 73
            Me.cbxSaveData.Text = "Save Data"
            Me.Controls.Add(Me.cbxSaveData)
            '
            'ttpSaveDataInfoTip
            '
            Me.ttpSaveDataInfoTip.Name = "ttpSaveDataInfoTip"
            Me.ttpSaveDataInfoTip.Location = New System.Drawing.Point(8, 2439)
            Me.ttpSaveDataInfoTip.Size = New System.Drawing.Size(16, 16)
            Me.ttpSaveDataInfoTip.TabIndex = 74
            Me.Controls.Add(Me.ttpSaveDataInfoTip)
            '
            'ttpDateSelectorInfoTip
            '
            Me.ttpDateSelectorInfoTip.Name = "ttpDateSelectorInfoTip"
            Me.ttpDateSelectorInfoTip.Location = New System.Drawing.Point(8, 2461)
            Me.ttpDateSelectorInfoTip.Size = New System.Drawing.Size(16, 16)
            Me.ttpDateSelectorInfoTip.TabIndex = 75
            Me.Controls.Add(Me.ttpDateSelectorInfoTip)
            '
            'cbxUseDateSelector
            '
            Me.cbxUseDateSelector.Name = "cbxUseDateSelector"
            Me.cbxUseDateSelector.Location = New System.Drawing.Point(8, 2483)
            Me.cbxUseDateSelector.Size = New System.Drawing.Size(320, 20)
            Me.cbxUseDateSelector.TabIndex = 76
            Me.cbxUseDateSelector.Text = "Use Date Selector"
            Me.Controls.Add(Me.cbxUseDateSelector)
            '
            'gbxDisplayFormat
            '
            Me.gbxDisplayFormat.Name = "gbxDisplayFormat"
            Me.gbxDisplayFormat.Location = New System.Drawing.Point(8, 2509)
            Me.gbxDisplayFormat.Size = New System.Drawing.Size(320, 14)
            Me.gbxDisplayFormat.TabIndex = 77
            Me.Controls.Add(Me.gbxDisplayFormat)
            '
            'cbxVisible
            '
            Me.cbxVisible.Name = "cbxVisible"
            Me.cbxVisible.Location = New System.Drawing.Point(8, 2529)
            Me.cbxVisible.Size = New System.Drawing.Size(320, 20)
            Me.cbxVisible.TabIndex = 78
            Me.cbxVisible.Text = "Visible"
            Me.Controls.Add(Me.cbxVisible)
            '
            'PictureBox1
            '
            Me.PictureBox1.Name = "PictureBox1"
            Me.PictureBox1.Location = New System.Drawing.Point(8, 2555)
            Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
            Me.PictureBox1.TabIndex = 79
            Me.Controls.Add(Me.PictureBox1)
            '
            'cmbDisplayFormat
            '
            Me.cmbDisplayFormat.Name = "cmbDisplayFormat"
            Me.cmbDisplayFormat.Location = New System.Drawing.Point(8, 2577)
            Me.cmbDisplayFormat.Size = New System.Drawing.Size(320, 21)
            Me.cmbDisplayFormat.TabIndex = 80
            Me.Controls.Add(Me.cmbDisplayFormat)
            '
            'Label1
            '
            Me.Label1.Name = "Label1"
            Me.Label1.Location = New System.Drawing.Point(8, 2604)
            Me.Label1.Size = New System.Drawing.Size(320, 20)
            Me.Label1.TabIndex = 81
            Me.Label1.Text = "Label1"
            Me.Controls.Add(Me.Label1)
            '
            'pbxListStyleHelp
            '
            Me.pbxListStyleHelp.Name = "pbxListStyleHelp"
            Me.pbxListStyleHelp.Location = New System.Drawing.Point(8, 2630)
            Me.pbxListStyleHelp.Size = New System.Drawing.Size(16, 16)
            Me.pbxListStyleHelp.TabIndex = 82
            Me.Controls.Add(Me.pbxListStyleHelp)
            '
            'cbxRequired
            '
            Me.cbxRequired.Name = "cbxRequired"
            Me.cbxRequired.Location = New System.Drawing.Point(8, 2652)
            Me.cbxRequired.Size = New System.Drawing.Size(320, 20)
            Me.cbxRequired.TabIndex = 83
            Me.cbxRequired.Text = "Required"
            Me.Controls.Add(Me.cbxRequired)
            '
            'pnlDateSelectorOptions
            '
            Me.pnlDateSelectorOptions.Name = "pnlDateSelectorOptions"
            Me.pnlDateSelectorOptions.Location = New System.Drawing.Point(8, 2678)
            Me.pnlDateSelectorOptions.Size = New System.Drawing.Size(320, 96)
            Me.pnlDateSelectorOptions.TabIndex = 84
            Me.Controls.Add(Me.pnlDateSelectorOptions)
            '
            'rbtnUseDateSelectorPopup
            '
            Me.rbtnUseDateSelectorPopup.Name = "rbtnUseDateSelectorPopup"
            Me.rbtnUseDateSelectorPopup.Location = New System.Drawing.Point(8, 2780)
            Me.rbtnUseDateSelectorPopup.Size = New System.Drawing.Size(320, 20)
            Me.rbtnUseDateSelectorPopup.TabIndex = 85
            Me.rbtnUseDateSelectorPopup.Text = "Use Date Selector Popup"
            Me.Controls.Add(Me.rbtnUseDateSelectorPopup)
            '
            'rbtnUseDateSelectorDefault
            '
            Me.rbtnUseDateSelectorDefault.Name = "rbtnUseDateSelectorDefault"
            Me.rbtnUseDateSelectorDefault.Location = New System.Drawing.Point(8, 2806)
            Me.rbtnUseDateSelectorDefault.Size = New System.Drawing.Size(320, 20)
            Me.rbtnUseDateSelectorDefault.TabIndex = 86
            Me.rbtnUseDateSelectorDefault.Text = "Use Date Selector Default"
            Me.Controls.Add(Me.rbtnUseDateSelectorDefault)
            '
            'rbtnUseDateSelectorAuto
            '
            Me.rbtnUseDateSelectorAuto.Name = "rbtnUseDateSelectorAuto"
            Me.rbtnUseDateSelectorAuto.Location = New System.Drawing.Point(8, 2832)
            Me.rbtnUseDateSelectorAuto.Size = New System.Drawing.Size(320, 20)
            Me.rbtnUseDateSelectorAuto.TabIndex = 87
            Me.rbtnUseDateSelectorAuto.Text = "Use Date Selector Auto"
            Me.Controls.Add(Me.rbtnUseDateSelectorAuto)
            '
            'rbtnUseDateSelectorNo
            '
            Me.rbtnUseDateSelectorNo.Name = "rbtnUseDateSelectorNo"
            Me.rbtnUseDateSelectorNo.Location = New System.Drawing.Point(8, 2858)
            Me.rbtnUseDateSelectorNo.Size = New System.Drawing.Size(320, 20)
            Me.rbtnUseDateSelectorNo.TabIndex = 88
            Me.rbtnUseDateSelectorNo.Text = "Use Date Selector No"
            Me.Controls.Add(Me.rbtnUseDateSelectorNo)
            '
            'lblDateSelectorOption
            '
            Me.lblDateSelectorOption.Name = "lblDateSelectorOption"
            Me.lblDateSelectorOption.Location = New System.Drawing.Point(8, 2884)
            Me.lblDateSelectorOption.Size = New System.Drawing.Size(320, 20)
            Me.lblDateSelectorOption.TabIndex = 89
            Me.lblDateSelectorOption.Text = "Date Selector Option"
            Me.Controls.Add(Me.lblDateSelectorOption)
            '
            'FieldInputPropertiesEditor
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 640)
            Me.Name = "FieldInputPropertiesEditor"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
