Namespace DesignerUI
Partial Class ThumbnailPanelForm
    Inherits PanelWizardStep

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelTypeCaption As System.Windows.Forms.Label
    Friend WithEvents PanelTypeValue As System.Windows.Forms.Label
    Friend WithEvents ThumbnailCaption As System.Windows.Forms.Label
    Friend ThumbnailHost As System.Windows.Forms.Panel
    Friend WithEvents ThumbnailImage As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PanelTypeCaption = New System.Windows.Forms.Label()
        Me.PanelTypeValue = New System.Windows.Forms.Label()
        Me.ThumbnailCaption = New System.Windows.Forms.Label()
        Me.ThumbnailHost = New System.Windows.Forms.Panel()
        Me.ThumbnailImage = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'PanelTypeCaption
        '
        Me.PanelTypeCaption.Name = "PanelTypeCaption"
        Me.PanelTypeCaption.Location = New System.Drawing.Point(8, 8)
        Me.PanelTypeCaption.Size = New System.Drawing.Size(320, 20)
        Me.PanelTypeCaption.TabIndex = 0
        Me.PanelTypeCaption.Text = "Panel Type Caption"
        Me.Controls.Add(Me.PanelTypeCaption)
        '
        'PanelTypeValue
        '
        Me.PanelTypeValue.Name = "PanelTypeValue"
        Me.PanelTypeValue.Location = New System.Drawing.Point(8, 34)
        Me.PanelTypeValue.Size = New System.Drawing.Size(320, 20)
        Me.PanelTypeValue.TabIndex = 1
        Me.PanelTypeValue.Text = "Panel Type Value"
        Me.Controls.Add(Me.PanelTypeValue)
        '
        'ThumbnailCaption
        '
        Me.ThumbnailCaption.Name = "ThumbnailCaption"
        Me.ThumbnailCaption.Location = New System.Drawing.Point(8, 60)
        Me.ThumbnailCaption.Size = New System.Drawing.Size(320, 20)
        Me.ThumbnailCaption.TabIndex = 2
        Me.ThumbnailCaption.Text = "Thumbnail Caption"
        Me.Controls.Add(Me.ThumbnailCaption)
        '
        'ThumbnailHost
        '
        Me.ThumbnailHost.Name = "ThumbnailHost"
        Me.ThumbnailHost.Location = New System.Drawing.Point(8, 86)
        Me.ThumbnailHost.Size = New System.Drawing.Size(320, 96)
        Me.ThumbnailHost.TabIndex = 3
        Me.Controls.Add(Me.ThumbnailHost)
        '
        'ThumbnailImage
        '
        Me.ThumbnailImage.Name = "ThumbnailImage"
        Me.ThumbnailImage.Location = New System.Drawing.Point(8, 188)
        Me.ThumbnailImage.Size = New System.Drawing.Size(16, 16)
        Me.ThumbnailImage.TabIndex = 4
        Me.Controls.Add(Me.ThumbnailImage)
        '
        'ThumbnailPanelForm
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 218)
        Me.Name = "ThumbnailPanelForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
