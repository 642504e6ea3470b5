Namespace DesignerUI
    Partial Friend Class TableControlSettings
        Inherits TagBinderBase

        'UserControl overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend _components As System.ComponentModel.IContainer

        Friend WithEvents lblType As System.Windows.Forms.Label
        Friend WithEvents cmbType As System.Windows.Forms.ComboBox
        Friend WithEvents pnlUseContent As System.Windows.Forms.Panel
        Friend WithEvents gbxProperties As LineEditorControl
        Friend WithEvents pnlTable As System.Windows.Forms.Panel
        Friend WithEvents cmbTableCompositor As System.Windows.Forms.ComboBox
        Friend WithEvents ttpTableSettings As InfoIconControl
        Friend WithEvents lblTableLabel As System.Windows.Forms.Label
        Friend WithEvents ButtonPropertiesPanel1 As ButtonActionDialog
        Friend WithEvents pnlMenuHighlightSettings As System.Windows.Forms.Panel
        Friend WithEvents ttpHighlightInstructions As InfoIconControl
        Friend WithEvents lblHighlightSettings As System.Windows.Forms.Label
        Friend WithEvents ttpTable As InfoIconControl
        Friend WithEvents cmbMenuHighlightSetting As System.Windows.Forms.ComboBox

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me._components = New System.ComponentModel.Container()
            Me.lblType = New System.Windows.Forms.Label()
            Me.cmbType = New System.Windows.Forms.ComboBox()
            Me.pnlUseContent = New System.Windows.Forms.Panel()
            Me.gbxProperties = New LineEditorControl()
            Me.pnlTable = New System.Windows.Forms.Panel()
            Me.cmbTableCompositor = New System.Windows.Forms.ComboBox()
            Me.ttpTableSettings = New InfoIconControl()
            Me.lblTableLabel = New System.Windows.Forms.Label()
            Me.ButtonPropertiesPanel1 = New ButtonActionDialog()
            Me.pnlMenuHighlightSettings = New System.Windows.Forms.Panel()
            Me.ttpHighlightInstructions = New InfoIconControl()
            Me.lblHighlightSettings = New System.Windows.Forms.Label()
            Me.ttpTable = New InfoIconControl()
            Me.cmbMenuHighlightSetting = New System.Windows.Forms.ComboBox()
            Me.SuspendLayout()
            '
            'lblType
            '
            Me.lblType.Name = "lblType"
            Me.lblType.Location = New System.Drawing.Point(8, 8)
            Me.lblType.Size = New System.Drawing.Size(320, 20)
            Me.lblType.TabIndex = 0
            Me.lblType.Text = "Type"
            Me.Controls.Add(Me.lblType)
            '
            'cmbType
            '
            Me.cmbType.Name = "cmbType"
            Me.cmbType.Location = New System.Drawing.Point(8, 34)
            Me.cmbType.Size = New System.Drawing.Size(320, 20)
            Me.cmbType.TabIndex = 1
            Me.Controls.Add(Me.cmbType)
            '
            'pnlUseContent
            '
            Me.pnlUseContent.Name = "pnlUseContent"
            Me.pnlUseContent.Location = New System.Drawing.Point(8, 60)
            Me.pnlUseContent.Size = New System.Drawing.Size(320, 96)
            Me.pnlUseContent.TabIndex = 2
            Me.Controls.Add(Me.pnlUseContent)
            '
            'gbxProperties
            '
            Me.gbxProperties.Name = "gbxProperties"
            Me.gbxProperties.Location = New System.Drawing.Point(8, 162)
            Me.gbxProperties.Size = New System.Drawing.Size(320, 96)
            Me.gbxProperties.TabIndex = 3
            Me.Controls.Add(Me.gbxProperties)
            '
            'pnlTable
            '
            Me.pnlTable.Name = "pnlTable"
            Me.pnlTable.Location = New System.Drawing.Point(8, 264)
            Me.pnlTable.Size = New System.Drawing.Size(320, 96)
            Me.pnlTable.TabIndex = 4
            Me.Controls.Add(Me.pnlTable)
            '
            'cmbTableCompositor
            '
            Me.cmbTableCompositor.Name = "cmbTableCompositor"
            Me.cmbTableCompositor.Location = New System.Drawing.Point(8, 366)
            Me.cmbTableCompositor.Size = New System.Drawing.Size(320, 20)
            Me.cmbTableCompositor.TabIndex = 5
            Me.Controls.Add(Me.cmbTableCompositor)
            '
            'ttpTableSettings
            '
            Me.ttpTableSettings.Name = "ttpTableSettings"
            Me.ttpTableSettings.Location = New System.Drawing.Point(8, 392)
            Me.ttpTableSettings.Size = New System.Drawing.Size(16, 16)
            Me.ttpTableSettings.TabIndex = 6
            Me.Controls.Add(Me.ttpTableSettings)
            '
            'lblTableLabel
            '
            Me.lblTableLabel.Name = "lblTableLabel"
            Me.lblTableLabel.Location = New System.Drawing.Point(8, 414)
            Me.lblTableLabel.Size = New System.Drawing.Size(320, 20)
            Me.lblTableLabel.TabIndex = 7
            Me.lblTableLabel.Text = "Table"
            Me.Controls.Add(Me.lblTableLabel)
            '
            'ButtonPropertiesPanel1
            '
            Me.ButtonPropertiesPanel1.Name = "ButtonPropertiesPanel1"
            Me.ButtonPropertiesPanel1.Location = New System.Drawing.Point(8, 440)
            Me.ButtonPropertiesPanel1.Size = New System.Drawing.Size(320, 96)
            Me.ButtonPropertiesPanel1.TabIndex = 8
            Me.Controls.Add(Me.ButtonPropertiesPanel1)
            '
            'pnlMenuHighlightSettings
            '
            Me.pnlMenuHighlightSettings.Name = "pnlMenuHighlightSettings"
            Me.pnlMenuHighlightSettings.Location = New System.Drawing.Point(8, 542)
            Me.pnlMenuHighlightSettings.Size = New System.Drawing.Size(320, 96)
            Me.pnlMenuHighlightSettings.TabIndex = 9
            Me.Controls.Add(Me.pnlMenuHighlightSettings)
            '
            'ttpHighlightInstructions
            '
            Me.ttpHighlightInstructions.Name = "ttpHighlightInstructions"
            Me.ttpHighlightInstructions.Location = New System.Drawing.Point(8, 644)
            Me.ttpHighlightInstructions.Size = New System.Drawing.Size(16, 16)
            Me.ttpHighlightInstructions.TabIndex = 10
            Me.Controls.Add(Me.ttpHighlightInstructions)
            '
            'lblHighlightSettings
            '
            Me.lblHighlightSettings.Name = "lblHighlightSettings"
            Me.lblHighlightSettings.Location = New System.Drawing.Point(8, 666)
            Me.lblHighlightSettings.Size = New System.Drawing.Size(320, 20)
            Me.lblHighlightSettings.TabIndex = 11
            Me.lblHighlightSettings.Text = "Highlight Settings"
            Me.Controls.Add(Me.lblHighlightSettings)
            '
            'ttpTable
            '
            Me.ttpTable.Name = "ttpTable"
            Me.ttpTable.Location = New System.Drawing.Point(8, 692)
            Me.ttpTable.Size = New System.Drawing.Size(16, 16)
            Me.ttpTable.TabIndex = 12
            Me.Controls.Add(Me.ttpTable)
            '
            'cmbMenuHighlightSetting
            '
            Me.cmbMenuHighlightSetting.Name = "cmbMenuHighlightSetting"
            Me.cmbMenuHighlightSetting.Location = New System.Drawing.Point(8, 714)
            Me.cmbMenuHighlightSetting.Size = New System.Drawing.Size(320, 20)
            Me.cmbMenuHighlightSetting.TabIndex = 13
            Me.Controls.Add(Me.cmbMenuHighlightSetting)
            '
            'TableControlSettings
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 640)
            Me.Name = "TableControlSettings"
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
