Namespace DesignerUI
    Partial Friend Class ButtonTypeSettings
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
        Friend WithEvents ButtonStylesPanel1 As ImageUrlPropertyEditor
        Friend WithEvents LayoutPanel1 As LayoutFileSelectionPage

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.lblType = New System.Windows.Forms.Label()
            Me.cmbType = New System.Windows.Forms.ComboBox()
            Me.pnlUseContent = New System.Windows.Forms.Panel()
            Me.ButtonStylesPanel1 = New ImageUrlPropertyEditor()
            Me.LayoutPanel1 = New LayoutFileSelectionPage()
            Me.SuspendLayout()
            '
            'lblType
            '
            Me.lblType.Name = "lblType"
            Me.lblType.Location = New System.Drawing.Point(8, 8)
            Me.lblType.Size = New System.Drawing.Size(320, 20)
            Me.lblType.TabIndex = 0
            Me.Controls.Add(Me.lblType)
            '
            'cmbType
            '
            Me.cmbType.Name = "cmbType"
            Me.cmbType.Location = New System.Drawing.Point(8, 34)
            Me.cmbType.Size = New System.Drawing.Size(320, 21)
            Me.cmbType.TabIndex = 1
            Me.Controls.Add(Me.cmbType)
            '
            'pnlUseContent
            '
            Me.pnlUseContent.Name = "pnlUseContent"
            Me.pnlUseContent.Location = New System.Drawing.Point(8, 61)
            Me.pnlUseContent.Size = New System.Drawing.Size(320, 96)
            Me.pnlUseContent.TabIndex = 2
            Me.Controls.Add(Me.pnlUseContent)
            '
            'ButtonStylesPanel1
            '
            Me.ButtonStylesPanel1.Name = "ButtonStylesPanel1"
            Me.ButtonStylesPanel1.Location = New System.Drawing.Point(8, 163)
            Me.ButtonStylesPanel1.Size = New System.Drawing.Size(320, 96)
            Me.ButtonStylesPanel1.TabIndex = 3
            Me.Controls.Add(Me.ButtonStylesPanel1)
            '
            'LayoutPanel1
            '
            Me.LayoutPanel1.Name = "LayoutPanel1"
            Me.LayoutPanel1.Location = New System.Drawing.Point(8, 265)
            Me.LayoutPanel1.Size = New System.Drawing.Size(320, 96)
            Me.LayoutPanel1.TabIndex = 4
            Me.Controls.Add(Me.LayoutPanel1)
            '
            'ButtonTypeSettings
            '
            Me.Name = "ButtonTypeSettings"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
