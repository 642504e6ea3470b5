Namespace DesignerUI
Partial Friend Class OnlineHelpPanel
    Inherits CodeEditorStep

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PictureBoxPanelField As System.Windows.Forms.Panel
    Friend WithEvents PictureBoxField As System.Windows.Forms.PictureBox
    Friend WithEvents HyperLinkPanelField As System.Windows.Forms.Panel
    Friend WithEvents ViewOnlineLinkField As System.Windows.Forms.LinkLabel


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PictureBoxPanelField = New System.Windows.Forms.Panel()
        Me.PictureBoxField = New System.Windows.Forms.PictureBox()
        Me.HyperLinkPanelField = New System.Windows.Forms.Panel()
        Me.ViewOnlineLinkField = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'PictureBoxPanelField
        '
        Me.PictureBoxPanelField.Name = "PictureBoxPanelField"
        Me.PictureBoxPanelField.Location = New System.Drawing.Point(8, 8)
        Me.PictureBoxPanelField.Size = New System.Drawing.Size(320, 96)
        Me.PictureBoxPanelField.TabIndex = 0
        Me.Controls.Add(Me.PictureBoxPanelField)
        '
        'PictureBoxField
        '
        Me.PictureBoxField.Name = "PictureBoxField"
        Me.PictureBoxField.Location = New System.Drawing.Point(8, 110)
        Me.PictureBoxField.Size = New System.Drawing.Size(16, 16)
        Me.PictureBoxField.TabIndex = 1
        Me.Controls.Add(Me.PictureBoxField)
        '
        'HyperLinkPanelField
        '
        Me.HyperLinkPanelField.Name = "HyperLinkPanelField"
        Me.HyperLinkPanelField.Location = New System.Drawing.Point(8, 132)
        Me.HyperLinkPanelField.Size = New System.Drawing.Size(320, 96)
        Me.HyperLinkPanelField.TabIndex = 2
        Me.Controls.Add(Me.HyperLinkPanelField)
        '
        'ViewOnlineLinkField
        '
        Me.ViewOnlineLinkField.Name = "ViewOnlineLinkField"
        Me.ViewOnlineLinkField.Location = New System.Drawing.Point(8, 234)
        Me.ViewOnlineLinkField.Size = New System.Drawing.Size(320, 20)
        Me.ViewOnlineLinkField.TabIndex = 3
        Me.ViewOnlineLinkField.Text = "View more code customization examples online"
        Me.Controls.Add(Me.ViewOnlineLinkField)
        '
        'OnlineHelpPanel
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 268)
        Me.Name = "OnlineHelpPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
