Namespace DesignerUI.FieldEditor
Partial Friend Class WhereClauseEditor
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents WhereClauseTextLabel As System.Windows.Forms.Label
    Friend WithEvents DeleteButtonControl As System.Windows.Forms.Button
    Friend WithEvents EditButtonControl As System.Windows.Forms.Button

    Friend WithEvents LeftPanelControl As System.Windows.Forms.Panel
    Friend WithEvents RightPanelControl As System.Windows.Forms.Panel

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.WhereClauseTextLabel = New System.Windows.Forms.Label()
        Me.DeleteButtonControl = New System.Windows.Forms.Button()
        Me.EditButtonControl = New System.Windows.Forms.Button()
        Me.LeftPanelControl = New System.Windows.Forms.Panel()
        Me.RightPanelControl = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'WhereClauseTextLabel
        '
        Me.WhereClauseTextLabel.Name = "WhereClauseTextLabel"
        Me.WhereClauseTextLabel.Location = New System.Drawing.Point(8, 8)
        Me.WhereClauseTextLabel.Size = New System.Drawing.Size(320, 20)
        Me.WhereClauseTextLabel.TabIndex = 0
        Me.WhereClauseTextLabel.Text = "Where Clause Text"
        Me.Controls.Add(Me.WhereClauseTextLabel)
        '
        'DeleteButtonControl
        '
        Me.DeleteButtonControl.Name = "DeleteButtonControl"
        Me.DeleteButtonControl.Location = New System.Drawing.Point(8, 34)
        Me.DeleteButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.DeleteButtonControl.TabIndex = 1
        Me.DeleteButtonControl.Text = "Delete Button"
        Me.Controls.Add(Me.DeleteButtonControl)
        '
        'EditButtonControl
        '
        Me.EditButtonControl.Name = "EditButtonControl"
        Me.EditButtonControl.Location = New System.Drawing.Point(8, 64)
        Me.EditButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.EditButtonControl.TabIndex = 2
        Me.EditButtonControl.Text = "Edit Button"
        Me.Controls.Add(Me.EditButtonControl)
        '
        'LeftPanelControl
        '
        Me.LeftPanelControl.Name = "LeftPanelControl"
        Me.LeftPanelControl.Location = New System.Drawing.Point(8, 94)
        Me.LeftPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.LeftPanelControl.TabIndex = 3
        Me.Controls.Add(Me.LeftPanelControl)
        '
        'RightPanelControl
        '
        Me.RightPanelControl.Name = "RightPanelControl"
        Me.RightPanelControl.Location = New System.Drawing.Point(8, 196)
        Me.RightPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.RightPanelControl.TabIndex = 4
        Me.Controls.Add(Me.RightPanelControl)
        '
        'WhereClauseEditor
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 306)
        Me.Name = "WhereClauseEditor"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
