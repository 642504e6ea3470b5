Namespace DesignerUI
Partial Class SeeAlsoControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents SeeAlsoTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents MovingAppsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents NoSeeAppLink As System.Windows.Forms.LinkLabel
    Friend WithEvents AdvancedPageLayoutLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ViewSourceCodeLink As System.Windows.Forms.LinkLabel
    Friend WithEvents GenDocLinkField As System.Windows.Forms.LinkLabel
    Friend WithEvents AddSecurityLinkField As System.Windows.Forms.LinkLabel
    Friend Components As System.ComponentModel.IContainer
    Friend WithEvents UserCollapsiblePanelField As System.Windows.Forms.Panel

    '  The Components object will get everything that is required to be
    ' disposed/finalized and clean them up.  I.e. it contains a list of
    ' things to dispose.  It is only instantiated if we actually add
    ' anything to it.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.Components Is Nothing Then
                Me.Components.Dispose()
            End If
        End If
        'This call is required by the Windows Form Designer.
        MyBase.Dispose(disposing)

    End Sub


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.SeeAlsoTextBoxField = New System.Windows.Forms.TextBox()
        Me.MovingAppsLink = New System.Windows.Forms.LinkLabel()
        Me.NoSeeAppLink = New System.Windows.Forms.LinkLabel()
        Me.AdvancedPageLayoutLink = New System.Windows.Forms.LinkLabel()
        Me.ViewSourceCodeLink = New System.Windows.Forms.LinkLabel()
        Me.GenDocLinkField = New System.Windows.Forms.LinkLabel()
        Me.AddSecurityLinkField = New System.Windows.Forms.LinkLabel()
        Me.UserCollapsiblePanelField = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'SeeAlsoTextBoxField
        '
        Me.SeeAlsoTextBoxField.Name = "SeeAlsoTextBoxField"
        Me.SeeAlsoTextBoxField.Location = New System.Drawing.Point(8, 8)
        Me.SeeAlsoTextBoxField.Size = New System.Drawing.Size(240, 20)
        Me.SeeAlsoTextBoxField.TabIndex = 0
        Me.SeeAlsoTextBoxField.ReadOnly = True
        Me.SeeAlsoTextBoxField.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.SeeAlsoTextBoxField.Text = "Related topics:"
        Me.Controls.Add(Me.SeeAlsoTextBoxField)
        '
        'MovingAppsLink
        '
        Me.MovingAppsLink.Name = "MovingAppsLink"
        Me.MovingAppsLink.Location = New System.Drawing.Point(8, 34)
        Me.MovingAppsLink.Size = New System.Drawing.Size(240, 20)
        Me.MovingAppsLink.TabIndex = 1
        Me.MovingAppsLink.Text = "Moving an application"
        Me.Controls.Add(Me.MovingAppsLink)
        '
        'NoSeeAppLink
        '
        Me.NoSeeAppLink.Name = "NoSeeAppLink"
        Me.NoSeeAppLink.Location = New System.Drawing.Point(8, 60)
        Me.NoSeeAppLink.Size = New System.Drawing.Size(240, 20)
        Me.NoSeeAppLink.TabIndex = 2
        Me.NoSeeAppLink.Text = "Why can't I see my application?"
        Me.Controls.Add(Me.NoSeeAppLink)
        '
        'AdvancedPageLayoutLink
        '
        Me.AdvancedPageLayoutLink.Name = "AdvancedPageLayoutLink"
        Me.AdvancedPageLayoutLink.Location = New System.Drawing.Point(8, 86)
        Me.AdvancedPageLayoutLink.Size = New System.Drawing.Size(240, 20)
        Me.AdvancedPageLayoutLink.TabIndex = 3
        Me.AdvancedPageLayoutLink.Text = "Advanced page layout"
        Me.Controls.Add(Me.AdvancedPageLayoutLink)
        '
        'ViewSourceCodeLink
        '
        Me.ViewSourceCodeLink.Name = "ViewSourceCodeLink"
        Me.ViewSourceCodeLink.Location = New System.Drawing.Point(8, 112)
        Me.ViewSourceCodeLink.Size = New System.Drawing.Size(240, 20)
        Me.ViewSourceCodeLink.TabIndex = 4
        Me.ViewSourceCodeLink.Text = "Viewing the generated source code"
        Me.Controls.Add(Me.ViewSourceCodeLink)
        '
        'GenDocLinkField
        '
        Me.GenDocLinkField.Name = "GenDocLinkField"
        Me.GenDocLinkField.Location = New System.Drawing.Point(8, 138)
        Me.GenDocLinkField.Size = New System.Drawing.Size(240, 20)
        Me.GenDocLinkField.TabIndex = 5
        Me.GenDocLinkField.Text = "Generating code documentation"
        Me.Controls.Add(Me.GenDocLinkField)
        '
        'AddSecurityLinkField
        '
        Me.AddSecurityLinkField.Name = "AddSecurityLinkField"
        Me.AddSecurityLinkField.Location = New System.Drawing.Point(8, 164)
        Me.AddSecurityLinkField.Size = New System.Drawing.Size(240, 20)
        Me.AddSecurityLinkField.TabIndex = 6
        Me.AddSecurityLinkField.Text = "Adding security to an application"
        Me.Controls.Add(Me.AddSecurityLinkField)
        '
        'UserCollapsiblePanelField
        '
        Me.UserCollapsiblePanelField.Name = "UserCollapsiblePanelField"
        Me.UserCollapsiblePanelField.Location = New System.Drawing.Point(8, 190)
        Me.UserCollapsiblePanelField.Size = New System.Drawing.Size(240, 96)
        Me.UserCollapsiblePanelField.TabIndex = 7
        Me.Controls.Add(Me.UserCollapsiblePanelField)
        '
        'SeeAlsoControl
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(256, 300)
        Me.Name = "SeeAlsoControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
