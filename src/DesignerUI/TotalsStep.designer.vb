Namespace DesignerUI
Partial Class TotalsStep
    Inherits GalvaVik.DesignerUI.PageBuilderBaseWizardStep

    ' Component reference required by the form designer.
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TotalsStep))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pbxTotalsExample = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbxPageTotalAll = New System.Windows.Forms.CheckBox
        Me.cbxGrandTotalAll = New System.Windows.Forms.CheckBox
        Me.ttpTotalDescriptions = New GalvaVik.DesignerUI.InfoTip
        Me.pnlFieldRows = New System.Windows.Forms.Panel
        Me.lblShow = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Name = "pnlStepDescription"
        Me.pnlStepDescription.Size = New System.Drawing.Size(328, 16)
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Size = New System.Drawing.Size(336, 16)
        Me.lblStepDescription.Text = "(OPTIONAL) Select page totals and grand totals for the table panel."
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lblShow)
        Me.Panel1.Controls.Add(Me.pbxTotalsExample)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.cbxPageTotalAll)
        Me.Panel1.Controls.Add(Me.cbxGrandTotalAll)
        Me.Panel1.Location = New System.Drawing.Point(16, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(360, 80)
        Me.Panel1.TabIndex = 8
        '
        'pbxTotalsExample
        '
        Me.pbxTotalsExample.Image = CType(resources.GetObject("pbxTotalsExample.Image"), System.Drawing.Image)
        Me.pbxTotalsExample.Location = New System.Drawing.Point(181, 12)
        Me.pbxTotalsExample.Name = "pbxTotalsExample"
        Me.pbxTotalsExample.Size = New System.Drawing.Size(128, 30)
        Me.pbxTotalsExample.TabIndex = 21
        Me.pbxTotalsExample.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(178, 62)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 16)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Database Field Name"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(89, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Grand Total"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(14, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 16)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Page Total"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cbxPageTotalAll
        '
        Me.cbxPageTotalAll.Location = New System.Drawing.Point(38, 40)
        Me.cbxPageTotalAll.Name = "cbxPageTotalAll"
        Me.cbxPageTotalAll.Size = New System.Drawing.Size(24, 24)
        Me.cbxPageTotalAll.TabIndex = 19
        '
        'cbxGrandTotalAll
        '
        Me.cbxGrandTotalAll.Location = New System.Drawing.Point(112, 40)
        Me.cbxGrandTotalAll.Name = "cbxGrandTotalAll"
        Me.cbxGrandTotalAll.Size = New System.Drawing.Size(24, 24)
        Me.cbxGrandTotalAll.TabIndex = 20
        '
        'ttpTotalDescriptions
        '
        Me.ttpTotalDescriptions.AutomaticDelay = 500
        Me.ttpTotalDescriptions.AutoPopDelay = 5000
        Me.ttpTotalDescriptions.InfoText = "Total fields will be calculated automatically" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and displayed at the bottom of" & _
            " the selected column."
        Me.ttpTotalDescriptions.InitialDelay = 500
        Me.ttpTotalDescriptions.Location = New System.Drawing.Point(376, 0)
        Me.ttpTotalDescriptions.Name = "ttpTotalDescriptions"
        Me.ttpTotalDescriptions.Size = New System.Drawing.Size(16, 16)
        Me.ttpTotalDescriptions.TabIndex = 25
        '
        'pnlFieldRows
        '
        Me.pnlFieldRows.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFieldRows.AutoScroll = True
        Me.pnlFieldRows.Location = New System.Drawing.Point(16, 104)
        Me.pnlFieldRows.Name = "pnlFieldRows"
        Me.pnlFieldRows.Size = New System.Drawing.Size(360, 344)
        Me.pnlFieldRows.TabIndex = 26
        '
        'lblShow
        '
        Me.lblShow.AutoSize = True
        Me.lblShow.Location = New System.Drawing.Point(65, 18)
        Me.lblShow.Name = "lblShow"
        Me.lblShow.Size = New System.Drawing.Size(33, 16)
        Me.lblShow.TabIndex = 22
        Me.lblShow.Text = "Show"
        Me.lblShow.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'TotalsStep
        '
        Me.AutoScroll = True
        Me.Controls.Add(Me.pnlFieldRows)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ttpTotalDescriptions)
        Me.Name = "TotalsStep"
        Me.PreviousStep = "OrderByStep"
        Me.Size = New System.Drawing.Size(408, 456)
        Me.StepDescription = "(OPTIONAL) Select page totals and grand totals for the table panel."
        Me.StepTitle = "Page/Grand Totals"
        Me.Controls.SetChildIndex(Me.ttpTotalDescriptions, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.pnlFieldRows, 0)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbxPageTotalAll As System.Windows.Forms.CheckBox
    Friend WithEvents cbxGrandTotalAll As System.Windows.Forms.CheckBox
    Friend WithEvents pbxTotalsExample As System.Windows.Forms.PictureBox
    Friend WithEvents ttpTotalDescriptions As GalvaVik.DesignerUI.InfoTip
    Friend WithEvents pnlFieldRows As System.Windows.Forms.Panel
    Friend WithEvents lblShow As System.Windows.Forms.Label

End Class
End Namespace
