Namespace DesignerUI
    Partial Friend Class FilePropertiesControl
        Inherits System.Windows.Forms.UserControl

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents FilePropertiesPanel As System.Windows.Forms.Panel
        Friend WithEvents CreatedDateLabel As System.Windows.Forms.Label
        Friend WithEvents ModifiedDateLabel As System.Windows.Forms.Label
        Friend WithEvents CreatedDateBox As System.Windows.Forms.TextBox
        Friend WithEvents ModifiedDateBox As System.Windows.Forms.TextBox
        Friend WithEvents TypeLabel As System.Windows.Forms.Label
        Friend WithEvents FileLabel As System.Windows.Forms.Label
        Friend WithEvents TypeBox As System.Windows.Forms.TextBox
        Friend WithEvents FileBox As System.Windows.Forms.TextBox

        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.FilePropertiesPanel = New System.Windows.Forms.Panel()
            Me.CreatedDateLabel = New System.Windows.Forms.Label()
            Me.ModifiedDateLabel = New System.Windows.Forms.Label()
            Me.CreatedDateBox = New System.Windows.Forms.TextBox()
            Me.ModifiedDateBox = New System.Windows.Forms.TextBox()
            Me.TypeLabel = New System.Windows.Forms.Label()
            Me.FileLabel = New System.Windows.Forms.Label()
            Me.TypeBox = New System.Windows.Forms.TextBox()
            Me.FileBox = New System.Windows.Forms.TextBox()
            Me.SuspendLayout()
            '
            'FilePropertiesPanel
            '
            Me.FilePropertiesPanel.Name = "FilePropertiesPanel"
            Me.FilePropertiesPanel.Location = New System.Drawing.Point(8, 8)
            Me.FilePropertiesPanel.Size = New System.Drawing.Size(320, 96)
            Me.FilePropertiesPanel.TabIndex = 0
            Me.Controls.Add(Me.FilePropertiesPanel)
            '
            'CreatedDateLabel
            '
            Me.CreatedDateLabel.Name = "CreatedDateLabel"
            Me.CreatedDateLabel.Location = New System.Drawing.Point(8, 110)
            Me.CreatedDateLabel.Size = New System.Drawing.Size(320, 20)
            Me.CreatedDateLabel.TabIndex = 1
            Me.CreatedDateLabel.Text = "Created Date"
            Me.Controls.Add(Me.CreatedDateLabel)
            '
            'ModifiedDateLabel
            '
            Me.ModifiedDateLabel.Name = "ModifiedDateLabel"
            Me.ModifiedDateLabel.Location = New System.Drawing.Point(8, 136)
            Me.ModifiedDateLabel.Size = New System.Drawing.Size(320, 20)
            Me.ModifiedDateLabel.TabIndex = 2
            Me.ModifiedDateLabel.Text = "Modified Date"
            Me.Controls.Add(Me.ModifiedDateLabel)
            '
            'CreatedDateBox
            '
            Me.CreatedDateBox.Name = "CreatedDateBox"
            Me.CreatedDateBox.Location = New System.Drawing.Point(8, 162)
            Me.CreatedDateBox.Size = New System.Drawing.Size(320, 20)
            Me.CreatedDateBox.TabIndex = 3
            Me.Controls.Add(Me.CreatedDateBox)
            '
            'ModifiedDateBox
            '
            Me.ModifiedDateBox.Name = "ModifiedDateBox"
            Me.ModifiedDateBox.Location = New System.Drawing.Point(8, 188)
            Me.ModifiedDateBox.Size = New System.Drawing.Size(320, 20)
            Me.ModifiedDateBox.TabIndex = 4
            Me.Controls.Add(Me.ModifiedDateBox)
            '
            'TypeLabel
            '
            Me.TypeLabel.Name = "TypeLabel"
            Me.TypeLabel.Location = New System.Drawing.Point(8, 214)
            Me.TypeLabel.Size = New System.Drawing.Size(320, 20)
            Me.TypeLabel.TabIndex = 5
            Me.TypeLabel.Text = "Type"
            Me.Controls.Add(Me.TypeLabel)
            '
            'FileLabel
            '
            Me.FileLabel.Name = "FileLabel"
            Me.FileLabel.Location = New System.Drawing.Point(8, 240)
            Me.FileLabel.Size = New System.Drawing.Size(320, 20)
            Me.FileLabel.TabIndex = 6
            Me.FileLabel.Text = "File"
            Me.Controls.Add(Me.FileLabel)
            '
            'TypeBox
            '
            Me.TypeBox.Name = "TypeBox"
            Me.TypeBox.Location = New System.Drawing.Point(8, 266)
            Me.TypeBox.Size = New System.Drawing.Size(320, 20)
            Me.TypeBox.TabIndex = 7
            Me.Controls.Add(Me.TypeBox)
            '
            'FileBox
            '
            Me.FileBox.Name = "FileBox"
            Me.FileBox.Location = New System.Drawing.Point(8, 292)
            Me.FileBox.Size = New System.Drawing.Size(320, 20)
            Me.FileBox.TabIndex = 8
            Me.Controls.Add(Me.FileBox)
            '
            'FilePropertiesControl
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 326)
            Me.Name = "FilePropertiesControl"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
