Namespace DesignerUI
Partial Friend Class PageGeneralPropertiesPanel
    Inherits System.Windows.Forms.UserControl

    'Component overrides dispose to clean up the component list. 
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer 
    Friend components As System.ComponentModel.IContainer

    Friend WithEvents _shortcutToWebPage As PageToolbarControl
    Friend WithEvents _generalAreaPanel As Panel


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me._generalAreaPanel = New Panel()
        Me.SuspendLayout()
        '
        '_generalAreaPanel
        '
        Me._generalAreaPanel.Name = "_generalAreaPanel"
        Me._generalAreaPanel.Location = New System.Drawing.Point(8, 8)
        Me._generalAreaPanel.Size = New System.Drawing.Size(320, 96)
        Me._generalAreaPanel.TabIndex = 0
        Me.Controls.Add(Me._generalAreaPanel)
        '
        'PageGeneralPropertiesPanel
        '
        Me._shortcutToWebPage = New PageToolbarControl()
        Me._shortcutToWebPage.Name = "_shortcutToWebPage"
        Me._shortcutToWebPage.Location = New System.Drawing.Point(8, 110)
        Me._shortcutToWebPage.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me._shortcutToWebPage)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "PageGeneralPropertiesPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
