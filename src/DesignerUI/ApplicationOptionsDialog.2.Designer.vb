Imports GalvaVik.Designer

Namespace DesignerUI

Partial Class ApplicationOptionsDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    Friend WithEvents gbxTablePages As System.Windows.Forms.GroupBox
    Friend WithEvents cbxEditTable As System.Windows.Forms.CheckBox
    Friend WithEvents cbxViewTable As System.Windows.Forms.CheckBox
    Friend WithEvents lblEnableForEachField As System.Windows.Forms.Label
    Friend WithEvents cbxCategorization As System.Windows.Forms.CheckBox
    Friend WithEvents cbxFilterControl As System.Windows.Forms.CheckBox
    Friend WithEvents cbxSearchable As System.Windows.Forms.CheckBox
    Friend WithEvents cbxSortable As System.Windows.Forms.CheckBox
    Friend WithEvents cbxSampleControls As System.Windows.Forms.CheckBox
    Friend WithEvents cbxAddRecord As System.Windows.Forms.CheckBox
    Friend WithEvents cbxEditRecord As System.Windows.Forms.CheckBox
    Friend WithEvents cbxViewRecord As System.Windows.Forms.CheckBox
    Friend WithEvents lblInstructions2 As System.Windows.Forms.Label
    Friend WithEvents cbxDateSelector As System.Windows.Forms.CheckBox
    Friend WithEvents cbxLargeListSelector As System.Windows.Forms.CheckBox
    Friend WithEvents cbxIncrementDecrement As System.Windows.Forms.CheckBox
    Friend WithEvents tbxPopupThreshold As IntegerTextBox
    Friend WithEvents lblImagePercentSize As System.Windows.Forms.Label
    Friend WithEvents tbxImagePercentSize As IntegerTextBox
    Friend WithEvents tbxMaxFieldLength As IntegerTextBox
    Friend WithEvents lblMaxFieldLength As System.Windows.Forms.Label
    Friend WithEvents lblPopupThreshold As System.Windows.Forms.Label
    Friend WithEvents cbxImagePopup As System.Windows.Forms.CheckBox
    Friend WithEvents cbxLargeTextPopup As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbxSmoothPanelUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label


    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbxTablePages = New System.Windows.Forms.GroupBox
        Me.cbxSampleControls = New System.Windows.Forms.CheckBox
        Me.cbxSortable = New System.Windows.Forms.CheckBox
        Me.cbxSearchable = New System.Windows.Forms.CheckBox
        Me.cbxFilterControl = New System.Windows.Forms.CheckBox
        Me.cbxCategorization = New System.Windows.Forms.CheckBox
        Me.lblEnableForEachField = New System.Windows.Forms.Label
        Me.cbxViewTable = New System.Windows.Forms.CheckBox
        Me.cbxEditTable = New System.Windows.Forms.CheckBox
        Me.cbxLargeListSelector = New System.Windows.Forms.CheckBox
        Me.cbxDateSelector = New System.Windows.Forms.CheckBox
        Me.gbxRecordPages = New System.Windows.Forms.GroupBox
        Me.cbxViewRecord = New System.Windows.Forms.CheckBox
        Me.cbxEditRecord = New System.Windows.Forms.CheckBox
        Me.cbxAddRecord = New System.Windows.Forms.CheckBox
        Me.lblPageLocation = New System.Windows.Forms.Label
        Me.cmbPageLocation = New System.Windows.Forms.ComboBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnReset = New System.Windows.Forms.Button
        Me.btnApplyAsDefault = New System.Windows.Forms.Button
        Me.lblInstructions = New System.Windows.Forms.Label
        Me.lblInstructions2 = New System.Windows.Forms.Label
        Me.gbxSelectors = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbxSmoothPanelUpdate = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbxPopupThreshold = New IntegerTextBox
        Me.lblImagePercentSize = New System.Windows.Forms.Label
        Me.tbxImagePercentSize = New IntegerTextBox
        Me.tbxMaxFieldLength = New IntegerTextBox
        Me.lblMaxFieldLength = New System.Windows.Forms.Label
        Me.lblPopupThreshold = New System.Windows.Forms.Label
        Me.cbxImagePopup = New System.Windows.Forms.CheckBox
        Me.cbxLargeTextPopup = New System.Windows.Forms.CheckBox
        Me.cbxIncrementDecrement = New System.Windows.Forms.CheckBox
        Me.gbxTablePages.SuspendLayout()
        Me.gbxRecordPages.SuspendLayout()
        Me.gbxSelectors.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxTablePages
        '
        Me.gbxTablePages.Controls.Add(Me.cbxSampleControls)
        Me.gbxTablePages.Controls.Add(Me.cbxSortable)
        Me.gbxTablePages.Controls.Add(Me.cbxSearchable)
        Me.gbxTablePages.Controls.Add(Me.cbxFilterControl)
        Me.gbxTablePages.Controls.Add(Me.cbxCategorization)
        Me.gbxTablePages.Controls.Add(Me.lblEnableForEachField)
        Me.gbxTablePages.Controls.Add(Me.cbxViewTable)
        Me.gbxTablePages.Controls.Add(Me.cbxEditTable)
        Me.gbxTablePages.Location = New System.Drawing.Point(8, 184)
        Me.gbxTablePages.Name = "gbxTablePages"
        Me.gbxTablePages.Size = New System.Drawing.Size(232, 216)
        Me.gbxTablePages.TabIndex = 4
        Me.gbxTablePages.TabStop = False
        Me.gbxTablePages.Text = "Table pages to create"
        '
        'cbxSampleControls
        '
        Me.cbxSampleControls.Location = New System.Drawing.Point(16, 88)
        Me.cbxSampleControls.Name = "cbxSampleControls"
        Me.cbxSampleControls.Size = New System.Drawing.Size(208, 24)
        Me.cbxSampleControls.TabIndex = 3
        Me.cbxSampleControls.Text = "Sa&mple Filter and Search Controls"
        '
        'cbxSortable
        '
        Me.cbxSortable.Location = New System.Drawing.Point(16, 160)
        Me.cbxSortable.Name = "cbxSortable"
        Me.cbxSortable.Size = New System.Drawing.Size(168, 24)
        Me.cbxSortable.TabIndex = 6
        Me.cbxSortable.Text = "S&ortable Column Headings"
        '
        'cbxSearchable
        '
        Me.cbxSearchable.Location = New System.Drawing.Point(16, 136)
        Me.cbxSearchable.Name = "cbxSearchable"
        Me.cbxSearchable.Size = New System.Drawing.Size(168, 24)
        Me.cbxSearchable.TabIndex = 5
        Me.cbxSearchable.Text = "Searc&h Controls"
        '
        'cbxFilterControl
        '
        Me.cbxFilterControl.Location = New System.Drawing.Point(16, 112)
        Me.cbxFilterControl.Name = "cbxFilterControl"
        Me.cbxFilterControl.Size = New System.Drawing.Size(168, 24)
        Me.cbxFilterControl.TabIndex = 4
        Me.cbxFilterControl.Text = "&Filter Controls"
        '
        'cbxCategorization
        '
        Me.cbxCategorization.Location = New System.Drawing.Point(16, 184)
        Me.cbxCategorization.Name = "cbxCategorization"
        Me.cbxCategorization.Size = New System.Drawing.Size(168, 24)
        Me.cbxCategorization.TabIndex = 7
        Me.cbxCategorization.Text = "&Categorization Control"
        '
        'lblEnableForEachField
        '
        Me.lblEnableForEachField.Location = New System.Drawing.Point(8, 72)
        Me.lblEnableForEachField.Name = "lblEnableForEachField"
        Me.lblEnableForEachField.Size = New System.Drawing.Size(168, 23)
        Me.lblEnableForEachField.TabIndex = 2
        Me.lblEnableForEachField.Text = "Enable for each field:"
        '
        'cbxViewTable
        '
        Me.cbxViewTable.Location = New System.Drawing.Point(16, 40)
        Me.cbxViewTable.Name = "cbxViewTable"
        Me.cbxViewTable.TabIndex = 1
        Me.cbxViewTable.Text = "Show &Table"
        '
        'cbxEditTable
        '
        Me.cbxEditTable.Location = New System.Drawing.Point(16, 16)
        Me.cbxEditTable.Name = "cbxEditTable"
        Me.cbxEditTable.TabIndex = 0
        Me.cbxEditTable.Text = "&Edit Table"
        '
        'cbxLargeListSelector
        '
        Me.cbxLargeListSelector.Location = New System.Drawing.Point(16, 64)
        Me.cbxLargeListSelector.Name = "cbxLargeListSelector"
        Me.cbxLargeListSelector.Size = New System.Drawing.Size(168, 24)
        Me.cbxLargeListSelector.TabIndex = 1
        Me.cbxLargeListSelector.Text = "Lar&ge List Selector"
        '
        'cbxDateSelector
        '
        Me.cbxDateSelector.Location = New System.Drawing.Point(16, 40)
        Me.cbxDateSelector.Name = "cbxDateSelector"
        Me.cbxDateSelector.Size = New System.Drawing.Size(168, 24)
        Me.cbxDateSelector.TabIndex = 0
        Me.cbxDateSelector.Text = "&Date Selector"
        '
        'gbxRecordPages
        '
        Me.gbxRecordPages.Controls.Add(Me.cbxViewRecord)
        Me.gbxRecordPages.Controls.Add(Me.cbxEditRecord)
        Me.gbxRecordPages.Controls.Add(Me.cbxAddRecord)
        Me.gbxRecordPages.Location = New System.Drawing.Point(8, 80)
        Me.gbxRecordPages.Name = "gbxRecordPages"
        Me.gbxRecordPages.Size = New System.Drawing.Size(232, 96)
        Me.gbxRecordPages.TabIndex = 3
        Me.gbxRecordPages.TabStop = False
        Me.gbxRecordPages.Text = "Record pages to create"
        '
        'cbxViewRecord
        '
        Me.cbxViewRecord.Location = New System.Drawing.Point(16, 64)
        Me.cbxViewRecord.Name = "cbxViewRecord"
        Me.cbxViewRecord.TabIndex = 2
        Me.cbxViewRecord.Text = "Sho&w Record"
        '
        'cbxEditRecord
        '
        Me.cbxEditRecord.Location = New System.Drawing.Point(16, 40)
        Me.cbxEditRecord.Name = "cbxEditRecord"
        Me.cbxEditRecord.TabIndex = 1
        Me.cbxEditRecord.Text = "Ed&it Record"
        '
        'cbxAddRecord
        '
        Me.cbxAddRecord.Location = New System.Drawing.Point(16, 16)
        Me.cbxAddRecord.Name = "cbxAddRecord"
        Me.cbxAddRecord.TabIndex = 0
        Me.cbxAddRecord.Text = "&Add Record"
        '
        'lblPageLocation
        '
        Me.lblPageLocation.Location = New System.Drawing.Point(8, 47)
        Me.lblPageLocation.Name = "lblPageLocation"
        Me.lblPageLocation.Size = New System.Drawing.Size(80, 23)
        Me.lblPageLocation.TabIndex = 1
        Me.lblPageLocation.Text = "Page &location:"
        Me.lblPageLocation.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbPageLocation
        '
        Me.cmbPageLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPageLocation.Location = New System.Drawing.Point(88, 48)
        Me.cmbPageLocation.MaxDropDownItems = 22
        Me.cmbPageLocation.Name = "cmbPageLocation"
        Me.cmbPageLocation.Size = New System.Drawing.Size(160, 21)
        Me.cmbPageLocation.TabIndex = 2
        '
        'btnOk
        '
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(248, 480)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabIndex = 9
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(328, 480)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(408, 480)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.TabIndex = 11
        Me.btnHelp.Text = "Help"
        '
        'btnReset
        '
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReset.Location = New System.Drawing.Point(64, 480)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.TabIndex = 8
        Me.btnReset.Text = "&Reset"
        '
        'btnApplyAsDefault
        '
        Me.btnApplyAsDefault.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApplyAsDefault.Location = New System.Drawing.Point(184, 440)
        Me.btnApplyAsDefault.Name = "btnApplyAsDefault"
        Me.btnApplyAsDefault.Size = New System.Drawing.Size(176, 23)
        Me.btnApplyAsDefault.TabIndex = 7
        Me.btnApplyAsDefault.Text = "Apply &Settings as Defaults"
        '
        'lblInstructions
        '
        Me.lblInstructions.Location = New System.Drawing.Point(8, 16)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(384, 23)
        Me.lblInstructions.TabIndex = 0
        Me.lblInstructions.Text = "Instruct the Application Wizard on how to create your application."
        '
        'lblInstructions2
        '
        Me.lblInstructions2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblInstructions2.Location = New System.Drawing.Point(24, 408)
        Me.lblInstructions2.Name = "lblInstructions2"
        Me.lblInstructions2.Size = New System.Drawing.Size(512, 32)
        Me.lblInstructions2.TabIndex = 6
        Me.lblInstructions2.Text = "These settings apply only to the current application.  Click ""Apply Settings as D" & _
            "efaults""  to set them as defaults for new applications."
        '
        'gbxSelectors
        '
        Me.gbxSelectors.Controls.Add(Me.Label4)
        Me.gbxSelectors.Controls.Add(Me.cbxSmoothPanelUpdate)
        Me.gbxSelectors.Controls.Add(Me.Label3)
        Me.gbxSelectors.Controls.Add(Me.Label2)
        Me.gbxSelectors.Controls.Add(Me.Label1)
        Me.gbxSelectors.Controls.Add(Me.tbxPopupThreshold)
        Me.gbxSelectors.Controls.Add(Me.lblImagePercentSize)
        Me.gbxSelectors.Controls.Add(Me.tbxImagePercentSize)
        Me.gbxSelectors.Controls.Add(Me.tbxMaxFieldLength)
        Me.gbxSelectors.Controls.Add(Me.lblMaxFieldLength)
        Me.gbxSelectors.Controls.Add(Me.lblPopupThreshold)
        Me.gbxSelectors.Controls.Add(Me.cbxImagePopup)
        Me.gbxSelectors.Controls.Add(Me.cbxLargeTextPopup)
        Me.gbxSelectors.Controls.Add(Me.cbxIncrementDecrement)
        Me.gbxSelectors.Controls.Add(Me.cbxLargeListSelector)
        Me.gbxSelectors.Controls.Add(Me.cbxDateSelector)
        Me.gbxSelectors.Location = New System.Drawing.Point(248, 80)
        Me.gbxSelectors.Name = "gbxSelectors"
        Me.gbxSelectors.Size = New System.Drawing.Size(296, 264)
        Me.gbxSelectors.TabIndex = 5
        Me.gbxSelectors.TabStop = False
        Me.gbxSelectors.Text = "Enable for fields where applicable"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(32, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(232, 23)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Applies to current and future pages"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxSmoothPanelUpdate
        '
        Me.cbxSmoothPanelUpdate.Location = New System.Drawing.Point(16, 232)
        Me.cbxSmoothPanelUpdate.Name = "cbxSmoothPanelUpdate"
        Me.cbxSmoothPanelUpdate.Size = New System.Drawing.Size(168, 24)
        Me.cbxSmoothPanelUpdate.TabIndex = 14
        Me.cbxSmoothPanelUpdate.Text = "Smooth &Panel Update"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(248, 208)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 24)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = " % "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(248, 160)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 24)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "chars"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(248, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 24)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "chars"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbxPopupThreshold
        '
        Me.tbxPopupThreshold.Location = New System.Drawing.Point(208, 136)
        Me.tbxPopupThreshold.Name = "tbxPopupThreshold"
        Me.tbxPopupThreshold.Size = New System.Drawing.Size(40, 20)
        Me.tbxPopupThreshold.TabIndex = 5
        Me.tbxPopupThreshold.Text = ""
        '
        'lblImagePercentSize
        '
        Me.lblImagePercentSize.Location = New System.Drawing.Point(32, 208)
        Me.lblImagePercentSize.Name = "lblImagePercentSize"
        Me.lblImagePercentSize.Size = New System.Drawing.Size(144, 24)
        Me.lblImagePercentSize.TabIndex = 11
        Me.lblImagePercentSize.Text = "Thumbnail si&ze on page"
        Me.lblImagePercentSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbxImagePercentSize
        '
        Me.tbxImagePercentSize.Location = New System.Drawing.Point(208, 208)
        Me.tbxImagePercentSize.Name = "tbxImagePercentSize"
        Me.tbxImagePercentSize.Size = New System.Drawing.Size(40, 20)
        Me.tbxImagePercentSize.TabIndex = 12
        Me.tbxImagePercentSize.Text = ""
        '
        'tbxMaxFieldLength
        '
        Me.tbxMaxFieldLength.Location = New System.Drawing.Point(208, 160)
        Me.tbxMaxFieldLength.Name = "tbxMaxFieldLength"
        Me.tbxMaxFieldLength.Size = New System.Drawing.Size(40, 20)
        Me.tbxMaxFieldLength.TabIndex = 8
        Me.tbxMaxFieldLength.Text = ""
        '
        'lblMaxFieldLength
        '
        Me.lblMaxFieldLength.Location = New System.Drawing.Point(32, 160)
        Me.lblMaxFieldLength.Name = "lblMaxFieldLength"
        Me.lblMaxFieldLength.Size = New System.Drawing.Size(120, 24)
        Me.lblMaxFieldLength.TabIndex = 7
        Me.lblMaxFieldLength.Text = "Limit text o&n page to"
        Me.lblMaxFieldLength.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPopupThreshold
        '
        Me.lblPopupThreshold.Location = New System.Drawing.Point(32, 136)
        Me.lblPopupThreshold.Name = "lblPopupThreshold"
        Me.lblPopupThreshold.Size = New System.Drawing.Size(176, 24)
        Me.lblPopupThreshold.TabIndex = 4
        Me.lblPopupThreshold.Text = "Displa&y pop-up when text exceeds "
        Me.lblPopupThreshold.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbxImagePopup
        '
        Me.cbxImagePopup.Location = New System.Drawing.Point(16, 184)
        Me.cbxImagePopup.Name = "cbxImagePopup"
        Me.cbxImagePopup.Size = New System.Drawing.Size(168, 24)
        Me.cbxImagePopup.TabIndex = 10
        Me.cbxImagePopup.Text = "Image Pop-&up"
        '
        'cbxLargeTextPopup
        '
        Me.cbxLargeTextPopup.Location = New System.Drawing.Point(16, 112)
        Me.cbxLargeTextPopup.Name = "cbxLargeTextPopup"
        Me.cbxLargeTextPopup.Size = New System.Drawing.Size(168, 24)
        Me.cbxLargeTextPopup.TabIndex = 3
        Me.cbxLargeTextPopup.Text = "Large Te&xt Pop-up"
        '
        'cbxIncrementDecrement
        '
        Me.cbxIncrementDecrement.Location = New System.Drawing.Point(16, 88)
        Me.cbxIncrementDecrement.Name = "cbxIncrementDecrement"
        Me.cbxIncrementDecrement.Size = New System.Drawing.Size(208, 24)
        Me.cbxIncrementDecrement.TabIndex = 2
        Me.cbxIncrementDecrement.Text = "Increment and Decrement &Buttons"
        '
        'ApplicationOptionsDialog
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(554, 512)
        Me.Controls.Add(Me.gbxSelectors)
        Me.Controls.Add(Me.lblInstructions2)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.btnApplyAsDefault)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.cmbPageLocation)
        Me.Controls.Add(Me.lblPageLocation)
        Me.Controls.Add(Me.gbxRecordPages)
        Me.Controls.Add(Me.gbxTablePages)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ApplicationOptionsDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Application Wizard Options"
        Me.gbxTablePages.ResumeLayout(False)
        Me.gbxRecordPages.ResumeLayout(False)
        Me.gbxSelectors.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
