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

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnParameterName = New GalvaVik.DesignerUI.LineEditorControl()
        Me.pvParameterValue = New GalvaVik.DesignerUI.LineEditorControl()
        Me.pnlParameterValue = New System.Windows.Forms.Panel()
        Me.uURLencoding = New GalvaVik.DesignerUI.LineEditorControl()
        Me.lblParameterName = New System.Windows.Forms.Label()
        Me.txtParameterName = New System.Windows.Forms.TextBox()
        Me.cmbBoxRecordControl = New System.Windows.Forms.ComboBox()
        Me.rbtnPrimaryKey = New System.Windows.Forms.RadioButton()
        Me.rbtnForeignKey = New System.Windows.Forms.RadioButton()
        Me.rbtnFieldValue = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.txtConstant = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.UseURLEncode = New System.Windows.Forms.CheckBox()
        Me.urlEncodePanel = New System.Windows.Forms.Panel()
        Me.lineBreakPanel = New System.Windows.Forms.Panel()
        Me.fieldValueConversionPanel = New System.Windows.Forms.Panel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.rbtnPageCount = New System.Windows.Forms.RadioButton()
        Me.rbtnTableName = New System.Windows.Forms.RadioButton()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.cmbFieldValue = New System.Windows.Forms.ComboBox()
        Me.cmbForeignKey = New System.Windows.Forms.ComboBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.rbtnConstant = New System.Windows.Forms.RadioButton()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.rbtnDataValue = New System.Windows.Forms.RadioButton()
        Me.rbtnStringConversion = New System.Windows.Forms.RadioButton()
        Me.rbtnFieldDisplayFormat = New System.Windows.Forms.RadioButton()
        Me.rbtnReparsable = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'pnParameterName
        '
        Me.pnParameterName.Name = "pnParameterName"
        Me.pnParameterName.Location = New System.Drawing.Point(8, 8)
        Me.pnParameterName.Size = New System.Drawing.Size(320, 14)
        Me.pnParameterName.TabIndex = 0
        Me.Controls.Add(Me.pnParameterName)
        '
        'pvParameterValue
        '
        Me.pvParameterValue.Name = "pvParameterValue"
        Me.pvParameterValue.Location = New System.Drawing.Point(8, 28)
        Me.pvParameterValue.Size = New System.Drawing.Size(320, 14)
        Me.pvParameterValue.TabIndex = 1
        Me.Controls.Add(Me.pvParameterValue)
        '
        'pnlParameterValue
        '
        Me.pnlParameterValue.Name = "pnlParameterValue"
        Me.pnlParameterValue.Location = New System.Drawing.Point(8, 48)
        Me.pnlParameterValue.Size = New System.Drawing.Size(320, 96)
        Me.pnlParameterValue.TabIndex = 2
        Me.Controls.Add(Me.pnlParameterValue)
        '
        'uURLencoding
        '
        Me.uURLencoding.Name = "uURLencoding"
        Me.uURLencoding.Location = New System.Drawing.Point(8, 150)
        Me.uURLencoding.Size = New System.Drawing.Size(320, 14)
        Me.uURLencoding.TabIndex = 3
        Me.Controls.Add(Me.uURLencoding)
        '
        'lblParameterName
        '
        Me.lblParameterName.Name = "lblParameterName"
        Me.lblParameterName.Location = New System.Drawing.Point(8, 170)
        Me.lblParameterName.Size = New System.Drawing.Size(320, 20)
        Me.lblParameterName.TabIndex = 4
        Me.lblParameterName.Text = "Parameter Name"
        Me.Controls.Add(Me.lblParameterName)
        '
        'txtParameterName
        '
        Me.txtParameterName.Name = "txtParameterName"
        Me.txtParameterName.Location = New System.Drawing.Point(8, 196)
        Me.txtParameterName.Size = New System.Drawing.Size(320, 20)
        Me.txtParameterName.TabIndex = 5
        Me.Controls.Add(Me.txtParameterName)
        '
        'cmbBoxRecordControl
        '
        Me.cmbBoxRecordControl.Name = "cmbBoxRecordControl"
        Me.cmbBoxRecordControl.Location = New System.Drawing.Point(8, 222)
        Me.cmbBoxRecordControl.Size = New System.Drawing.Size(320, 21)
        Me.cmbBoxRecordControl.TabIndex = 6
        Me.Controls.Add(Me.cmbBoxRecordControl)
        '
        'rbtnPrimaryKey
        '
        Me.rbtnPrimaryKey.Name = "rbtnPrimaryKey"
        Me.rbtnPrimaryKey.Location = New System.Drawing.Point(8, 249)
        Me.rbtnPrimaryKey.Size = New System.Drawing.Size(320, 20)
        Me.rbtnPrimaryKey.TabIndex = 7
        Me.rbtnPrimaryKey.Text = "Primary Key"
        Me.Controls.Add(Me.rbtnPrimaryKey)
        '
        'rbtnForeignKey
        '
        Me.rbtnForeignKey.Name = "rbtnForeignKey"
        Me.rbtnForeignKey.Location = New System.Drawing.Point(8, 275)
        Me.rbtnForeignKey.Size = New System.Drawing.Size(320, 20)
        Me.rbtnForeignKey.TabIndex = 8
        Me.rbtnForeignKey.Text = "Foreign Key"
        Me.Controls.Add(Me.rbtnForeignKey)
        '
        'rbtnFieldValue
        '
        Me.rbtnFieldValue.Name = "rbtnFieldValue"
        Me.rbtnFieldValue.Location = New System.Drawing.Point(8, 301)
        Me.rbtnFieldValue.Size = New System.Drawing.Size(320, 20)
        Me.rbtnFieldValue.TabIndex = 9
        Me.rbtnFieldValue.Text = "Field Value"
        Me.Controls.Add(Me.rbtnFieldValue)
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Location = New System.Drawing.Point(8, 327)
        Me.Panel1.Size = New System.Drawing.Size(320, 96)
        Me.Panel1.TabIndex = 10
        Me.Controls.Add(Me.Panel1)
        '
        'Panel2
        '
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Location = New System.Drawing.Point(8, 429)
        Me.Panel2.Size = New System.Drawing.Size(320, 96)
        Me.Panel2.TabIndex = 11
        Me.Controls.Add(Me.Panel2)
        '
        'Panel3
        '
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Location = New System.Drawing.Point(8, 531)
        Me.Panel3.Size = New System.Drawing.Size(320, 96)
        Me.Panel3.TabIndex = 12
        Me.Controls.Add(Me.Panel3)
        '
        'txtConstant
        '
        Me.txtConstant.Name = "txtConstant"
        Me.txtConstant.Location = New System.Drawing.Point(8, 633)
        Me.txtConstant.Size = New System.Drawing.Size(320, 20)
        Me.txtConstant.TabIndex = 13
        Me.Controls.Add(Me.txtConstant)
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Location = New System.Drawing.Point(8, 659)
        Me.btnCancel.Size = New System.Drawing.Size(90, 24)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Cancel"
        Me.Controls.Add(Me.btnCancel)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(8, 689)
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 15
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'Panel5
        '
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Location = New System.Drawing.Point(8, 719)
        Me.Panel5.Size = New System.Drawing.Size(320, 96)
        Me.Panel5.TabIndex = 16
        Me.Controls.Add(Me.Panel5)
        '
        'UseURLEncode
        '
        Me.UseURLEncode.Name = "UseURLEncode"
        Me.UseURLEncode.Location = New System.Drawing.Point(8, 821)
        Me.UseURLEncode.Size = New System.Drawing.Size(320, 20)
        Me.UseURLEncode.TabIndex = 17
        Me.UseURLEncode.Text = "Use URLEncode"
        Me.Controls.Add(Me.UseURLEncode)
        '
        'urlEncodePanel
        '
        Me.urlEncodePanel.Name = "urlEncodePanel"
        Me.urlEncodePanel.Location = New System.Drawing.Point(8, 847)
        Me.urlEncodePanel.Size = New System.Drawing.Size(320, 96)
        Me.urlEncodePanel.TabIndex = 18
        Me.Controls.Add(Me.urlEncodePanel)
        '
        'lineBreakPanel
        '
        Me.lineBreakPanel.Name = "lineBreakPanel"
        Me.lineBreakPanel.Location = New System.Drawing.Point(8, 949)
        Me.lineBreakPanel.Size = New System.Drawing.Size(320, 96)
        Me.lineBreakPanel.TabIndex = 19
        Me.Controls.Add(Me.lineBreakPanel)
        '
        'fieldValueConversionPanel
        '
        Me.fieldValueConversionPanel.Name = "fieldValueConversionPanel"
        Me.fieldValueConversionPanel.Location = New System.Drawing.Point(8, 1051)
        Me.fieldValueConversionPanel.Size = New System.Drawing.Size(320, 96)
        Me.fieldValueConversionPanel.TabIndex = 20
        Me.Controls.Add(Me.fieldValueConversionPanel)
        '
        'btnHelp
        '
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Location = New System.Drawing.Point(8, 1153)
        Me.btnHelp.Size = New System.Drawing.Size(90, 24)
        Me.btnHelp.TabIndex = 21
        Me.btnHelp.Text = "Help"
        Me.Controls.Add(Me.btnHelp)
        '
        'rbtnPageCount
        '
        Me.rbtnPageCount.Name = "rbtnPageCount"
        Me.rbtnPageCount.Location = New System.Drawing.Point(8, 1183)
        Me.rbtnPageCount.Size = New System.Drawing.Size(320, 20)
        Me.rbtnPageCount.TabIndex = 22
        Me.rbtnPageCount.Text = "Page Count"
        Me.Controls.Add(Me.rbtnPageCount)
        '
        'rbtnTableName
        '
        Me.rbtnTableName.Name = "rbtnTableName"
        Me.rbtnTableName.Location = New System.Drawing.Point(8, 1209)
        Me.rbtnTableName.Size = New System.Drawing.Size(320, 20)
        Me.rbtnTableName.TabIndex = 23
        Me.rbtnTableName.Text = "Table Name"
        Me.Controls.Add(Me.rbtnTableName)
        '
        'Panel4
        '
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Location = New System.Drawing.Point(8, 1235)
        Me.Panel4.Size = New System.Drawing.Size(320, 96)
        Me.Panel4.TabIndex = 24
        Me.Controls.Add(Me.Panel4)
        '
        'cmbFieldValue
        '
        Me.cmbFieldValue.Name = "cmbFieldValue"
        Me.cmbFieldValue.Location = New System.Drawing.Point(8, 1337)
        Me.cmbFieldValue.Size = New System.Drawing.Size(320, 21)
        Me.cmbFieldValue.TabIndex = 25
        Me.Controls.Add(Me.cmbFieldValue)
        '
        'cmbForeignKey
        '
        Me.cmbForeignKey.Name = "cmbForeignKey"
        Me.cmbForeignKey.Location = New System.Drawing.Point(8, 1364)
        Me.cmbForeignKey.Size = New System.Drawing.Size(320, 21)
        Me.cmbForeignKey.TabIndex = 26
        Me.Controls.Add(Me.cmbForeignKey)
        '
        'Panel6
        '
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Location = New System.Drawing.Point(8, 1391)
        Me.Panel6.Size = New System.Drawing.Size(320, 96)
        Me.Panel6.TabIndex = 27
        Me.Controls.Add(Me.Panel6)
        '
        'rbtnConstant
        '
        Me.rbtnConstant.Name = "rbtnConstant"
        Me.rbtnConstant.Location = New System.Drawing.Point(8, 1493)
        Me.rbtnConstant.Size = New System.Drawing.Size(320, 20)
        Me.rbtnConstant.TabIndex = 28
        Me.rbtnConstant.Text = "Constant"
        Me.Controls.Add(Me.rbtnConstant)
        '
        'Panel7
        '
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Location = New System.Drawing.Point(8, 1519)
        Me.Panel7.Size = New System.Drawing.Size(320, 96)
        Me.Panel7.TabIndex = 29
        Me.Controls.Add(Me.Panel7)
        '
        'rbtnDataValue
        '
        Me.rbtnDataValue.Name = "rbtnDataValue"
        Me.rbtnDataValue.Location = New System.Drawing.Point(8, 1621)
        Me.rbtnDataValue.Size = New System.Drawing.Size(320, 20)
        Me.rbtnDataValue.TabIndex = 30
        Me.rbtnDataValue.Text = "Data Value"
        Me.Controls.Add(Me.rbtnDataValue)
        '
        'rbtnStringConversion
        '
        Me.rbtnStringConversion.Name = "rbtnStringConversion"
        Me.rbtnStringConversion.Location = New System.Drawing.Point(8, 1647)
        Me.rbtnStringConversion.Size = New System.Drawing.Size(320, 20)
        Me.rbtnStringConversion.TabIndex = 31
        Me.rbtnStringConversion.Text = "String Conversion"
        Me.Controls.Add(Me.rbtnStringConversion)
        '
        'rbtnFieldDisplayFormat
        '
        Me.rbtnFieldDisplayFormat.Name = "rbtnFieldDisplayFormat"
        Me.rbtnFieldDisplayFormat.Location = New System.Drawing.Point(8, 1673)
        Me.rbtnFieldDisplayFormat.Size = New System.Drawing.Size(320, 20)
        Me.rbtnFieldDisplayFormat.TabIndex = 32
        Me.rbtnFieldDisplayFormat.Text = "Field Display Format"
        Me.Controls.Add(Me.rbtnFieldDisplayFormat)
        '
        'rbtnReparsable
        '
        Me.rbtnReparsable.Name = "rbtnReparsable"
        Me.rbtnReparsable.Location = New System.Drawing.Point(8, 1699)
        Me.rbtnReparsable.Size = New System.Drawing.Size(320, 20)
        Me.rbtnReparsable.TabIndex = 33
        Me.rbtnReparsable.Text = "Reparsable"
        Me.Controls.Add(Me.rbtnReparsable)
        '
        'UrlParameterForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 640)
        Me.Name = "UrlParameterForm"
        Me.ResumeLayout(False)
    End Sub
End Class
