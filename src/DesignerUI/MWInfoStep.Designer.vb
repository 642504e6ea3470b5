Namespace DesignerUI
Partial Public Class MWInfoStep
    Inherits TSWizards.BaseStep

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblDescription2 As System.Windows.Forms.Label
    Friend WithEvents lblDescription3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents imgWarning1 As System.Windows.Forms.PictureBox
    Friend WithEvents imgWarning2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblHelpLink As System.Windows.Forms.LinkLabel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MWInfoStep))
        Me.errProvider = New System.Windows.Forms.ErrorProvider
        Me.lblDescription2 = New System.Windows.Forms.Label
        Me.lblDescription3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.imgWarning1 = New System.Windows.Forms.PictureBox
        Me.imgWarning2 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lblHelpLink = New System.Windows.Forms.LinkLabel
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
        Me.lblStepDescription.Text = "Your application requires migration to this version of GalvaVik Designer."
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        Me.errProvider.Icon = CType(resources.GetObject("errProvider.Icon"), System.Drawing.Icon)
        '
        'lblDescription2
        '
        Me.lblDescription2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription2.Location = New System.Drawing.Point(32, 72)
        Me.lblDescription2.Name = "lblDescription2"
        Me.lblDescription2.Size = New System.Drawing.Size(432, 56)
        Me.lblDescription2.TabIndex = 2
        Me.lblDescription2.Text = "Once your application has been migrated, you will no longer be able to open it wi" & _
            "th older versions of GalvaVik Designer.  You will not be able to ""undo"" the m" & _
            "igration after each individual step is completed.  However, you will be able to " & _
            "review previously completed steps."
        '
        'lblDescription3
        '
        Me.lblDescription3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription3.Location = New System.Drawing.Point(32, 24)
        Me.lblDescription3.Name = "lblDescription3"
        Me.lblDescription3.Size = New System.Drawing.Size(432, 24)
        Me.lblDescription3.TabIndex = 3
        Me.lblDescription3.Text = "Before proceeding, please review"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(456, 32)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Press Next to start."
        '
        'imgWarning1
        '
        Me.imgWarning1.Image = CType(resources.GetObject("imgWarning1.Image"), System.Drawing.Image)
        Me.imgWarning1.Location = New System.Drawing.Point(8, 22)
        Me.imgWarning1.Name = "imgWarning1"
        Me.imgWarning1.Size = New System.Drawing.Size(16, 16)
        Me.imgWarning1.TabIndex = 13
        Me.imgWarning1.TabStop = False
        '
        'imgWarning2
        '
        Me.imgWarning2.Image = CType(resources.GetObject("imgWarning2.Image"), System.Drawing.Image)
        Me.imgWarning2.Location = New System.Drawing.Point(8, 46)
        Me.imgWarning2.Name = "imgWarning2"
        Me.imgWarning2.Size = New System.Drawing.Size(16, 16)
        Me.imgWarning2.TabIndex = 14
        Me.imgWarning2.TabStop = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(32, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(432, 24)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Close all programs accessing your application's files or folders."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(8, 70)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'lblHelpLink
        '
        Me.lblHelpLink.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lblHelpLink.Location = New System.Drawing.Point(194, 24)
        Me.lblHelpLink.Name = "lblHelpLink"
        Me.lblHelpLink.Size = New System.Drawing.Size(136, 16)
        Me.lblHelpLink.TabIndex = 17
        Me.lblHelpLink.TabStop = True
        Me.lblHelpLink.Text = "Application Migration."
        Me.lblHelpLink.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'MWInfoStep
        '
        Me.Controls.Add(Me.lblHelpLink)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.imgWarning2)
        Me.Controls.Add(Me.imgWarning1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblDescription3)
        Me.Controls.Add(Me.lblDescription2)
        Me.Name = "MWInfoStep"
        Me.NextStep = "Step2"
        Me.StepDescription = "Your application requires migration to this version of GalvaVik Designer."
        Me.StepTitle = "User"
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.lblDescription2, 0)
        Me.Controls.SetChildIndex(Me.lblDescription3, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.imgWarning1, 0)
        Me.Controls.SetChildIndex(Me.imgWarning2, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.PictureBox1, 0)
        Me.Controls.SetChildIndex(Me.lblHelpLink, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
