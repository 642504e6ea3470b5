Namespace DesignerUI

Partial Class QueryStep
    Inherits GalvaVik.DesignerUI.PageBuilderBaseWizardStep

    Friend WithEvents PageBuilderQueryPanel1 As WhereClauseEditor

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(QueryStep))
        Me.PageBuilderQueryPanel1 = New WhereClauseEditor
        Me.pnlStepDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStepDescription.Location = New System.Drawing.Point(0, 0)
        Me.pnlStepDescription.Name = "pnlStepDescription"
        Me.pnlStepDescription.Size = New System.Drawing.Size(677, 18)
        '
        'lblStepDescription
        '
        Me.lblStepDescription.AutoSize = True
        Me.lblStepDescription.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblStepDescription.Image = CType(resources.GetObject("lblStepDescription.Image"), System.Drawing.Image)
        Me.lblStepDescription.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStepDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Size = New System.Drawing.Size(464, 16)
        Me.lblStepDescription.Text = "     (OPTIONAL) The following query determines which records will be included in this" & _
        " panel."
        Me.lblStepDescription.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PageBuilderQueryPanel1
        '
        Me.PageBuilderQueryPanel1.AutoScroll = True
        Me.PageBuilderQueryPanel1.BindingMode = WhereClauseEditor.BindingType.FieldValue
        Me.PageBuilderQueryPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PageBuilderQueryPanel1.FKClausesAdded = False
        Me.PageBuilderQueryPanel1.Location = New System.Drawing.Point(0, 0)
        Me.PageBuilderQueryPanel1.Name = "PageBuilderQueryPanel1"
        Me.PageBuilderQueryPanel1.Size = New System.Drawing.Size(677, 367)
        Me.PageBuilderQueryPanel1.TabIndex = 11
        '
        'QueryStep
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.PageBuilderQueryPanel1)
        Me.Name = "QueryStep"
        Me.NextStep = "ButtonStep"
        Me.PreviousStep = "FieldsStep"
        Me.Size = New System.Drawing.Size(677, 367)
        Me.StepDescription = "     (OPTIONAL) The following query determines which records will be included in this" & _
        " panel."
        Me.StepTitle = "Record Selection"
        Me.Controls.SetChildIndex(Me.PageBuilderQueryPanel1, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class

End Namespace
