Namespace DesignerUI
Partial Class ButtonStep
    Inherits GalvaVik.DesignerUI.PageBuilderBaseWizardStep

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlTableButtons As System.Windows.Forms.Panel
    Friend WithEvents cbxExportButton As System.Windows.Forms.CheckBox
    Friend WithEvents pnlRecordButtons As System.Windows.Forms.Panel
    Friend WithEvents cbxEditButton As System.Windows.Forms.CheckBox
    Friend WithEvents cbxNewButton As System.Windows.Forms.CheckBox
    Friend WithEvents cbxCancelButton As System.Windows.Forms.CheckBox
    Friend WithEvents cbxSaveButton As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents pbxExportButtonImage As System.Windows.Forms.PictureBox
    Friend WithEvents pbxCancelButtonImage As System.Windows.Forms.PictureBox
    Friend WithEvents pbxSaveButtonImage As System.Windows.Forms.PictureBox
    Friend WithEvents pbxDeleteButtonImage As System.Windows.Forms.PictureBox
    Friend WithEvents pbxEditButtonImage As System.Windows.Forms.PictureBox
    Friend WithEvents pbxNewButtonImage As System.Windows.Forms.PictureBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbxOKButton As System.Windows.Forms.CheckBox
    Friend WithEvents pbxOKButtonImage As System.Windows.Forms.PictureBox
    Friend WithEvents cbxDeleteButton As System.Windows.Forms.CheckBox
    Friend WithEvents cbxAddButton As System.Windows.Forms.CheckBox
    Friend WithEvents lblAddRowDescription As System.Windows.Forms.Label
    Friend WithEvents pbxAdd2ButtonImage As System.Windows.Forms.PictureBox
    Friend WithEvents cbxSaveTableButton As System.Windows.Forms.CheckBox
    Friend WithEvents pbxSaveTableButtonImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblSaveTableDescription As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ButtonStep))
        Me.pnlTableButtons = New System.Windows.Forms.Panel
        Me.lblSaveTableDescription = New System.Windows.Forms.Label
        Me.pbxSaveTableButtonImage = New System.Windows.Forms.PictureBox
        Me.cbxSaveTableButton = New System.Windows.Forms.CheckBox
        Me.pbxAdd2ButtonImage = New System.Windows.Forms.PictureBox
        Me.lblAddRowDescription = New System.Windows.Forms.Label
        Me.cbxAddButton = New System.Windows.Forms.CheckBox
        Me.pbxDeleteButtonImage = New System.Windows.Forms.PictureBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.pbxExportButtonImage = New System.Windows.Forms.PictureBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.pbxEditButtonImage = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.pbxNewButtonImage = New System.Windows.Forms.PictureBox
        Me.cbxExportButton = New System.Windows.Forms.CheckBox
        Me.cbxDeleteButton = New System.Windows.Forms.CheckBox
        Me.cbxEditButton = New System.Windows.Forms.CheckBox
        Me.cbxNewButton = New System.Windows.Forms.CheckBox
        Me.pnlRecordButtons = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.pbxOKButtonImage = New System.Windows.Forms.PictureBox
        Me.cbxOKButton = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.pbxCancelButtonImage = New System.Windows.Forms.PictureBox
        Me.pbxSaveButtonImage = New System.Windows.Forms.PictureBox
        Me.cbxCancelButton = New System.Windows.Forms.CheckBox
        Me.cbxSaveButton = New System.Windows.Forms.CheckBox
        Me.pnlTableButtons.SuspendLayout()
        Me.pnlRecordButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Text = "(OPTIONAL) Select the functions to be included in this panel."
        '
        'pnlTableButtons
        '
        Me.pnlTableButtons.Controls.Add(Me.lblSaveTableDescription)
        Me.pnlTableButtons.Controls.Add(Me.pbxSaveTableButtonImage)
        Me.pnlTableButtons.Controls.Add(Me.cbxSaveTableButton)
        Me.pnlTableButtons.Controls.Add(Me.pbxAdd2ButtonImage)
        Me.pnlTableButtons.Controls.Add(Me.lblAddRowDescription)
        Me.pnlTableButtons.Controls.Add(Me.cbxAddButton)
        Me.pnlTableButtons.Controls.Add(Me.pbxDeleteButtonImage)
        Me.pnlTableButtons.Controls.Add(Me.Label6)
        Me.pnlTableButtons.Controls.Add(Me.pbxExportButtonImage)
        Me.pnlTableButtons.Controls.Add(Me.Label5)
        Me.pnlTableButtons.Controls.Add(Me.Label4)
        Me.pnlTableButtons.Controls.Add(Me.pbxEditButtonImage)
        Me.pnlTableButtons.Controls.Add(Me.Label3)
        Me.pnlTableButtons.Controls.Add(Me.pbxNewButtonImage)
        Me.pnlTableButtons.Controls.Add(Me.cbxExportButton)
        Me.pnlTableButtons.Controls.Add(Me.cbxDeleteButton)
        Me.pnlTableButtons.Controls.Add(Me.cbxEditButton)
        Me.pnlTableButtons.Controls.Add(Me.cbxNewButton)
        Me.pnlTableButtons.Location = New System.Drawing.Point(16, 32)
        Me.pnlTableButtons.Name = "pnlTableButtons"
        Me.pnlTableButtons.Size = New System.Drawing.Size(448, 176)
        Me.pnlTableButtons.TabIndex = 5
        '
        'lblSaveTableDescription
        '
        Me.lblSaveTableDescription.Location = New System.Drawing.Point(137, 143)
        Me.lblSaveTableDescription.Name = "lblSaveTableDescription"
        Me.lblSaveTableDescription.Size = New System.Drawing.Size(292, 17)
        Me.lblSaveTableDescription.TabIndex = 23
        Me.lblSaveTableDescription.Text = "Saves the changes to the table"
        '
        'pbxSaveTableButtonImage
        '
        Me.pbxSaveTableButtonImage.Image = CType(resources.GetObject("pbxSaveTableButtonImage.Image"), System.Drawing.Image)
        Me.pbxSaveTableButtonImage.Location = New System.Drawing.Point(35, 141)
        Me.pbxSaveTableButtonImage.Name = "pbxSaveTableButtonImage"
        Me.pbxSaveTableButtonImage.Size = New System.Drawing.Size(59, 27)
        Me.pbxSaveTableButtonImage.TabIndex = 22
        Me.pbxSaveTableButtonImage.TabStop = False
        '
        'cbxSaveTableButton
        '
        Me.cbxSaveTableButton.Location = New System.Drawing.Point(8, 140)
        Me.cbxSaveTableButton.Name = "cbxSaveTableButton"
        Me.cbxSaveTableButton.TabIndex = 21
        '
        'pbxAdd2ButtonImage
        '
        Me.pbxAdd2ButtonImage.Image = CType(resources.GetObject("pbxAdd2ButtonImage.Image"), System.Drawing.Image)
        Me.pbxAdd2ButtonImage.Location = New System.Drawing.Point(33, 12)
        Me.pbxAdd2ButtonImage.Name = "pbxAdd2ButtonImage"
        Me.pbxAdd2ButtonImage.Size = New System.Drawing.Size(48, 32)
        Me.pbxAdd2ButtonImage.TabIndex = 20
        Me.pbxAdd2ButtonImage.TabStop = False
        '
        'lblAddRowDescription
        '
        Me.lblAddRowDescription.Location = New System.Drawing.Point(137, 16)
        Me.lblAddRowDescription.Name = "lblAddRowDescription"
        Me.lblAddRowDescription.Size = New System.Drawing.Size(295, 17)
        Me.lblAddRowDescription.TabIndex = 19
        Me.lblAddRowDescription.Text = "Adds a new empty row to the table"
        '
        'cbxAddButton
        '
        Me.cbxAddButton.Location = New System.Drawing.Point(8, 12)
        Me.cbxAddButton.Name = "cbxAddButton"
        Me.cbxAddButton.TabIndex = 18
        '
        'pbxDeleteButtonImage
        '
        Me.pbxDeleteButtonImage.Image = CType(resources.GetObject("pbxDeleteButtonImage.Image"), System.Drawing.Image)
        Me.pbxDeleteButtonImage.Location = New System.Drawing.Point(33, 77)
        Me.pbxDeleteButtonImage.Name = "pbxDeleteButtonImage"
        Me.pbxDeleteButtonImage.Size = New System.Drawing.Size(64, 32)
        Me.pbxDeleteButtonImage.TabIndex = 14
        Me.pbxDeleteButtonImage.TabStop = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(137, 113)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(293, 17)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Exports the table's data to a CSV file"
        '
        'pbxExportButtonImage
        '
        Me.pbxExportButtonImage.Image = CType(resources.GetObject("pbxExportButtonImage.Image"), System.Drawing.Image)
        Me.pbxExportButtonImage.Location = New System.Drawing.Point(33, 108)
        Me.pbxExportButtonImage.Name = "pbxExportButtonImage"
        Me.pbxExportButtonImage.Size = New System.Drawing.Size(59, 32)
        Me.pbxExportButtonImage.TabIndex = 16
        Me.pbxExportButtonImage.TabStop = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(137, 82)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(295, 17)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Deletes the selected row"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(137, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(293, 17)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Displays an Edit Record page for the selected row"
        '
        'pbxEditButtonImage
        '
        Me.pbxEditButtonImage.Image = CType(resources.GetObject("pbxEditButtonImage.Image"), System.Drawing.Image)
        Me.pbxEditButtonImage.Location = New System.Drawing.Point(33, 44)
        Me.pbxEditButtonImage.Name = "pbxEditButtonImage"
        Me.pbxEditButtonImage.Size = New System.Drawing.Size(48, 32)
        Me.pbxEditButtonImage.TabIndex = 12
        Me.pbxEditButtonImage.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(137, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(238, 17)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Displays an Add Record page"
        '
        'pbxNewButtonImage
        '
        Me.pbxNewButtonImage.Image = CType(resources.GetObject("pbxNewButtonImage.Image"), System.Drawing.Image)
        Me.pbxNewButtonImage.Location = New System.Drawing.Point(33, 12)
        Me.pbxNewButtonImage.Name = "pbxNewButtonImage"
        Me.pbxNewButtonImage.Size = New System.Drawing.Size(48, 32)
        Me.pbxNewButtonImage.TabIndex = 10
        Me.pbxNewButtonImage.TabStop = False
        '
        'cbxExportButton
        '
        Me.cbxExportButton.Location = New System.Drawing.Point(8, 108)
        Me.cbxExportButton.Name = "cbxExportButton"
        Me.cbxExportButton.TabIndex = 8
        '
        'cbxDeleteButton
        '
        Me.cbxDeleteButton.Location = New System.Drawing.Point(8, 76)
        Me.cbxDeleteButton.Name = "cbxDeleteButton"
        Me.cbxDeleteButton.TabIndex = 7
        '
        'cbxEditButton
        '
        Me.cbxEditButton.Location = New System.Drawing.Point(8, 44)
        Me.cbxEditButton.Name = "cbxEditButton"
        Me.cbxEditButton.TabIndex = 6
        '
        'cbxNewButton
        '
        Me.cbxNewButton.Location = New System.Drawing.Point(8, 12)
        Me.cbxNewButton.Name = "cbxNewButton"
        Me.cbxNewButton.TabIndex = 5
        '
        'pnlRecordButtons
        '
        Me.pnlRecordButtons.Controls.Add(Me.Label7)
        Me.pnlRecordButtons.Controls.Add(Me.pbxOKButtonImage)
        Me.pnlRecordButtons.Controls.Add(Me.cbxOKButton)
        Me.pnlRecordButtons.Controls.Add(Me.Label2)
        Me.pnlRecordButtons.Controls.Add(Me.Label1)
        Me.pnlRecordButtons.Controls.Add(Me.pbxCancelButtonImage)
        Me.pnlRecordButtons.Controls.Add(Me.pbxSaveButtonImage)
        Me.pnlRecordButtons.Controls.Add(Me.cbxCancelButton)
        Me.pnlRecordButtons.Controls.Add(Me.cbxSaveButton)
        Me.pnlRecordButtons.Location = New System.Drawing.Point(16, 32)
        Me.pnlRecordButtons.Name = "pnlRecordButtons"
        Me.pnlRecordButtons.Size = New System.Drawing.Size(448, 144)
        Me.pnlRecordButtons.TabIndex = 6
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(137, 17)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(238, 17)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Dismisses the current Show Record page"
        '
        'pbxOKButtonImage
        '
        Me.pbxOKButtonImage.Image = CType(resources.GetObject("pbxOKButtonImage.Image"), System.Drawing.Image)
        Me.pbxOKButtonImage.Location = New System.Drawing.Point(32, 13)
        Me.pbxOKButtonImage.Name = "pbxOKButtonImage"
        Me.pbxOKButtonImage.Size = New System.Drawing.Size(58, 32)
        Me.pbxOKButtonImage.TabIndex = 12
        Me.pbxOKButtonImage.TabStop = False
        '
        'cbxOKButton
        '
        Me.cbxOKButton.Location = New System.Drawing.Point(8, 12)
        Me.cbxOKButton.Name = "cbxOKButton"
        Me.cbxOKButton.Size = New System.Drawing.Size(32, 24)
        Me.cbxOKButton.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(137, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(238, 17)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Cancels the current add or edit operation"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(137, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(238, 17)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Saves the panel's contents to the database"
        '
        'pbxCancelButtonImage
        '
        Me.pbxCancelButtonImage.Image = CType(resources.GetObject("pbxCancelButtonImage.Image"), System.Drawing.Image)
        Me.pbxCancelButtonImage.Location = New System.Drawing.Point(31, 59)
        Me.pbxCancelButtonImage.Name = "pbxCancelButtonImage"
        Me.pbxCancelButtonImage.Size = New System.Drawing.Size(58, 32)
        Me.pbxCancelButtonImage.TabIndex = 8
        Me.pbxCancelButtonImage.TabStop = False
        '
        'pbxSaveButtonImage
        '
        Me.pbxSaveButtonImage.Image = CType(resources.GetObject("pbxSaveButtonImage.Image"), System.Drawing.Image)
        Me.pbxSaveButtonImage.Location = New System.Drawing.Point(32, 13)
        Me.pbxSaveButtonImage.Name = "pbxSaveButtonImage"
        Me.pbxSaveButtonImage.Size = New System.Drawing.Size(48, 32)
        Me.pbxSaveButtonImage.TabIndex = 7
        Me.pbxSaveButtonImage.TabStop = False
        '
        'cbxCancelButton
        '
        Me.cbxCancelButton.Location = New System.Drawing.Point(8, 58)
        Me.cbxCancelButton.Name = "cbxCancelButton"
        Me.cbxCancelButton.Size = New System.Drawing.Size(32, 24)
        Me.cbxCancelButton.TabIndex = 6
        '
        'cbxSaveButton
        '
        Me.cbxSaveButton.Location = New System.Drawing.Point(8, 12)
        Me.cbxSaveButton.Name = "cbxSaveButton"
        Me.cbxSaveButton.TabIndex = 5
        '
        'ButtonStep
        '
        Me.Controls.Add(Me.pnlTableButtons)
        Me.Controls.Add(Me.pnlRecordButtons)
        Me.Name = "ButtonStep"
        Me.NextStep = "MasterDetailStep"
        Me.PreviousStep = "QueryStep"
        Me.Size = New System.Drawing.Size(560, 224)
        Me.StepDescription = "(OPTIONAL) Select the functions to be included in this panel."
        Me.StepTitle = "Buttons"
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.pnlRecordButtons, 0)
        Me.Controls.SetChildIndex(Me.pnlTableButtons, 0)
        Me.pnlTableButtons.ResumeLayout(False)
        Me.pnlRecordButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
