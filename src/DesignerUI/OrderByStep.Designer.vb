Option Strict Off
Option Explicit On

Namespace DesignerUI
Partial Public Class OrderByStep
    Inherits GalvaVik.DesignerUI.PageBuilderBaseWizardStep

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pnlAlwaysSortByOrder As System.Windows.Forms.Panel
    Friend WithEvents rbtnAlwaysSortByDescending As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnAlwaysSortByAscending As System.Windows.Forms.RadioButton
    Friend WithEvents pnlSortByOrder As System.Windows.Forms.Panel
    Friend WithEvents rbtnSortByDescending As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnSortByAscending As System.Windows.Forms.RadioButton

    Friend WithEvents cmbSecondarySortOrder As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSortOrder As System.Windows.Forms.ComboBox
    Friend WithEvents lblSecondarySortOrder As System.Windows.Forms.Label
    Friend WithEvents lblDefaultSortOrder As System.Windows.Forms.Label
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlAlwaysSortByOrder = New System.Windows.Forms.Panel()
        Me.rbtnAlwaysSortByDescending = New System.Windows.Forms.RadioButton()
        Me.rbtnAlwaysSortByAscending = New System.Windows.Forms.RadioButton()
        Me.pnlSortByOrder = New System.Windows.Forms.Panel()
        Me.rbtnSortByDescending = New System.Windows.Forms.RadioButton()
        Me.rbtnSortByAscending = New System.Windows.Forms.RadioButton()
        Me.cmbSecondarySortOrder = New System.Windows.Forms.ComboBox()
        Me.cmbSortOrder = New System.Windows.Forms.ComboBox()
        Me.lblSecondarySortOrder = New System.Windows.Forms.Label()
        Me.lblDefaultSortOrder = New System.Windows.Forms.Label()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.pnlStepDescription.SuspendLayout()
        Me.pnlAlwaysSortByOrder.SuspendLayout()
        Me.pnlSortByOrder.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Text = "(OPTIONAL) Specify the default and secondary sort order for the table panel."
        '
        'pnlAlwaysSortByOrder
        '
        Me.pnlAlwaysSortByOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAlwaysSortByOrder.Controls.Add(Me.rbtnAlwaysSortByDescending)
        Me.pnlAlwaysSortByOrder.Controls.Add(Me.rbtnAlwaysSortByAscending)
        Me.pnlAlwaysSortByOrder.Location = New System.Drawing.Point(464, 80)
        Me.pnlAlwaysSortByOrder.Name = "pnlAlwaysSortByOrder"
        Me.pnlAlwaysSortByOrder.Size = New System.Drawing.Size(144, 48)
        Me.pnlAlwaysSortByOrder.TabIndex = 30
        '
        'rbtnAlwaysSortByDescending
        '
        Me.rbtnAlwaysSortByDescending.Location = New System.Drawing.Point(0, 24)
        Me.rbtnAlwaysSortByDescending.Name = "rbtnAlwaysSortByDescending"
        Me.rbtnAlwaysSortByDescending.Size = New System.Drawing.Size(147, 24)
        Me.rbtnAlwaysSortByDescending.TabIndex = 1
        Me.rbtnAlwaysSortByDescending.Text = "Descending"
        '
        'rbtnAlwaysSortByAscending
        '
        Me.rbtnAlwaysSortByAscending.Location = New System.Drawing.Point(0, 0)
        Me.rbtnAlwaysSortByAscending.Name = "rbtnAlwaysSortByAscending"
        Me.rbtnAlwaysSortByAscending.Size = New System.Drawing.Size(145, 24)
        Me.rbtnAlwaysSortByAscending.TabIndex = 0
        Me.rbtnAlwaysSortByAscending.Text = "Ascending"
        '
        'pnlSortByOrder
        '
        Me.pnlSortByOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSortByOrder.Controls.Add(Me.rbtnSortByDescending)
        Me.pnlSortByOrder.Controls.Add(Me.rbtnSortByAscending)
        Me.pnlSortByOrder.Location = New System.Drawing.Point(464, 24)
        Me.pnlSortByOrder.Name = "pnlSortByOrder"
        Me.pnlSortByOrder.Size = New System.Drawing.Size(144, 48)
        Me.pnlSortByOrder.TabIndex = 28
        '
        'rbtnSortByDescending
        '
        Me.rbtnSortByDescending.Location = New System.Drawing.Point(0, 24)
        Me.rbtnSortByDescending.Name = "rbtnSortByDescending"
        Me.rbtnSortByDescending.Size = New System.Drawing.Size(144, 24)
        Me.rbtnSortByDescending.TabIndex = 1
        Me.rbtnSortByDescending.Text = "D&escending"
        '
        'rbtnSortByAscending
        '
        Me.rbtnSortByAscending.Location = New System.Drawing.Point(0, 0)
        Me.rbtnSortByAscending.Name = "rbtnSortByAscending"
        Me.rbtnSortByAscending.Size = New System.Drawing.Size(145, 24)
        Me.rbtnSortByAscending.TabIndex = 0
        Me.rbtnSortByAscending.Text = "&Ascending"
        '
        'cmbSecondarySortOrder
        '
        Me.cmbSecondarySortOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSecondarySortOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSecondarySortOrder.Location = New System.Drawing.Point(136, 88)
        Me.cmbSecondarySortOrder.MaxDropDownItems = 22
        Me.cmbSecondarySortOrder.Name = "cmbSecondarySortOrder"
        Me.cmbSecondarySortOrder.Size = New System.Drawing.Size(320, 21)
        Me.cmbSecondarySortOrder.TabIndex = 29
        '
        'cmbSortOrder
        '
        Me.cmbSortOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSortOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSortOrder.Location = New System.Drawing.Point(136, 32)
        Me.cmbSortOrder.MaxDropDownItems = 22
        Me.cmbSortOrder.Name = "cmbSortOrder"
        Me.cmbSortOrder.Size = New System.Drawing.Size(320, 21)
        Me.cmbSortOrder.TabIndex = 27
        '
        'lblSecondarySortOrder
        '
        Me.lblSecondarySortOrder.AutoSize = True
        Me.lblSecondarySortOrder.Location = New System.Drawing.Point(16, 88)
        Me.lblSecondarySortOrder.Name = "lblSecondarySortOrder"
        Me.lblSecondarySortOrder.Size = New System.Drawing.Size(113, 16)
        Me.lblSecondarySortOrder.TabIndex = 28
        Me.lblSecondarySortOrder.Text = "&Secondary sort order:"
        Me.lblSecondarySortOrder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDefaultSortOrder
        '
        Me.lblDefaultSortOrder.AutoSize = True
        Me.lblDefaultSortOrder.Location = New System.Drawing.Point(16, 32)
        Me.lblDefaultSortOrder.Name = "lblDefaultSortOrder"
        Me.lblDefaultSortOrder.Size = New System.Drawing.Size(95, 16)
        Me.lblDefaultSortOrder.TabIndex = 26
        Me.lblDefaultSortOrder.Text = "&Default sort order:"
        Me.lblDefaultSortOrder.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWarning
        '
        Me.lblWarning.Location = New System.Drawing.Point(136, 120)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(264, 23)
        Me.lblWarning.TabIndex = 31
        Me.lblWarning.Text = "Note: Not all database field types are sortable."
        '
        'OrderByStep
        '
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.pnlAlwaysSortByOrder)
        Me.Controls.Add(Me.pnlSortByOrder)
        Me.Controls.Add(Me.cmbSecondarySortOrder)
        Me.Controls.Add(Me.cmbSortOrder)
        Me.Controls.Add(Me.lblSecondarySortOrder)
        Me.Controls.Add(Me.lblDefaultSortOrder)
        Me.Name = "OrderByStep"
        Me.NextStep = "TotalsStep"
        Me.PreviousStep = "FilterStep"
        Me.Size = New System.Drawing.Size(568, 152)
        Me.StepDescription = "(OPTIONAL) Specify the default and secondary sort order for the table panel."
        Me.StepTitle = "Sort"
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.lblDefaultSortOrder, 0)
        Me.Controls.SetChildIndex(Me.lblSecondarySortOrder, 0)
        Me.Controls.SetChildIndex(Me.cmbSortOrder, 0)
        Me.Controls.SetChildIndex(Me.cmbSecondarySortOrder, 0)
        Me.Controls.SetChildIndex(Me.pnlSortByOrder, 0)
        Me.Controls.SetChildIndex(Me.pnlAlwaysSortByOrder, 0)
        Me.Controls.SetChildIndex(Me.lblWarning, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.pnlAlwaysSortByOrder.ResumeLayout(False)
        Me.pnlSortByOrder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
