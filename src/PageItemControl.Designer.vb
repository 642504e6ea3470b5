Partial Friend Class PageItemControl
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents lblThemeName As System.Windows.Forms.Label
    Friend WithEvents pbxThemeImage As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTheme As System.Windows.Forms.Panel

    Friend WithEvents imgFreeEdition As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents imgProEdition As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents imgEnterpriseEdition As GalvaVik.DesignerUI.InfoIconControl

    Friend WithEvents pnlImages As System.Windows.Forms.Panel
    Friend WithEvents lblFiller As System.Windows.Forms.Label


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.lblThemeName = New System.Windows.Forms.Label()
        Me.pbxThemeImage = New System.Windows.Forms.PictureBox()
        Me.pnlTheme = New System.Windows.Forms.Panel()
        Me.imgFreeEdition = New GalvaVik.DesignerUI.InfoIconControl()
        Me.imgProEdition = New GalvaVik.DesignerUI.InfoIconControl()
        Me.imgEnterpriseEdition = New GalvaVik.DesignerUI.InfoIconControl()
        Me.pnlImages = New System.Windows.Forms.Panel()
        Me.lblFiller = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblThemeName
        '
        Me.lblThemeName.Name = "lblThemeName"
        Me.lblThemeName.Location = New System.Drawing.Point(8, 8)
        Me.lblThemeName.Size = New System.Drawing.Size(320, 20)
        Me.lblThemeName.TabIndex = 0
        Me.lblThemeName.Text = "Theme Name"
        Me.Controls.Add(Me.lblThemeName)
        '
        'pbxThemeImage
        '
        Me.pbxThemeImage.Name = "pbxThemeImage"
        Me.pbxThemeImage.Location = New System.Drawing.Point(8, 34)
        Me.pbxThemeImage.Size = New System.Drawing.Size(16, 16)
        Me.pbxThemeImage.TabIndex = 1
        Me.Controls.Add(Me.pbxThemeImage)
        '
        'pnlTheme
        '
        Me.pnlTheme.Name = "pnlTheme"
        Me.pnlTheme.Location = New System.Drawing.Point(8, 56)
        Me.pnlTheme.Size = New System.Drawing.Size(320, 96)
        Me.pnlTheme.TabIndex = 2
        Me.Controls.Add(Me.pnlTheme)
        '
        'imgFreeEdition
        '
        Me.imgFreeEdition.Name = "imgFreeEdition"
        Me.imgFreeEdition.Location = New System.Drawing.Point(8, 158)
        Me.imgFreeEdition.Size = New System.Drawing.Size(16, 16)
        Me.imgFreeEdition.TabIndex = 3
        Me.Controls.Add(Me.imgFreeEdition)
        '
        'imgProEdition
        '
        Me.imgProEdition.Name = "imgProEdition"
        Me.imgProEdition.Location = New System.Drawing.Point(8, 180)
        Me.imgProEdition.Size = New System.Drawing.Size(16, 16)
        Me.imgProEdition.TabIndex = 4
        Me.Controls.Add(Me.imgProEdition)
        '
        'imgEnterpriseEdition
        '
        Me.imgEnterpriseEdition.Name = "imgEnterpriseEdition"
        Me.imgEnterpriseEdition.Location = New System.Drawing.Point(8, 202)
        Me.imgEnterpriseEdition.Size = New System.Drawing.Size(16, 16)
        Me.imgEnterpriseEdition.TabIndex = 5
        Me.Controls.Add(Me.imgEnterpriseEdition)
        '
        'pnlImages
        '
        Me.pnlImages.Name = "pnlImages"
        Me.pnlImages.Location = New System.Drawing.Point(8, 224)
        Me.pnlImages.Size = New System.Drawing.Size(320, 96)
        Me.pnlImages.TabIndex = 6
        Me.Controls.Add(Me.pnlImages)
        '
        'lblFiller
        '
        Me.lblFiller.Name = "lblFiller"
        Me.lblFiller.Location = New System.Drawing.Point(8, 326)
        Me.lblFiller.Size = New System.Drawing.Size(320, 20)
        Me.lblFiller.TabIndex = 7
        Me.lblFiller.Text = "Filler"
        Me.Controls.Add(Me.lblFiller)
        '
        'PageItemControl
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 360)
        Me.Name = "PageItemControl"
        Me.ResumeLayout(False)
    End Sub
End Class
