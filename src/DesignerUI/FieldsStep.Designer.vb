Namespace DesignerUI
Partial Class FieldsStep
	Inherits PageBuilderBaseWizardStep

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents tvSelectedTables As GalvaVik.CSharpUtilities.CustomControls.MultiSelectTreeView
	Friend WithEvents btnRemove As System.Windows.Forms.Button
	Friend WithEvents btnAdd As System.Windows.Forms.Button
	Friend WithEvents lblSelectedTablesViewsFields As System.Windows.Forms.Label
	Friend WithEvents lbxSelectedFields As System.Windows.Forms.ListBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents ttpMoveButtons As InfoTip
	Friend WithEvents btnMoveDown As System.Windows.Forms.Button
	Friend WithEvents btnMoveUp As System.Windows.Forms.Button
	Friend WithEvents btnMoveTop As System.Windows.Forms.Button
	Friend WithEvents btnMoveBottom As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FieldsStep))
        Me.lblSelectedTablesViewsFields = New System.Windows.Forms.Label
        Me.tvSelectedTables = New GalvaVik.CSharpUtilities.CustomControls.MultiSelectTreeView
        Me.lbxSelectedFields = New System.Windows.Forms.ListBox
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.ttpMoveButtons = New InfoTip
        Me.btnMoveDown = New System.Windows.Forms.Button
        Me.btnMoveUp = New System.Windows.Forms.Button
        Me.btnMoveTop = New System.Windows.Forms.Button
        Me.btnMoveBottom = New System.Windows.Forms.Button
        Me.pnlStepDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Text = "Select the fields to display in the panel."
        '
        'lblSelectedTablesViewsFields
        '
        Me.lblSelectedTablesViewsFields.AutoSize = True
        Me.lblSelectedTablesViewsFields.Location = New System.Drawing.Point(14, 28)
        Me.lblSelectedTablesViewsFields.Name = "lblSelectedTablesViewsFields"
        Me.lblSelectedTablesViewsFields.Size = New System.Drawing.Size(83, 16)
        Me.lblSelectedTablesViewsFields.TabIndex = 19
        Me.lblSelectedTablesViewsFields.Text = "&Available fields:"
        '
        'tvSelectedTables
        '
        Me.tvSelectedTables.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left)
        Me.tvSelectedTables.HideSelection = False
        Me.tvSelectedTables.ImageIndex = -1
        Me.tvSelectedTables.Location = New System.Drawing.Point(13, 44)
        Me.tvSelectedTables.Name = "tvSelectedTables"
        Me.tvSelectedTables.SelectedImageIndex = -1
        Me.tvSelectedTables.Size = New System.Drawing.Size(282, 462)
        Me.tvSelectedTables.TabIndex = 20
        '
        'lbxSelectedFields
        '
        Me.lbxSelectedFields.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right)
        Me.lbxSelectedFields.HorizontalScrollbar = True
        Me.lbxSelectedFields.Location = New System.Drawing.Point(364, 44)
        Me.lbxSelectedFields.Name = "lbxSelectedFields"
        Me.lbxSelectedFields.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbxSelectedFields.Size = New System.Drawing.Size(163, 459)
        Me.lbxSelectedFields.TabIndex = 22
        '
        'btnRemove
        '
        Me.btnRemove.Image = CType(resources.GetObject("btnRemove.Image"), System.Drawing.Image)
        Me.btnRemove.Location = New System.Drawing.Point(318, 134)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(24, 23)
        Me.btnRemove.TabIndex = 24
        '
        'btnAdd
        '
        Me.btnAdd.Image = CType(resources.GetObject("btnAdd.Image"), System.Drawing.Image)
        Me.btnAdd.Location = New System.Drawing.Point(318, 110)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(24, 23)
        Me.btnAdd.TabIndex = 23
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(365, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "&Select the fields to display in the panel:"
        '
        'ttpMoveButtons
        '
        Me.ttpMoveButtons.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.ttpMoveButtons.AutomaticDelay = 500
        Me.ttpMoveButtons.AutoPopDelay = 5000
        Me.ttpMoveButtons.InfoText = "Select fields and use the buttons or Ctrl+Cursor keys to change the order of fiel" & _
            "ds on the panel."
        Me.ttpMoveButtons.InitialDelay = 500
        Me.ttpMoveButtons.Location = New System.Drawing.Point(492, 510)
        Me.ttpMoveButtons.Name = "ttpMoveButtons"
        Me.ttpMoveButtons.Size = New System.Drawing.Size(16, 16)
        Me.ttpMoveButtons.TabIndex = 28
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.Location = New System.Drawing.Point(427, 507)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveDown.TabIndex = 27
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.Location = New System.Drawing.Point(397, 507)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveUp.TabIndex = 26
        '
        'btnMoveTop
        '
        Me.btnMoveTop.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.btnMoveTop.Image = CType(resources.GetObject("btnMoveTop.Image"), System.Drawing.Image)
        Me.btnMoveTop.Location = New System.Drawing.Point(367, 507)
        Me.btnMoveTop.Name = "btnMoveTop"
        Me.btnMoveTop.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveTop.TabIndex = 25
        '
        'btnMoveBottom
        '
        Me.btnMoveBottom.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.btnMoveBottom.Image = CType(resources.GetObject("btnMoveBottom.Image"), System.Drawing.Image)
        Me.btnMoveBottom.Location = New System.Drawing.Point(457, 507)
        Me.btnMoveBottom.Name = "btnMoveBottom"
        Me.btnMoveBottom.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveBottom.TabIndex = 28
        '
        'FieldsStep
        '
        Me.Controls.Add(Me.btnMoveTop)
        Me.Controls.Add(Me.btnMoveBottom)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.ttpMoveButtons)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lbxSelectedFields)
        Me.Controls.Add(Me.lblSelectedTablesViewsFields)
        Me.Controls.Add(Me.tvSelectedTables)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FieldsStep"
        Me.NextStep = "QueryStep"
        Me.PreviousStep = "TablesStep"
        Me.Size = New System.Drawing.Size(593, 561)
        Me.StepDescription = "Select the fields to display in the panel."
        Me.StepTitle = "Fields"
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.tvSelectedTables, 0)
        Me.Controls.SetChildIndex(Me.lblSelectedTablesViewsFields, 0)
        Me.Controls.SetChildIndex(Me.lbxSelectedFields, 0)
        Me.Controls.SetChildIndex(Me.btnAdd, 0)
        Me.Controls.SetChildIndex(Me.btnRemove, 0)
        Me.Controls.SetChildIndex(Me.ttpMoveButtons, 0)
        Me.Controls.SetChildIndex(Me.btnMoveUp, 0)
        Me.Controls.SetChildIndex(Me.btnMoveDown, 0)
        Me.Controls.SetChildIndex(Me.btnMoveBottom, 0)
        Me.Controls.SetChildIndex(Me.btnMoveTop, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
