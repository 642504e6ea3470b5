Namespace DesignerUI
Partial Class PageToolbarControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso ComponentsHost IsNot Nothing Then
            ComponentsHost.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend ComponentsHost As System.ComponentModel.IContainer

    Friend WithEvents clickedButton As System.Windows.Forms.Button
    Friend WithEvents MainPanelControl As System.Windows.Forms.Panel
    Friend WithEvents ToolTipProviderControl As System.Windows.Forms.ToolTip
    Friend WithEvents TutorialButtonControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents DocumentationButtonControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents CcwButtonControl As Genghis.Windows.Forms.ThemedButton
    Friend WithEvents TabImageListControl As System.Windows.Forms.ImageList
    Friend WithEvents LockImageControl As System.Windows.Forms.PictureBox

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentsHost = New System.ComponentModel.Container()
        Me.clickedButton = New System.Windows.Forms.Button()
        Me.MainPanelControl = New System.Windows.Forms.Panel()
        Me.ToolTipProviderControl = New System.Windows.Forms.ToolTip(Me.ComponentsHost)
        Me.TabImageListControl = New System.Windows.Forms.ImageList(Me.ComponentsHost)
        Me.LockImageControl = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        '
        'clickedButton
        '
        Me.clickedButton.Name = "clickedButton"
        Me.clickedButton.Location = New System.Drawing.Point(8, 8)
        Me.clickedButton.Size = New System.Drawing.Size(90, 24)
        Me.clickedButton.TabIndex = 0
        Me.clickedButton.Text = "Clicked"
        Me.Controls.Add(Me.clickedButton)
        '
        'MainPanelControl
        '
        Me.MainPanelControl.Name = "MainPanelControl"
        Me.MainPanelControl.Location = New System.Drawing.Point(8, 38)
        Me.MainPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.MainPanelControl.TabIndex = 1
        Me.Controls.Add(Me.MainPanelControl)
        '
        'LockImageControl
        '
        Me.LockImageControl.Name = "LockImageControl"
        Me.LockImageControl.Location = New System.Drawing.Point(8, 140)
        Me.LockImageControl.Size = New System.Drawing.Size(16, 16)
        Me.LockImageControl.TabIndex = 2
        Me.Controls.Add(Me.LockImageControl)
        '
        'PageToolbarControl
        '
        Me.TutorialButtonControl = New Genghis.Windows.Forms.ThemedButton()
        Me.TutorialButtonControl.Name = "TutorialButtonControl"
        Me.TutorialButtonControl.Location = New System.Drawing.Point(8, 162)
        Me.TutorialButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.TutorialButtonControl.Text = "Tutorial Button"
        Me.Controls.Add(Me.TutorialButtonControl)
        Me.DocumentationButtonControl = New Genghis.Windows.Forms.ThemedButton()
        Me.DocumentationButtonControl.Name = "DocumentationButtonControl"
        Me.DocumentationButtonControl.Location = New System.Drawing.Point(8, 192)
        Me.DocumentationButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.DocumentationButtonControl.Text = "Documentation Button"
        Me.Controls.Add(Me.DocumentationButtonControl)
        Me.CcwButtonControl = New Genghis.Windows.Forms.ThemedButton()
        Me.CcwButtonControl.Name = "CcwButtonControl"
        Me.CcwButtonControl.Location = New System.Drawing.Point(8, 222)
        Me.CcwButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.CcwButtonControl.Text = "Ccw Button"
        Me.Controls.Add(Me.CcwButtonControl)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 170)
        Me.Name = "PageToolbarControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
