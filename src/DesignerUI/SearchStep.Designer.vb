Option Strict Off
Option Explicit On

Imports GalvaVik.DesignerUI.PageBuilder

Namespace DesignerUI
Partial Class SearchStep
    Inherits PageBuilderBaseWizardStep

#Region " Windows Form Designer generated code "

    ' The form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PageBuilderOrderedFieldSelector1 = New FieldPickerControl
        Me.cbxCaseSensitive = New System.Windows.Forms.CheckBox
        Me.lblOperator = New System.Windows.Forms.Label
        Me.cmbOperator = New System.Windows.Forms.ComboBox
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
        Me.lblStepDescription.Text = "(OPTIONAL) Specify the search fields for the table control"
        '
        'PageBuilderOrderedFieldSelector1
        '
        Me.PageBuilderOrderedFieldSelector1.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right)
        Me.PageBuilderOrderedFieldSelector1.Location = New System.Drawing.Point(1, 22)
        Me.PageBuilderOrderedFieldSelector1.Name = "PageBuilderOrderedFieldSelector1"
        Me.PageBuilderOrderedFieldSelector1.Size = New System.Drawing.Size(596, 318)
        Me.PageBuilderOrderedFieldSelector1.TabIndex = 1
        '
        'cbxCaseSensitive
        '
        Me.cbxCaseSensitive.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxCaseSensitive.Location = New System.Drawing.Point(99, 370)
        Me.cbxCaseSensitive.Name = "cbxCaseSensitive"
        Me.cbxCaseSensitive.Size = New System.Drawing.Size(131, 14)
        Me.cbxCaseSensitive.TabIndex = 16
        Me.cbxCaseSensitive.Text = "&Case sensitive"
        '
        'lblOperator
        '
        Me.lblOperator.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblOperator.AutoSize = True
        Me.lblOperator.Location = New System.Drawing.Point(8, 340)
        Me.lblOperator.Name = "lblOperator"
        Me.lblOperator.Size = New System.Drawing.Size(52, 16)
        Me.lblOperator.TabIndex = 14
        Me.lblOperator.Text = "&Operator:"
        Me.lblOperator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbOperator
        '
        Me.cmbOperator.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperator.Location = New System.Drawing.Point(99, 337)
        Me.cmbOperator.Name = "cmbOperator"
        Me.cmbOperator.Size = New System.Drawing.Size(121, 21)
        Me.cmbOperator.TabIndex = 15
        '
        'SearchStep
        '
        Me.Controls.Add(Me.cbxCaseSensitive)
        Me.Controls.Add(Me.lblOperator)
        Me.Controls.Add(Me.cmbOperator)
        Me.Controls.Add(Me.PageBuilderOrderedFieldSelector1)
        Me.Name = "SearchStep"
        Me.NextStep = "FilterStep"
        Me.PreviousStep = "ButtonStep"
        Me.Size = New System.Drawing.Size(600, 395)
        Me.StepDescription = "(OPTIONAL) Specify the search fields for the table control"
        Me.StepTitle = "Search"
        Me.Controls.SetChildIndex(Me.PageBuilderOrderedFieldSelector1, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.cmbOperator, 0)
        Me.Controls.SetChildIndex(Me.lblOperator, 0)
        Me.Controls.SetChildIndex(Me.cbxCaseSensitive, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PageBuilderOrderedFieldSelector1 As FieldPickerControl
    Friend WithEvents cbxCaseSensitive As System.Windows.Forms.CheckBox
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents cmbOperator As System.Windows.Forms.ComboBox

#End Region

End Class
End Namespace
