Partial Friend Class URLParameterEditor
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlParameterValue As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents rbtnPrimaryKey As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnFieldValue As System.Windows.Forms.RadioButton
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtConstant As System.Windows.Forms.TextBox
    Friend WithEvents rbtnConstant As System.Windows.Forms.RadioButton
    Friend WithEvents pvParameterValue As GalvaVik.DesignerUI.ClippedGroupBox
    Friend WithEvents cmbBoxRecordControl As System.Windows.Forms.ComboBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents pnParameterName As GalvaVik.DesignerUI.ClippedGroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents uURLencoding As GalvaVik.DesignerUI.ClippedGroupBox
    Friend WithEvents UseURLEncode As System.Windows.Forms.CheckBox
    Friend WithEvents urlEncodePanel As System.Windows.Forms.Panel
    Friend WithEvents rbtnReparsable As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnFieldDisplayFormat As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnStringConversion As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnDataValue As System.Windows.Forms.RadioButton
    Friend WithEvents lineBreakPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents lblParameterName As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents fieldValueConversionPanel As System.Windows.Forms.Panel
    Friend WithEvents cmbForeignKey As System.Windows.Forms.ComboBox
    Friend WithEvents txbParameterName As System.Windows.Forms.TextBox
    Friend WithEvents cmbFieldValue As System.Windows.Forms.ComboBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents rbtnTableName As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnPageCount As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnForeignKey As System.Windows.Forms.RadioButton

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Note: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(URLParameterEditor))
        Me.pnParameterName = New GalvaVik.DesignerUI.ClippedGroupBox()
        Me.pvParameterValue = New GalvaVik.DesignerUI.ClippedGroupBox()
        Me.pnlParameterValue = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.txtConstant = New System.Windows.Forms.TextBox()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.rbtnConstant = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.cmbForeignKey = New System.Windows.Forms.ComboBox()
        Me.cmbFieldValue = New System.Windows.Forms.ComboBox()
        Me.rbtnTableName = New System.Windows.Forms.RadioButton()
        Me.rbtnPageCount = New System.Windows.Forms.RadioButton()
        Me.rbtnPrimaryKey = New System.Windows.Forms.RadioButton()
        Me.rbtnForeignKey = New System.Windows.Forms.RadioButton()
        Me.rbtnFieldValue = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cmbBoxRecordControl = New System.Windows.Forms.ComboBox()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.rbtnDataValue = New System.Windows.Forms.RadioButton()
        Me.uURLencoding = New GalvaVik.DesignerUI.ClippedGroupBox()
        Me.lblParameterName = New System.Windows.Forms.Label()
        Me.txbParameterName = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.urlEncodePanel = New System.Windows.Forms.Panel()
        Me.UseURLEncode = New System.Windows.Forms.CheckBox()
        Me.lineBreakPanel = New System.Windows.Forms.Panel()
        Me.fieldValueConversionPanel = New System.Windows.Forms.Panel()
        Me.rbtnReparsable = New System.Windows.Forms.RadioButton()
        Me.rbtnFieldDisplayFormat = New System.Windows.Forms.RadioButton()
        Me.rbtnStringConversion = New System.Windows.Forms.RadioButton()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.pnlParameterValue.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.urlEncodePanel.SuspendLayout()
        Me.fieldValueConversionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnParameterName
        '
        Me.pnParameterName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnParameterName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnParameterName.LineText = "Parameter Name"
        Me.pnParameterName.Location = New System.Drawing.Point(0, 8)
        Me.pnParameterName.Name = "pnParameterName"
        Me.pnParameterName.Size = New System.Drawing.Size(428, 14)
        Me.pnParameterName.TabIndex = 3
        Me.pnParameterName.TabStop = False
        '
        'pvParameterValue
        '
        Me.pvParameterValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pvParameterValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pvParameterValue.LineText = "Parameter Value"
        Me.pvParameterValue.Location = New System.Drawing.Point(0, 44)
        Me.pvParameterValue.Name = "pvParameterValue"
        Me.pvParameterValue.Size = New System.Drawing.Size(422, 14)
        Me.pvParameterValue.TabIndex = 10
        Me.pvParameterValue.TabStop = False
        '
        'pnlParameterValue
        '
        Me.pnlParameterValue.Controls.Add(Me.Panel3)
        Me.pnlParameterValue.Controls.Add(Me.Panel1)
        Me.pnlParameterValue.Controls.Add(Me.Panel2)
        Me.pnlParameterValue.Location = New System.Drawing.Point(4, 57)
        Me.pnlParameterValue.Name = "pnlParameterValue"
        Me.pnlParameterValue.Size = New System.Drawing.Size(430, 130)
        Me.pnlParameterValue.TabIndex = 6
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.txtConstant)
        Me.Panel3.Controls.Add(Me.Panel6)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 102)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(430, 24)
        Me.Panel3.TabIndex = 21
        '
        'txtConstant
        '
        Me.txtConstant.Location = New System.Drawing.Point(160, 3)
        Me.txtConstant.Name = "txtConstant"
        Me.txtConstant.Size = New System.Drawing.Size(264, 20)
        Me.txtConstant.TabIndex = 24
        Me.txtConstant.Text = ""
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.rbtnConstant)
        Me.Panel6.Location = New System.Drawing.Point(22, 5)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(137, 16)
        Me.Panel6.TabIndex = 73
        '
        'rbtnConstant
        '
        Me.rbtnConstant.Location = New System.Drawing.Point(0, 0)
        Me.rbtnConstant.Name = "rbtnConstant"
        Me.rbtnConstant.Size = New System.Drawing.Size(118, 16)
        Me.rbtnConstant.TabIndex = 23
        Me.rbtnConstant.Text = "&Constant"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.rbtnTableName)
        Me.Panel1.Controls.Add(Me.rbtnPageCount)
        Me.Panel1.Controls.Add(Me.rbtnPrimaryKey)
        Me.Panel1.Controls.Add(Me.rbtnForeignKey)
        Me.Panel1.Controls.Add(Me.rbtnFieldValue)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(430, 78)
        Me.Panel1.TabIndex = 15
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.cmbForeignKey)
        Me.Panel4.Controls.Add(Me.cmbFieldValue)
        Me.Panel4.Location = New System.Drawing.Point(160, 8)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(264, 44)
        Me.Panel4.TabIndex = 23
        '
        'cmbForeignKey
        '
        Me.cmbForeignKey.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbForeignKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbForeignKey.Location = New System.Drawing.Point(0, 21)
        Me.cmbForeignKey.MaxDropDownItems = 20
        Me.cmbForeignKey.Name = "cmbForeignKey"
        Me.cmbForeignKey.Size = New System.Drawing.Size(264, 21)
        Me.cmbForeignKey.TabIndex = 22
        '
        'cmbFieldValue
        '
        Me.cmbFieldValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbFieldValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFieldValue.Location = New System.Drawing.Point(0, 0)
        Me.cmbFieldValue.MaxDropDownItems = 20
        Me.cmbFieldValue.Name = "cmbFieldValue"
        Me.cmbFieldValue.Size = New System.Drawing.Size(264, 21)
        Me.cmbFieldValue.TabIndex = 21
        '
        'rbtnTableName
        '
        Me.rbtnTableName.Location = New System.Drawing.Point(53, 66)
        Me.rbtnTableName.Name = "rbtnTableName"
        Me.rbtnTableName.Size = New System.Drawing.Size(85, 16)
        Me.rbtnTableName.TabIndex = 22
        Me.rbtnTableName.Text = "Table name"
        '
        'rbtnPageCount
        '
        Me.rbtnPageCount.Location = New System.Drawing.Point(53, 50)
        Me.rbtnPageCount.Name = "rbtnPageCount"
        Me.rbtnPageCount.Size = New System.Drawing.Size(85, 16)
        Me.rbtnPageCount.TabIndex = 21
        Me.rbtnPageCount.Text = "Page count"
        '
        'rbtnPrimaryKey
        '
        Me.rbtnPrimaryKey.Checked = True
        Me.rbtnPrimaryKey.Location = New System.Drawing.Point(53, 2)
        Me.rbtnPrimaryKey.Name = "rbtnPrimaryKey"
        Me.rbtnPrimaryKey.Size = New System.Drawing.Size(85, 16)
        Me.rbtnPrimaryKey.TabIndex = 16
        Me.rbtnPrimaryKey.TabStop = True
        Me.rbtnPrimaryKey.Text = "&Primary key"
        '
        'rbtnForeignKey
        '
        Me.rbtnForeignKey.Location = New System.Drawing.Point(53, 18)
        Me.rbtnForeignKey.Name = "rbtnForeignKey"
        Me.rbtnForeignKey.Size = New System.Drawing.Size(85, 16)
        Me.rbtnForeignKey.TabIndex = 17
        Me.rbtnForeignKey.Text = "&Foreign key"
        '
        'rbtnFieldValue
        '
        Me.rbtnFieldValue.Location = New System.Drawing.Point(53, 34)
        Me.rbtnFieldValue.Name = "rbtnFieldValue"
        Me.rbtnFieldValue.Size = New System.Drawing.Size(85, 16)
        Me.rbtnFieldValue.TabIndex = 18
        Me.rbtnFieldValue.Text = "F&ield value"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cmbBoxRecordControl)
        Me.Panel2.Controls.Add(Me.Panel7)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(430, 24)
        Me.Panel2.TabIndex = 11
        '
        'cmbBoxRecordControl
        '
        Me.cmbBoxRecordControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBoxRecordControl.Location = New System.Drawing.Point(160, 3)
        Me.cmbBoxRecordControl.MaxDropDownItems = 20
        Me.cmbBoxRecordControl.Name = "cmbBoxRecordControl"
        Me.cmbBoxRecordControl.Size = New System.Drawing.Size(264, 21)
        Me.cmbBoxRecordControl.TabIndex = 13
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.rbtnDataValue)
        Me.Panel7.Location = New System.Drawing.Point(22, 5)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(137, 16)
        Me.Panel7.TabIndex = 74
        '
        'rbtnDataValue
        '
        Me.rbtnDataValue.Location = New System.Drawing.Point(0, 0)
        Me.rbtnDataValue.Name = "rbtnDataValue"
        Me.rbtnDataValue.Size = New System.Drawing.Size(118, 16)
        Me.rbtnDataValue.TabIndex = 13
        Me.rbtnDataValue.Text = "Data &value from"
        '
        'uURLencoding
        '
        Me.uURLencoding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uURLencoding.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uURLencoding.LineText = "Conversion/URL Encoding"
        Me.uURLencoding.Location = New System.Drawing.Point(0, 184)
        Me.uURLencoding.Name = "uURLencoding"
        Me.uURLencoding.Size = New System.Drawing.Size(428, 14)
        Me.uURLencoding.TabIndex = 40
        Me.uURLencoding.TabStop = False
        '
        'lblParameterName
        '
        Me.lblParameterName.Location = New System.Drawing.Point(25, 24)
        Me.lblParameterName.Name = "lblParameterName"
        Me.lblParameterName.Size = New System.Drawing.Size(123, 16)
        Me.lblParameterName.TabIndex = 4
        Me.lblParameterName.Text = "URL parameter &name"
        Me.lblParameterName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txbParameterName
        '
        Me.txbParameterName.Location = New System.Drawing.Point(164, 22)
        Me.txbParameterName.Name = "txbParameterName"
        Me.txbParameterName.Size = New System.Drawing.Size(262, 20)
        Me.txbParameterName.TabIndex = 5
        Me.txbParameterName.Text = ""
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(268, 279)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 71
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(184, 279)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 70
        Me.btnOK.Text = "OK"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.urlEncodePanel)
        Me.Panel5.Controls.Add(Me.lineBreakPanel)
        Me.Panel5.Controls.Add(Me.fieldValueConversionPanel)
        Me.Panel5.Location = New System.Drawing.Point(26, 202)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(229, 76)
        Me.Panel5.TabIndex = 23
        '
        'urlEncodePanel
        '
        Me.urlEncodePanel.Controls.Add(Me.UseURLEncode)
        Me.urlEncodePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.urlEncodePanel.Location = New System.Drawing.Point(0, 55)
        Me.urlEncodePanel.Name = "urlEncodePanel"
        Me.urlEncodePanel.Size = New System.Drawing.Size(229, 23)
        Me.urlEncodePanel.TabIndex = 28
        '
        'UseURLEncode
        '
        Me.UseURLEncode.Dock = System.Windows.Forms.DockStyle.Top
        Me.UseURLEncode.Location = New System.Drawing.Point(0, 0)
        Me.UseURLEncode.Name = "UseURLEncode"
        Me.UseURLEncode.Size = New System.Drawing.Size(229, 16)
        Me.UseURLEncode.TabIndex = 47
        Me.UseURLEncode.Text = "Use &URL encoding"
        '
        'lineBreakPanel
        '
        Me.lineBreakPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.lineBreakPanel.Location = New System.Drawing.Point(0, 48)
        Me.lineBreakPanel.Name = "lineBreakPanel"
        Me.lineBreakPanel.Size = New System.Drawing.Size(229, 7)
        Me.lineBreakPanel.TabIndex = 27
        '
        'fieldValueConversionPanel
        '
        Me.fieldValueConversionPanel.Controls.Add(Me.rbtnReparsable)
        Me.fieldValueConversionPanel.Controls.Add(Me.rbtnFieldDisplayFormat)
        Me.fieldValueConversionPanel.Controls.Add(Me.rbtnStringConversion)
        Me.fieldValueConversionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.fieldValueConversionPanel.Location = New System.Drawing.Point(0, 0)
        Me.fieldValueConversionPanel.Name = "fieldValueConversionPanel"
        Me.fieldValueConversionPanel.Size = New System.Drawing.Size(229, 48)
        Me.fieldValueConversionPanel.TabIndex = 23
        '
        'rbtnReparsable
        '
        Me.rbtnReparsable.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbtnReparsable.Location = New System.Drawing.Point(0, 32)
        Me.rbtnReparsable.Name = "rbtnReparsable"
        Me.rbtnReparsable.Size = New System.Drawing.Size(229, 16)
        Me.rbtnReparsable.TabIndex = 46
        Me.rbtnReparsable.Text = "Use reparsable display format"
        '
        'rbtnFieldDisplayFormat
        '
        Me.rbtnFieldDisplayFormat.Checked = True
        Me.rbtnFieldDisplayFormat.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbtnFieldDisplayFormat.Location = New System.Drawing.Point(0, 16)
        Me.rbtnFieldDisplayFormat.Name = "rbtnFieldDisplayFormat"
        Me.rbtnFieldDisplayFormat.Size = New System.Drawing.Size(229, 16)
        Me.rbtnFieldDisplayFormat.TabIndex = 45
        Me.rbtnFieldDisplayFormat.TabStop = True
        Me.rbtnFieldDisplayFormat.Text = "Use field display format"
        '
        'rbtnStringConversion
        '
        Me.rbtnStringConversion.Dock = System.Windows.Forms.DockStyle.Top
        Me.rbtnStringConversion.Location = New System.Drawing.Point(0, 0)
        Me.rbtnStringConversion.Name = "rbtnStringConversion"
        Me.rbtnStringConversion.Size = New System.Drawing.Size(229, 16)
        Me.rbtnStringConversion.TabIndex = 44
        Me.rbtnStringConversion.Text = "Use default string conversion"
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(352, 279)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 72
        Me.btnHelp.Text = "Help"
        '
        'URLParameterEditor
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(438, 307)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txbParameterName)
        Me.Controls.Add(Me.lblParameterName)
        Me.Controls.Add(Me.uURLencoding)
        Me.Controls.Add(Me.pnlParameterValue)
        Me.Controls.Add(Me.pvParameterValue)
        Me.Controls.Add(Me.pnParameterName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "URLParameterEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "URL Parameter"
        Me.pnlParameterValue.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.urlEncodePanel.ResumeLayout(False)
        Me.fieldValueConversionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
