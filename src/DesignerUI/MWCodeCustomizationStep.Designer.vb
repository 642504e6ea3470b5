Namespace DesignerUI
Partial Class MWCodeCustomizationStep
    Inherits TSWizards.BaseStep

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents errProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents SyntaxBoxControl1 As Compona.Windows.Forms.SyntaxBoxControl
    Friend WithEvents SyntaxDocument1 As Compona.SourceCode.SyntaxDocument
    Friend WithEvents lblCompleted As System.Windows.Forms.Label
    Friend WithEvents pCompletedCheck As System.Windows.Forms.PictureBox

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MWCodeCustomizationStep))
        Me.errProvider = New System.Windows.Forms.ErrorProvider
        Me.SyntaxBoxControl1 = New Compona.Windows.Forms.SyntaxBoxControl
        Me.SyntaxDocument1 = New Compona.SourceCode.SyntaxDocument(Me.components)
        Me.lblCompleted = New System.Windows.Forms.Label
        Me.pCompletedCheck = New System.Windows.Forms.PictureBox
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
        Me.lblStepDescription.Size = New System.Drawing.Size(464, 16)
        Me.lblStepDescription.Text = "Press Next to migrate your code customizations."
        '
        'errProvider
        '
        Me.errProvider.ContainerControl = Me
        Me.errProvider.Icon = CType(resources.GetObject("errProvider.Icon"), System.Drawing.Icon)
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
        Me.SyntaxBoxControl1.Location = New System.Drawing.Point(0, 16)
        Me.SyntaxBoxControl1.LockCursorUpdate = False
        Me.SyntaxBoxControl1.Name = "SyntaxBoxControl1"
        Me.SyntaxBoxControl1.ReadOnly = True
        Me.SyntaxBoxControl1.ShowGutterMargin = False
        Me.SyntaxBoxControl1.ShowLineNumbers = False
        Me.SyntaxBoxControl1.ShowScopeIndicator = False
        Me.SyntaxBoxControl1.Size = New System.Drawing.Size(472, 200)
        Me.SyntaxBoxControl1.SmoothScroll = False
        Me.SyntaxBoxControl1.SplitView = False
        Me.SyntaxBoxControl1.SplitviewH = -4
        Me.SyntaxBoxControl1.SplitviewV = -4
        Me.SyntaxBoxControl1.TabGuideColor = System.Drawing.Color.FromArgb(CType(222, Byte), CType(219, Byte), CType(214, Byte))
        Me.SyntaxBoxControl1.TabIndex = 16
        Me.SyntaxBoxControl1.Text = "SyntaxBoxControl1"
        Me.SyntaxBoxControl1.WhitespaceColor = System.Drawing.SystemColors.ControlDark
        '
        'SyntaxDocument1
        '
        Me.SyntaxDocument1.Lines = New String() {""}
        Me.SyntaxDocument1.MaxUndoBufferSize = 1000
        Me.SyntaxDocument1.Modified = False
        Me.SyntaxDocument1.UndoStep = 0
        '
        'lblCompleted
        '
        Me.lblCompleted.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCompleted.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompleted.Location = New System.Drawing.Point(32, 218)
        Me.lblCompleted.Name = "lblCompleted"
        Me.lblCompleted.Size = New System.Drawing.Size(112, 16)
        Me.lblCompleted.TabIndex = 18
        Me.lblCompleted.Text = "Step completed"
        Me.lblCompleted.Visible = False
        '
        'pCompletedCheck
        '
        Me.pCompletedCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pCompletedCheck.Image = CType(resources.GetObject("pCompletedCheck.Image"), System.Drawing.Image)
        Me.pCompletedCheck.Location = New System.Drawing.Point(8, 218)
        Me.pCompletedCheck.Name = "pCompletedCheck"
        Me.pCompletedCheck.Size = New System.Drawing.Size(16, 16)
        Me.pCompletedCheck.TabIndex = 17
        Me.pCompletedCheck.TabStop = False
        Me.pCompletedCheck.Visible = False
        '
        'MWCodeCustomizationStep
        '
        Me.Controls.Add(Me.lblCompleted)
        Me.Controls.Add(Me.pCompletedCheck)
        Me.Controls.Add(Me.SyntaxBoxControl1)
        Me.Name = "MWCodeCustomizationStep"
        Me.NextStep = "Step5"
        Me.PreviousStep = "Step3"
        Me.StepDescription = "Press Next to migrate your code customizations."
        Me.StepTitle = "User"
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.SyntaxBoxControl1, 0)
        Me.Controls.SetChildIndex(Me.pCompletedCheck, 0)
        Me.Controls.SetChildIndex(Me.lblCompleted, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
