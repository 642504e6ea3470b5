Namespace DesignerUI
Partial Class PagesSecurityStep
    Inherits TSWizards.BaseStep

    'Overrides dispose so that designer dispose the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlMainBody = New System.Windows.Forms.Panel
        Me.pnlPages = New System.Windows.Forms.Panel
        Me.cbxShowFolders = New System.Windows.Forms.CheckBox
        Me.dgPages = New GalvaVik.DesignerUI.DataGrid.FormattableDataGrid
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        Me.lblSelectPages = New System.Windows.Forms.Label
        Me.pnlSecurity = New System.Windows.Forms.Panel
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btnSet = New System.Windows.Forms.Button
        Me.btnReset = New System.Windows.Forms.Button
        Me.lblPermissions = New System.Windows.Forms.Label
        Me.pnlStepDescription.SuspendLayout()
        Me.pnlMainBody.SuspendLayout()
        Me.pnlPages.SuspendLayout()
        CType(Me.dgPages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSecurity.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Text = "[Optional] Set page security."
        '
        'pnlMainBody
        '
        Me.pnlMainBody.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlMainBody.Controls.Add(Me.pnlPages)
        Me.pnlMainBody.Controls.Add(Me.pnlSecurity)
        Me.pnlMainBody.Location = New System.Drawing.Point(0, 24)
        Me.pnlMainBody.Name = "pnlMainBody"
        Me.pnlMainBody.Size = New System.Drawing.Size(684, 296)
        Me.pnlMainBody.TabIndex = 0
        '
        'pnlPages
        '
        Me.pnlPages.Controls.Add(Me.cbxShowFolders)
        Me.pnlPages.Controls.Add(Me.dgPages)
        Me.pnlPages.Controls.Add(Me.chkSelectAll)
        Me.pnlPages.Controls.Add(Me.lblSelectPages)
        Me.pnlPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPages.Location = New System.Drawing.Point(0, 0)
        Me.pnlPages.Name = "pnlPages"
        Me.pnlPages.Size = New System.Drawing.Size(436, 296)
        Me.pnlPages.TabIndex = 0
        '
        'cbxShowFolders
        '
        Me.cbxShowFolders.Location = New System.Drawing.Point(136, 0)
        Me.cbxShowFolders.Name = "cbxShowFolders"
        Me.cbxShowFolders.Size = New System.Drawing.Size(104, 16)
        Me.cbxShowFolders.TabIndex = 2
        Me.cbxShowFolders.Text = "Show fol&ders"
        '
        'dgPages
        '
        Me.dgPages.AllowSorting = False
        Me.dgPages.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgPages.CaptionVisible = False
        Me.dgPages.DataMember = ""
        Me.dgPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgPages.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgPages.Location = New System.Drawing.Point(0, 16)
        Me.dgPages.Name = "dgPages"
        Me.dgPages.ParentRowsVisible = False
        Me.dgPages.Size = New System.Drawing.Size(436, 280)
        Me.dgPages.TabIndex = 3
        '
        'chkSelectAll
        '
        Me.chkSelectAll.Location = New System.Drawing.Point(8, 0)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(115, 17)
        Me.chkSelectAll.TabIndex = 1
        Me.chkSelectAll.Text = "  Select all &pages"
        '
        'lblSelectPages
        '
        Me.lblSelectPages.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSelectPages.Location = New System.Drawing.Point(0, 0)
        Me.lblSelectPages.Name = "lblSelectPages"
        Me.lblSelectPages.Size = New System.Drawing.Size(436, 16)
        Me.lblSelectPages.TabIndex = 5
        '
        'pnlSecurity
        '
        Me.pnlSecurity.Controls.Add(Me.pnlButtons)
        Me.pnlSecurity.Controls.Add(Me.lblPermissions)
        Me.pnlSecurity.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSecurity.Location = New System.Drawing.Point(436, 0)
        Me.pnlSecurity.Name = "pnlSecurity"
        Me.pnlSecurity.Size = New System.Drawing.Size(248, 296)
        Me.pnlSecurity.TabIndex = 4
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnSet)
        Me.pnlButtons.Controls.Add(Me.btnReset)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 264)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(248, 32)
        Me.pnlButtons.TabIndex = 6
        '
        'btnSet
        '
        Me.btnSet.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSet.Location = New System.Drawing.Point(16, 7)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.TabIndex = 7
        Me.btnSet.Text = "&Set"
        '
        'btnReset
        '
        Me.btnReset.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReset.Location = New System.Drawing.Point(96, 7)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.TabIndex = 8
        Me.btnReset.Text = "&Reset"
        '
        'lblPermissions
        '
        Me.lblPermissions.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblPermissions.Location = New System.Drawing.Point(0, 0)
        Me.lblPermissions.Name = "lblPermissions"
        Me.lblPermissions.Size = New System.Drawing.Size(248, 16)
        Me.lblPermissions.TabIndex = 8
        Me.lblPermissions.Text = "Grant access to:"
        '
        'PagesSecurityStep
        '
        Me.Controls.Add(Me.pnlMainBody)
        Me.Name = "PagesSecurityStep"
        Me.NextStep = "Step4"
        Me.PreviousStep = "Step2"
        Me.Size = New System.Drawing.Size(688, 320)
        Me.StepDescription = "[Optional] Set page security."
        Me.Controls.SetChildIndex(Me.pnlMainBody, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.pnlMainBody.ResumeLayout(False)
        Me.pnlPages.ResumeLayout(False)
        CType(Me.dgPages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSecurity.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
