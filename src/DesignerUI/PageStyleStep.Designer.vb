Namespace DesignerUI
Partial Class PageStyleStep
    Inherits BaseAppWizardStep

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlThemes As System.Windows.Forms.Panel
    Friend WithEvents lblStepDescription1 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PageStyleStep))
        Me.pnlThemes = New System.Windows.Forms.Panel
        Me.lblStepDescription1 = New System.Windows.Forms.Label
        Me.pnlThemes.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Location = New System.Drawing.Point(40, 0)
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Text = "      Select the page style for your automatically created web pages. (Ctrl+Letter t" & _
            "o search by name)"
        Me.lblStepDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlThemes
        '
        Me.pnlThemes.AutoScroll = True
        Me.pnlThemes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlThemes.Location = New System.Drawing.Point(0, 16)
        Me.pnlThemes.Name = "pnlThemes"
        Me.pnlThemes.Size = New System.Drawing.Size(656, 456)
        Me.pnlThemes.TabIndex = 1
        '
        'lblStepDescription1
        '
        Me.lblStepDescription1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStepDescription1.Image = CType(resources.GetObject("lblStepDescription1.Image"), System.Drawing.Image)
        Me.lblStepDescription1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStepDescription1.Location = New System.Drawing.Point(0, 0)
        Me.lblStepDescription1.Name = "lblStepDescription1"
        Me.lblStepDescription1.Size = New System.Drawing.Size(656, 16)
        Me.lblStepDescription1.TabIndex = 0
        Me.lblStepDescription1.Text = "      Select the page style for your automatically created web pages. (Ctrl+Letter t" & _
            "o search by name)"
        Me.lblStepDescription1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PageStyleStep
        '
        Me.Controls.Add(Me.pnlThemes)
        Me.Controls.Add(Me.lblStepDescription1)
        Me.Name = "PageStyleStep"
        Me.Size = New System.Drawing.Size(656, 472)
        Me.StepDescription = "Select the page style for your automatically created web pages. (Ctrl+Letter to s" & _
            "earch by name)"
        Me.StepTitle = "Page Style"
        Me.Controls.SetChildIndex(Me.lblStepDescription1, 0)
        Me.Controls.SetChildIndex(Me.pnlThemes, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.pnlThemes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
