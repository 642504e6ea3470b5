Option Explicit On 

Namespace DesignerUI

Partial Friend Class PageTemplateItem
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    Private _components As System.ComponentModel.IContainer

    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents lblTemplateName As System.Windows.Forms.Label
    Friend WithEvents pbxThumbnail As System.Windows.Forms.PictureBox
    Friend WithEvents pbxLarge As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblUnderPicture As System.Windows.Forms.Label

#End Region


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.lblTemplateName = New System.Windows.Forms.Label()
        Me.pbxThumbnail = New System.Windows.Forms.PictureBox()
        Me.pbxLarge = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.lblUnderPicture = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'pnlContent
        '
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Location = New System.Drawing.Point(8, 8)
        Me.pnlContent.Size = New System.Drawing.Size(320, 96)
        Me.pnlContent.TabIndex = 0
        Me.Controls.Add(Me.pnlContent)
        '
        'lblTemplateName
        '
        Me.lblTemplateName.Name = "lblTemplateName"
        Me.lblTemplateName.Location = New System.Drawing.Point(8, 110)
        Me.lblTemplateName.Size = New System.Drawing.Size(320, 20)
        Me.lblTemplateName.TabIndex = 1
        Me.lblTemplateName.Text = "Template Name"
        Me.Controls.Add(Me.lblTemplateName)
        '
        'pbxThumbnail
        '
        Me.pbxThumbnail.Name = "pbxThumbnail"
        Me.pbxThumbnail.Location = New System.Drawing.Point(8, 136)
        Me.pbxThumbnail.Size = New System.Drawing.Size(16, 16)
        Me.pbxThumbnail.TabIndex = 2
        Me.Controls.Add(Me.pbxThumbnail)
        '
        'pbxLarge
        '
        Me.pbxLarge.Name = "pbxLarge"
        Me.pbxLarge.Location = New System.Drawing.Point(8, 158)
        Me.pbxLarge.Size = New System.Drawing.Size(16, 16)
        Me.pbxLarge.TabIndex = 3
        Me.Controls.Add(Me.pbxLarge)
        '
        'lblUnderPicture
        '
        Me.lblUnderPicture.Name = "lblUnderPicture"
        Me.lblUnderPicture.Location = New System.Drawing.Point(8, 180)
        Me.lblUnderPicture.Size = New System.Drawing.Size(320, 20)
        Me.lblUnderPicture.TabIndex = 4
        Me.lblUnderPicture.Text = "Under"
        Me.Controls.Add(Me.lblUnderPicture)
        '
        'PageTemplateItem
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 214)
        Me.Name = "PageTemplateItem"
        Me.ResumeLayout(False)
    End Sub
End Class

End Namespace
