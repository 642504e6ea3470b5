Namespace DesignerUI
Partial Class MWFinishStep
    Inherits TSWizards.BaseStep

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblHelpLink As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SyntaxBoxControl1 As Compona.Windows.Forms.SyntaxBoxControl
    Friend WithEvents SyntaxDocument1 As Compona.SourceCode.SyntaxDocument
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents imgWarning1 As System.Windows.Forms.PictureBox

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MWFinishStep))
        Me.lblHelpLink = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.SyntaxBoxControl1 = New Compona.Windows.Forms.SyntaxBoxControl
        Me.SyntaxDocument1 = New Compona.SourceCode.SyntaxDocument(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.imgWarning1 = New System.Windows.Forms.PictureBox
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
        Me.lblStepDescription.Text = "Congratulations!  Your application has been migrated."
        '
        'lblHelpLink
        '
        Me.lblHelpLink.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lblHelpLink.Location = New System.Drawing.Point(157, 32)
        Me.lblHelpLink.Name = "lblHelpLink"
        Me.lblHelpLink.Size = New System.Drawing.Size(128, 16)
        Me.lblHelpLink.TabIndex = 6
        Me.lblHelpLink.TabStop = True
        Me.lblHelpLink.Text = "Application Migration."
        Me.lblHelpLink.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(32, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(408, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "You may have to make additional changes shown below."
        '
        'SyntaxBoxControl1
        '
        Me.SyntaxBoxControl1.ActiveView = Compona.Windows.Forms.ActiveView.BottomRight
        Me.SyntaxBoxControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SyntaxBoxControl1.AutoListPosition = Nothing
        Me.SyntaxBoxControl1.AutoListSelectedText = "a123"
        Me.SyntaxBoxControl1.AutoListVisible = False
        Me.SyntaxBoxControl1.BackColor = System.Drawing.Color.White
        Me.SyntaxBoxControl1.BorderStyle = Compona.Windows.Forms.BorderStyle.None
        Me.SyntaxBoxControl1.CopyAsRTF = False
        Me.SyntaxBoxControl1.Document = Me.SyntaxDocument1
        Me.SyntaxBoxControl1.FontName = "Courier new"
        Me.SyntaxBoxControl1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SyntaxBoxControl1.InfoTipCount = 1
        Me.SyntaxBoxControl1.InfoTipPosition = Nothing
        Me.SyntaxBoxControl1.InfoTipSelectedIndex = 1
        Me.SyntaxBoxControl1.InfoTipVisible = False
        Me.SyntaxBoxControl1.Location = New System.Drawing.Point(0, 48)
        Me.SyntaxBoxControl1.LockCursorUpdate = False
        Me.SyntaxBoxControl1.Name = "SyntaxBoxControl1"
        Me.SyntaxBoxControl1.ReadOnly = True
        Me.SyntaxBoxControl1.ShowGutterMargin = False
        Me.SyntaxBoxControl1.ShowLineNumbers = False
        Me.SyntaxBoxControl1.ShowScopeIndicator = False
        Me.SyntaxBoxControl1.Size = New System.Drawing.Size(472, 184)
        Me.SyntaxBoxControl1.SmoothScroll = False
        Me.SyntaxBoxControl1.SplitView = False
        Me.SyntaxBoxControl1.SplitviewH = -4
        Me.SyntaxBoxControl1.SplitviewV = -4
        Me.SyntaxBoxControl1.TabGuideColor = System.Drawing.Color.FromArgb(CType(222, Byte), CType(219, Byte), CType(214, Byte))
        Me.SyntaxBoxControl1.TabIndex = 17
        Me.SyntaxBoxControl1.WhitespaceColor = System.Drawing.SystemColors.ControlDark
        '
        'SyntaxDocument1
        '
        Me.SyntaxDocument1.Lines = New String() {""}
        Me.SyntaxDocument1.MaxUndoBufferSize = 1000
        Me.SyntaxDocument1.Modified = False
        Me.SyntaxDocument1.UndoStep = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(32, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(400, 16)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "For additional details, see"
        '
        'imgWarning1
        '
        Me.imgWarning1.Image = CType(resources.GetObject("imgWarning1.Image"), System.Drawing.Image)
        Me.imgWarning1.Location = New System.Drawing.Point(8, 16)
        Me.imgWarning1.Name = "imgWarning1"
        Me.imgWarning1.Size = New System.Drawing.Size(16, 16)
        Me.imgWarning1.TabIndex = 19
        Me.imgWarning1.TabStop = False
        '
        'MWFinishStep
        '
        Me.Controls.Add(Me.imgWarning1)
        Me.Controls.Add(Me.SyntaxBoxControl1)
        Me.Controls.Add(Me.lblHelpLink)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "MWFinishStep"
        Me.PreviousStep = "Step4"
        Me.IsFinish = True
        Me.StepDescription = "Congratulations!  Your application has been migrated."
        Me.StepTitle = "Finish"
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.lblHelpLink, 0)
        Me.Controls.SetChildIndex(Me.SyntaxBoxControl1, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.imgWarning1, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
