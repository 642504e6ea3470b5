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
        'cmbField
        '
        Me.cmbField.Name = "cmbField"
        Me.cmbField.Location = New System.Drawing.Point(8, 8)
        Me.cmbField.Size = New System.Drawing.Size(320, 21)
        Me.cmbField.TabIndex = 0
        Me.Controls.Add(Me.cmbField)
        '
        'cmbTableViewQuery
        '
        Me.cmbTableViewQuery.Name = "cmbTableViewQuery"
        Me.cmbTableViewQuery.Location = New System.Drawing.Point(8, 35)
        Me.cmbTableViewQuery.Size = New System.Drawing.Size(320, 21)
        Me.cmbTableViewQuery.TabIndex = 1
        Me.Controls.Add(Me.cmbTableViewQuery)
        '
        'lblFieldLabel
        '
        Me.lblFieldLabel.Name = "lblFieldLabel"
        Me.lblFieldLabel.Location = New System.Drawing.Point(8, 62)
        Me.lblFieldLabel.Size = New System.Drawing.Size(320, 20)
        Me.lblFieldLabel.TabIndex = 2
        Me.lblFieldLabel.Text = "Field"
        Me.Controls.Add(Me.lblFieldLabel)
        '
        'lblTableViewQueryLabel
        '
        Me.lblTableViewQueryLabel.Name = "lblTableViewQueryLabel"
        Me.lblTableViewQueryLabel.Location = New System.Drawing.Point(8, 88)
        Me.lblTableViewQueryLabel.Size = New System.Drawing.Size(320, 20)
        Me.lblTableViewQueryLabel.TabIndex = 3
        Me.lblTableViewQueryLabel.Text = "Table View Query"
        Me.Controls.Add(Me.lblTableViewQueryLabel)
        '
        'lblOperator
        '
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Location = New System.Drawing.Point(8, 114)
        Me.lblOperator.Size = New System.Drawing.Size(320, 20)
        Me.lblOperator.TabIndex = 4
        Me.lblOperator.Text = "Operator"
        Me.Controls.Add(Me.lblOperator)
        '
        'cmbOperator
        '
        Me.cmbOperator.Name = "cmbOperator"
        Me.cmbOperator.Location = New System.Drawing.Point(8, 140)
        Me.cmbOperator.Size = New System.Drawing.Size(320, 21)
        Me.cmbOperator.TabIndex = 5
        Me.Controls.Add(Me.cmbOperator)
        '
        'Panel1
        '
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Location = New System.Drawing.Point(8, 167)
        Me.Panel1.Size = New System.Drawing.Size(320, 96)
        Me.Panel1.TabIndex = 6
        Me.Controls.Add(Me.Panel1)
        '
        'rbtnTableField
        '
        Me.rbtnTableField.Name = "rbtnTableField"
        Me.rbtnTableField.Location = New System.Drawing.Point(8, 269)
        Me.rbtnTableField.Size = New System.Drawing.Size(320, 20)
        Me.rbtnTableField.TabIndex = 7
        Me.rbtnTableField.Text = "Table"
        Me.Controls.Add(Me.rbtnTableField)
        '
        'cmbTableFieldField
        '
        Me.cmbTableFieldField.Name = "cmbTableFieldField"
        Me.cmbTableFieldField.Location = New System.Drawing.Point(8, 295)
        Me.cmbTableFieldField.Size = New System.Drawing.Size(320, 21)
        Me.cmbTableFieldField.TabIndex = 8
        Me.Controls.Add(Me.cmbTableFieldField)
        '
        'cmbTableFieldTable
        '
        Me.cmbTableFieldTable.Name = "cmbTableFieldTable"
        Me.cmbTableFieldTable.Location = New System.Drawing.Point(8, 322)
        Me.cmbTableFieldTable.Size = New System.Drawing.Size(320, 21)
        Me.cmbTableFieldTable.TabIndex = 9
        Me.Controls.Add(Me.cmbTableFieldTable)
        '
        'lblTableFieldField
        '
        Me.lblTableFieldField.Name = "lblTableFieldField"
        Me.lblTableFieldField.Location = New System.Drawing.Point(8, 349)
        Me.lblTableFieldField.Size = New System.Drawing.Size(320, 20)
        Me.lblTableFieldField.TabIndex = 10
        Me.lblTableFieldField.Text = "Table Field"
        Me.Controls.Add(Me.lblTableFieldField)
        '
        'rbtnConstant
        '
        Me.rbtnConstant.Name = "rbtnConstant"
        Me.rbtnConstant.Location = New System.Drawing.Point(8, 375)
        Me.rbtnConstant.Size = New System.Drawing.Size(320, 20)
        Me.rbtnConstant.TabIndex = 11
        Me.rbtnConstant.Text = "Constant"
        Me.Controls.Add(Me.rbtnConstant)
        '
        'rbtnURLQueryString
        '
        Me.rbtnURLQueryString.Name = "rbtnURLQueryString"
        Me.rbtnURLQueryString.Location = New System.Drawing.Point(8, 401)
        Me.rbtnURLQueryString.Size = New System.Drawing.Size(320, 20)
        Me.rbtnURLQueryString.TabIndex = 12
        Me.rbtnURLQueryString.Text = "URLQuery String"
        Me.Controls.Add(Me.rbtnURLQueryString)
        '
        'txtURLQueryString
        '
        Me.txtURLQueryString.Name = "txtURLQueryString"
        Me.txtURLQueryString.Location = New System.Drawing.Point(8, 427)
        Me.txtURLQueryString.Size = New System.Drawing.Size(320, 20)
        Me.txtURLQueryString.TabIndex = 13
        Me.Controls.Add(Me.txtURLQueryString)
        '
        'txtConstant
        '
        Me.txtConstant.Name = "txtConstant"
        Me.txtConstant.Location = New System.Drawing.Point(8, 453)
        Me.txtConstant.Size = New System.Drawing.Size(320, 20)
        Me.txtConstant.TabIndex = 14
        Me.Controls.Add(Me.txtConstant)
        '
        'BuiltInFunctionRadioButton
        '
        Me.BuiltInFunctionRadioButton.Name = "BuiltInFunctionRadioButton"
        Me.BuiltInFunctionRadioButton.Location = New System.Drawing.Point(8, 479)
        Me.BuiltInFunctionRadioButton.Size = New System.Drawing.Size(320, 20)
        Me.BuiltInFunctionRadioButton.TabIndex = 15
        Me.BuiltInFunctionRadioButton.Text = "Built In Function Radio"
        Me.Controls.Add(Me.BuiltInFunctionRadioButton)
        '
        'BuiltInFunctionComboBox
        '
        Me.BuiltInFunctionComboBox.Name = "BuiltInFunctionComboBox"
        Me.BuiltInFunctionComboBox.Location = New System.Drawing.Point(8, 505)
        Me.BuiltInFunctionComboBox.Size = New System.Drawing.Size(320, 21)
        Me.BuiltInFunctionComboBox.TabIndex = 16
        Me.Controls.Add(Me.BuiltInFunctionComboBox)
        '
        'CustomFunctionRadioButton
        '
        Me.CustomFunctionRadioButton.Name = "CustomFunctionRadioButton"
        Me.CustomFunctionRadioButton.Location = New System.Drawing.Point(8, 532)
        Me.CustomFunctionRadioButton.Size = New System.Drawing.Size(320, 20)
        Me.CustomFunctionRadioButton.TabIndex = 17
        Me.CustomFunctionRadioButton.Text = "Custom Function Radio"
        Me.Controls.Add(Me.CustomFunctionRadioButton)
        '
        'CustomFunctionTextBox
        '
        Me.CustomFunctionTextBox.Name = "CustomFunctionTextBox"
        Me.CustomFunctionTextBox.Location = New System.Drawing.Point(8, 558)
        Me.CustomFunctionTextBox.Size = New System.Drawing.Size(320, 20)
        Me.CustomFunctionTextBox.TabIndex = 18
        Me.Controls.Add(Me.CustomFunctionTextBox)
        '
        'lblCustomTagPrefix
        '
        Me.lblCustomTagPrefix.Name = "lblCustomTagPrefix"
        Me.lblCustomTagPrefix.Location = New System.Drawing.Point(8, 584)
        Me.lblCustomTagPrefix.Size = New System.Drawing.Size(320, 20)
        Me.lblCustomTagPrefix.TabIndex = 19
        Me.lblCustomTagPrefix.Text = "Custom Tag Prefix"
        Me.Controls.Add(Me.lblCustomTagPrefix)
        '
        'lblCustomFunctionSuffix
        '
        Me.lblCustomFunctionSuffix.Name = "lblCustomFunctionSuffix"
        Me.lblCustomFunctionSuffix.Location = New System.Drawing.Point(8, 610)
        Me.lblCustomFunctionSuffix.Size = New System.Drawing.Size(320, 20)
        Me.lblCustomFunctionSuffix.TabIndex = 20
        Me.lblCustomFunctionSuffix.Text = "Custom Function Suffix"
        Me.Controls.Add(Me.lblCustomFunctionSuffix)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(8, 636)
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 21
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Location = New System.Drawing.Point(8, 666)
        Me.btnCancel.Size = New System.Drawing.Size(90, 24)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Cancel"
        Me.Controls.Add(Me.btnCancel)
        '
        'btnHelp
        '
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Location = New System.Drawing.Point(8, 696)
        Me.btnHelp.Size = New System.Drawing.Size(90, 24)
        Me.btnHelp.TabIndex = 23
        Me.btnHelp.Text = "Help"
        Me.Controls.Add(Me.btnHelp)
        '
        'pbxURLQueryStringHelp
        '
        Me.pbxURLQueryStringHelp.Name = "pbxURLQueryStringHelp"
        Me.pbxURLQueryStringHelp.Location = New System.Drawing.Point(8, 726)
        Me.pbxURLQueryStringHelp.Size = New System.Drawing.Size(16, 16)
        Me.pbxURLQueryStringHelp.TabIndex = 24
        Me.Controls.Add(Me.pbxURLQueryStringHelp)
        '
        'BuiltInFunctionHelpPicture
        '
        Me.BuiltInFunctionHelpPicture.Name = "BuiltInFunctionHelpPicture"
        Me.BuiltInFunctionHelpPicture.Location = New System.Drawing.Point(8, 748)
        Me.BuiltInFunctionHelpPicture.Size = New System.Drawing.Size(16, 16)
        Me.BuiltInFunctionHelpPicture.TabIndex = 25
        Me.Controls.Add(Me.BuiltInFunctionHelpPicture)
        '
        'rbtnLoggedInUser
        '
        Me.rbtnLoggedInUser.Name = "rbtnLoggedInUser"
        Me.rbtnLoggedInUser.Location = New System.Drawing.Point(8, 770)
        Me.rbtnLoggedInUser.Size = New System.Drawing.Size(320, 20)
        Me.rbtnLoggedInUser.TabIndex = 26
        Me.rbtnLoggedInUser.Text = "Logged In User"
        Me.Controls.Add(Me.rbtnLoggedInUser)
        '
        'QueryWhereClauseEditor
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 640)
        Me.Name = "QueryWhereClauseEditor"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
