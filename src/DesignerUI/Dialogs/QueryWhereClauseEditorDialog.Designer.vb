Namespace DesignerUI.Dialogs
Partial Class QueryWhereClauseEditor

    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Friend ComponentsField As System.ComponentModel.IContainer

    '--------------------------------------------------------------------------
    ' Dispose of the form
    '--------------------------------------------------------------------------
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentsField Is Nothing) Then
                ComponentsField.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmbField As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTableViewQuery As System.Windows.Forms.ComboBox
    Friend WithEvents lblFieldLabel As System.Windows.Forms.Label
    Friend WithEvents lblTableViewQueryLabel As System.Windows.Forms.Label
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents cmbOperator As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbtnTableField As System.Windows.Forms.RadioButton
    Friend WithEvents cmbTableFieldField As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTableFieldTable As System.Windows.Forms.ComboBox
    Friend WithEvents lblTableFieldField As System.Windows.Forms.Label
    Friend WithEvents rbtnConstant As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnURLQueryString As System.Windows.Forms.RadioButton
    Friend WithEvents txtURLQueryString As System.Windows.Forms.TextBox
    Friend WithEvents txtConstant As System.Windows.Forms.TextBox
    Friend WithEvents BuiltInFunctionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BuiltInFunctionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CustomFunctionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CustomFunctionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblCustomTagPrefix As System.Windows.Forms.Label
    Friend WithEvents lblCustomFunctionSuffix As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents pbxURLQueryStringHelp As System.Windows.Forms.PictureBox
    Friend WithEvents BuiltInFunctionHelpPicture As System.Windows.Forms.PictureBox
    Friend WithEvents rbtnLoggedInUser As System.Windows.Forms.RadioButton

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentsField = New System.ComponentModel.Container()
        Me.cmbField = New System.Windows.Forms.ComboBox()
        Me.cmbTableViewQuery = New System.Windows.Forms.ComboBox()
        Me.lblFieldLabel = New System.Windows.Forms.Label()
        Me.lblTableViewQueryLabel = New System.Windows.Forms.Label()
        Me.lblOperator = New System.Windows.Forms.Label()
        Me.cmbOperator = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbtnTableField = New System.Windows.Forms.RadioButton()
        Me.cmbTableFieldField = New System.Windows.Forms.ComboBox()
        Me.cmbTableFieldTable = New System.Windows.Forms.ComboBox()
        Me.lblTableFieldField = New System.Windows.Forms.Label()
        Me.rbtnConstant = New System.Windows.Forms.RadioButton()
        Me.rbtnURLQueryString = New System.Windows.Forms.RadioButton()
        Me.txtURLQueryString = New System.Windows.Forms.TextBox()
        Me.txtConstant = New System.Windows.Forms.TextBox()
        Me.BuiltInFunctionRadioButton = New System.Windows.Forms.RadioButton()
        Me.BuiltInFunctionComboBox = New System.Windows.Forms.ComboBox()
        Me.CustomFunctionRadioButton = New System.Windows.Forms.RadioButton()
        Me.CustomFunctionTextBox = New System.Windows.Forms.TextBox()
        Me.lblCustomTagPrefix = New System.Windows.Forms.Label()
        Me.lblCustomFunctionSuffix = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.pbxURLQueryStringHelp = New System.Windows.Forms.PictureBox()
        Me.BuiltInFunctionHelpPicture = New System.Windows.Forms.PictureBox()
        Me.rbtnLoggedInUser = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'lblTableViewQueryLabel
        '
        Me.lblTableViewQueryLabel.Name = "lblTableViewQueryLabel"
        Me.lblTableViewQueryLabel.Location = New System.Drawing.Point(8, 12)
        Me.lblTableViewQueryLabel.Size = New System.Drawing.Size(100, 20)
        Me.lblTableViewQueryLabel.TabIndex = 0
        Me.lblTableViewQueryLabel.Text = "&Table:"
        Me.Controls.Add(Me.lblTableViewQueryLabel)
        '
        'cmbTableViewQuery
        '
        Me.cmbTableViewQuery.Name = "cmbTableViewQuery"
        Me.cmbTableViewQuery.Location = New System.Drawing.Point(110, 8)
        Me.cmbTableViewQuery.Size = New System.Drawing.Size(230, 21)
        Me.cmbTableViewQuery.TabIndex = 1
        Me.cmbTableViewQuery.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Controls.Add(Me.cmbTableViewQuery)
        '
        'lblFieldLabel
        '
        Me.lblFieldLabel.Name = "lblFieldLabel"
        Me.lblFieldLabel.Location = New System.Drawing.Point(8, 40)
        Me.lblFieldLabel.Size = New System.Drawing.Size(100, 20)
        Me.lblFieldLabel.TabIndex = 2
        Me.lblFieldLabel.Text = "&Field:"
        Me.Controls.Add(Me.lblFieldLabel)
        '
        'cmbField
        '
        Me.cmbField.Name = "cmbField"
        Me.cmbField.Location = New System.Drawing.Point(110, 36)
        Me.cmbField.Size = New System.Drawing.Size(230, 21)
        Me.cmbField.TabIndex = 3
        Me.cmbField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Controls.Add(Me.cmbField)
        '
        'lblOperator
        '
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Location = New System.Drawing.Point(8, 68)
        Me.lblOperator.Size = New System.Drawing.Size(100, 20)
        Me.lblOperator.TabIndex = 4
        Me.lblOperator.Text = "&Operator:"
        Me.Controls.Add(Me.lblOperator)
        '
        'cmbOperator
        '
        Me.cmbOperator.Name = "cmbOperator"
        Me.cmbOperator.Location = New System.Drawing.Point(110, 64)
        Me.cmbOperator.Size = New System.Drawing.Size(230, 21)
        Me.cmbOperator.TabIndex = 5
        Me.cmbOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Controls.Add(Me.cmbOperator)
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Location = New System.Drawing.Point(8, 96)
        Me.Panel1.Size = New System.Drawing.Size(504, 178)
        Me.Panel1.TabIndex = 6
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.Panel1)
        '
        'rbtnConstant
        '
        Me.rbtnConstant.Name = "rbtnConstant"
        Me.rbtnConstant.Location = New System.Drawing.Point(8, 6)
        Me.rbtnConstant.Size = New System.Drawing.Size(150, 22)
        Me.rbtnConstant.TabIndex = 0
        Me.rbtnConstant.Text = "&Value:"
        Me.Panel1.Controls.Add(Me.rbtnConstant)
        '
        'txtConstant
        '
        Me.txtConstant.Name = "txtConstant"
        Me.txtConstant.Location = New System.Drawing.Point(160, 6)
        Me.txtConstant.Size = New System.Drawing.Size(300, 20)
        Me.txtConstant.TabIndex = 1
        Me.Panel1.Controls.Add(Me.txtConstant)
        '
        'rbtnTableField
        '
        Me.rbtnTableField.Name = "rbtnTableField"
        Me.rbtnTableField.Location = New System.Drawing.Point(8, 34)
        Me.rbtnTableField.Size = New System.Drawing.Size(150, 22)
        Me.rbtnTableField.TabIndex = 2
        Me.rbtnTableField.Text = "Field of &table:"
        Me.Panel1.Controls.Add(Me.rbtnTableField)
        '
        'cmbTableFieldTable
        '
        Me.cmbTableFieldTable.Name = "cmbTableFieldTable"
        Me.cmbTableFieldTable.Location = New System.Drawing.Point(160, 34)
        Me.cmbTableFieldTable.Size = New System.Drawing.Size(130, 21)
        Me.cmbTableFieldTable.TabIndex = 3
        Me.cmbTableFieldTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Panel1.Controls.Add(Me.cmbTableFieldTable)
        '
        'lblTableFieldField
        '
        Me.lblTableFieldField.Name = "lblTableFieldField"
        Me.lblTableFieldField.Location = New System.Drawing.Point(296, 38)
        Me.lblTableFieldField.Size = New System.Drawing.Size(40, 20)
        Me.lblTableFieldField.TabIndex = 4
        Me.lblTableFieldField.Text = "field:"
        Me.Panel1.Controls.Add(Me.lblTableFieldField)
        '
        'cmbTableFieldField
        '
        Me.cmbTableFieldField.Name = "cmbTableFieldField"
        Me.cmbTableFieldField.Location = New System.Drawing.Point(336, 34)
        Me.cmbTableFieldField.Size = New System.Drawing.Size(124, 21)
        Me.cmbTableFieldField.TabIndex = 5
        Me.cmbTableFieldField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Panel1.Controls.Add(Me.cmbTableFieldField)
        '
        'rbtnURLQueryString
        '
        Me.rbtnURLQueryString.Name = "rbtnURLQueryString"
        Me.rbtnURLQueryString.Location = New System.Drawing.Point(8, 62)
        Me.rbtnURLQueryString.Size = New System.Drawing.Size(150, 22)
        Me.rbtnURLQueryString.TabIndex = 6
        Me.rbtnURLQueryString.Text = "&URL parameter:"
        Me.Panel1.Controls.Add(Me.rbtnURLQueryString)
        '
        'txtURLQueryString
        '
        Me.txtURLQueryString.Name = "txtURLQueryString"
        Me.txtURLQueryString.Location = New System.Drawing.Point(160, 62)
        Me.txtURLQueryString.Size = New System.Drawing.Size(300, 20)
        Me.txtURLQueryString.TabIndex = 7
        Me.Panel1.Controls.Add(Me.txtURLQueryString)
        '
        'pbxURLQueryStringHelp
        '
        Me.pbxURLQueryStringHelp.Name = "pbxURLQueryStringHelp"
        Me.pbxURLQueryStringHelp.Location = New System.Drawing.Point(466, 64)
        Me.pbxURLQueryStringHelp.Size = New System.Drawing.Size(16, 16)
        Me.pbxURLQueryStringHelp.TabIndex = 8
        Me.Panel1.Controls.Add(Me.pbxURLQueryStringHelp)
        '
        'BuiltInFunctionRadioButton
        '
        Me.BuiltInFunctionRadioButton.Name = "BuiltInFunctionRadioButton"
        Me.BuiltInFunctionRadioButton.Location = New System.Drawing.Point(8, 90)
        Me.BuiltInFunctionRadioButton.Size = New System.Drawing.Size(150, 22)
        Me.BuiltInFunctionRadioButton.TabIndex = 9
        Me.BuiltInFunctionRadioButton.Text = "&Built-in function:"
        Me.Panel1.Controls.Add(Me.BuiltInFunctionRadioButton)
        '
        'BuiltInFunctionComboBox
        '
        Me.BuiltInFunctionComboBox.Name = "BuiltInFunctionComboBox"
        Me.BuiltInFunctionComboBox.Location = New System.Drawing.Point(160, 90)
        Me.BuiltInFunctionComboBox.Size = New System.Drawing.Size(300, 21)
        Me.BuiltInFunctionComboBox.TabIndex = 10
        Me.Panel1.Controls.Add(Me.BuiltInFunctionComboBox)
        '
        'BuiltInFunctionHelpPicture
        '
        Me.BuiltInFunctionHelpPicture.Name = "BuiltInFunctionHelpPicture"
        Me.BuiltInFunctionHelpPicture.Location = New System.Drawing.Point(466, 92)
        Me.BuiltInFunctionHelpPicture.Size = New System.Drawing.Size(16, 16)
        Me.BuiltInFunctionHelpPicture.TabIndex = 11
        Me.Panel1.Controls.Add(Me.BuiltInFunctionHelpPicture)
        '
        'CustomFunctionRadioButton
        '
        Me.CustomFunctionRadioButton.Name = "CustomFunctionRadioButton"
        Me.CustomFunctionRadioButton.Location = New System.Drawing.Point(8, 118)
        Me.CustomFunctionRadioButton.Size = New System.Drawing.Size(150, 22)
        Me.CustomFunctionRadioButton.TabIndex = 12
        Me.CustomFunctionRadioButton.Text = "&Custom function:"
        Me.Panel1.Controls.Add(Me.CustomFunctionRadioButton)
        '
        'lblCustomTagPrefix
        '
        Me.lblCustomTagPrefix.Name = "lblCustomTagPrefix"
        Me.lblCustomTagPrefix.Location = New System.Drawing.Point(160, 122)
        Me.lblCustomTagPrefix.Size = New System.Drawing.Size(14, 20)
        Me.lblCustomTagPrefix.TabIndex = 13
        Me.lblCustomTagPrefix.Text = "="
        Me.Panel1.Controls.Add(Me.lblCustomTagPrefix)
        '
        'CustomFunctionTextBox
        '
        Me.CustomFunctionTextBox.Name = "CustomFunctionTextBox"
        Me.CustomFunctionTextBox.Location = New System.Drawing.Point(176, 118)
        Me.CustomFunctionTextBox.Size = New System.Drawing.Size(260, 20)
        Me.CustomFunctionTextBox.TabIndex = 14
        Me.Panel1.Controls.Add(Me.CustomFunctionTextBox)
        '
        'lblCustomFunctionSuffix
        '
        Me.lblCustomFunctionSuffix.Name = "lblCustomFunctionSuffix"
        Me.lblCustomFunctionSuffix.Location = New System.Drawing.Point(440, 122)
        Me.lblCustomFunctionSuffix.Size = New System.Drawing.Size(24, 20)
        Me.lblCustomFunctionSuffix.TabIndex = 15
        Me.lblCustomFunctionSuffix.Text = "()"
        Me.Panel1.Controls.Add(Me.lblCustomFunctionSuffix)
        '
        'rbtnLoggedInUser
        '
        Me.rbtnLoggedInUser.Name = "rbtnLoggedInUser"
        Me.rbtnLoggedInUser.Location = New System.Drawing.Point(8, 146)
        Me.rbtnLoggedInUser.Size = New System.Drawing.Size(300, 22)
        Me.rbtnLoggedInUser.TabIndex = 16
        Me.rbtnLoggedInUser.Text = "The &logged-in user's ID"
        Me.Panel1.Controls.Add(Me.rbtnLoggedInUser)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(260, 284)
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Location = New System.Drawing.Point(346, 284)
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(Me.btnCancel)
        '
        'btnHelp
        '
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Location = New System.Drawing.Point(432, 284)
        Me.btnHelp.Size = New System.Drawing.Size(80, 24)
        Me.btnHelp.TabIndex = 9
        Me.btnHelp.Text = "&Help"
        Me.Controls.Add(Me.btnHelp)
        '
        'QueryWhereClauseEditor
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(520, 316)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "QueryWhereClauseEditor"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
