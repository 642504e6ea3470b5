Option Strict On
Option Explicit On

Namespace DesignerUI
Partial Class PagePreviewControl
  Inherits UserControl

  Friend _components As System.ComponentModel.IContainer
  Friend WithEvents ContentsPanelField As System.Windows.Forms.Panel
  Friend WithEvents HeaderPanelField As System.Windows.Forms.Panel
  Friend WithEvents FocusTextBoxField As System.Windows.Forms.TextBox

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.ContentsPanelField = New System.Windows.Forms.Panel()
        Me.HeaderPanelField = New System.Windows.Forms.Panel()
        Me.FocusTextBoxField = New System.Windows.Forms.TextBox()
        Me.BrowserField = New WebBrowser()
        Me.MainMenu = New MenuStrip()
        Me.SuspendLayout()
        '
        'ContentsPanelField
        '
        Me.ContentsPanelField.Name = "ContentsPanelField"
        Me.ContentsPanelField.Location = New System.Drawing.Point(8, 8)
        Me.ContentsPanelField.Size = New System.Drawing.Size(320, 96)
        Me.ContentsPanelField.TabIndex = 0
        Me.Controls.Add(Me.ContentsPanelField)
        '
        'HeaderPanelField
        '
        Me.HeaderPanelField.Name = "HeaderPanelField"
        Me.HeaderPanelField.Location = New System.Drawing.Point(8, 110)
        Me.HeaderPanelField.Size = New System.Drawing.Size(320, 96)
        Me.HeaderPanelField.TabIndex = 1
        Me.Controls.Add(Me.HeaderPanelField)
        '
        'FocusTextBoxField
        '
        Me.FocusTextBoxField.Name = "FocusTextBoxField"
        Me.FocusTextBoxField.Location = New System.Drawing.Point(8, 212)
        Me.FocusTextBoxField.Size = New System.Drawing.Size(320, 20)
        Me.FocusTextBoxField.TabIndex = 2
        Me.Controls.Add(Me.FocusTextBoxField)
        '
        'BrowserField
        '
        Me.BrowserField.Name = "BrowserField"
        Me.BrowserField.Location = New System.Drawing.Point(8, 238)
        Me.BrowserField.Size = New System.Drawing.Size(320, 96)
        Me.BrowserField.TabIndex = 3
        Me.Controls.Add(Me.BrowserField)
        '
        'MainMenu
        '
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Location = New System.Drawing.Point(8, 340)
        Me.MainMenu.Size = New System.Drawing.Size(320, 96)
        Me.MainMenu.TabIndex = 4
        Me.Controls.Add(Me.MainMenu)
        '
        'PagePreviewControl
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 450)
        Me.Name = "PagePreviewControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
