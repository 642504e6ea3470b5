Namespace DesignerUI
Partial Class CustomizationSelectionStep

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents pnlMainPanel As System.Windows.Forms.Panel
    Friend WithEvents pnlTreePanel As System.Windows.Forms.Panel
    Friend WithEvents tvCustomizationTree As System.Windows.Forms.TreeView
    Friend WithEvents pnlDescriptionPanel As System.Windows.Forms.Panel
    Friend WithEvents SyntaxDocument1 As Compona.SourceCode.SyntaxDocument
    Friend WithEvents tabCutomizationInfo As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents tabpageDescription As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents tabpagePreview As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents SyntaxBoxControl1 As Compona.Windows.Forms.SyntaxBoxControl
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents showAll As System.Windows.Forms.Button
    Friend WithEvents toggleTree As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlMainPanel = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlDescriptionPanel = New System.Windows.Forms.Panel
        Me.tabCutomizationInfo = New Crownwood.DotNetMagic.Controls.TabControl
        Me.tabpageDescription = New Crownwood.DotNetMagic.Controls.TabPage
        Me.tabpagePreview = New Crownwood.DotNetMagic.Controls.TabPage
        Me.SyntaxBoxControl1 = New Compona.Windows.Forms.SyntaxBoxControl
        Me.SyntaxDocument1 = New Compona.SourceCode.SyntaxDocument(Me.components)
        Me.pnlTreePanel = New System.Windows.Forms.Panel
        Me.toggleTree = New System.Windows.Forms.Button
        Me.showAll = New System.Windows.Forms.Button
        Me.tvCustomizationTree = New System.Windows.Forms.TreeView
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnPrint = New System.Windows.Forms.Button
        Me.pnlStepDescription.SuspendLayout()
        Me.pnlMainPanel.SuspendLayout()
        Me.pnlDescriptionPanel.SuspendLayout()
        Me.tabCutomizationInfo.SuspendLayout()
        Me.tabpagePreview.SuspendLayout()
        Me.pnlTreePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStepDescription
        '
        Me.pnlStepDescription.Location = New System.Drawing.Point(24, 0)
        Me.pnlStepDescription.Name = "pnlStepDescription"
        '
        'lblStepDescription
        '
        Me.lblStepDescription.Location = New System.Drawing.Point(8, 0)
        Me.lblStepDescription.Name = "lblStepDescription"
        Me.lblStepDescription.Text = "Select the code customization to add."
        '
        'pnlMainPanel
        '
        Me.pnlMainPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top) _
                        Or System.Windows.Forms.AnchorStyles.Right) _
                        Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.pnlMainPanel.Controls.Add(Me.Splitter1)
        Me.pnlMainPanel.Controls.Add(Me.pnlDescriptionPanel)
        Me.pnlMainPanel.Controls.Add(Me.pnlTreePanel)
        Me.pnlMainPanel.Location = New System.Drawing.Point(0, 16)
        Me.pnlMainPanel.Name = "pnlMainPanel"
        Me.pnlMainPanel.Size = New System.Drawing.Size(648, 494)
        Me.pnlMainPanel.TabIndex = 7
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(250, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 494)
        Me.Splitter1.TabIndex = 7
        Me.Splitter1.TabStop = False
        '
        'pnlDescriptionPanel
        '
        Me.pnlDescriptionPanel.Controls.Add(Me.tabCutomizationInfo)
        Me.pnlDescriptionPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDescriptionPanel.Location = New System.Drawing.Point(250, 0)
        Me.pnlDescriptionPanel.Name = "pnlDescriptionPanel"
        Me.pnlDescriptionPanel.Size = New System.Drawing.Size(398, 494)
        Me.pnlDescriptionPanel.TabIndex = 6
        '
        'tabCutomizationInfo
        '
        Me.tabCutomizationInfo.AllowDragReorder = False
        Me.tabCutomizationInfo.BoldSelectedPage = True
        Me.tabCutomizationInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabCutomizationInfo.IDEPixelArea = False
        Me.tabCutomizationInfo.Location = New System.Drawing.Point(0, 0)
        Me.tabCutomizationInfo.Name = "tabCutomizationInfo"
        Me.tabCutomizationInfo.OfficeDockSides = False
        Me.tabCutomizationInfo.PositionTop = True
        Me.tabCutomizationInfo.SelectedIndex = 0
        Me.tabCutomizationInfo.Size = New System.Drawing.Size(398, 494)
        Me.tabCutomizationInfo.Style = Crownwood.DotNetMagic.Common.VisualStyle.IDE
        Me.tabCutomizationInfo.TabIndex = 3
        Me.tabCutomizationInfo.TabPages.AddRange(New Crownwood.DotNetMagic.Controls.TabPage() {Me.tabpageDescription, Me.tabpagePreview})
        Me.tabCutomizationInfo.TextTips = True
        '
        'tabpageDescription
        '
        Me.tabpageDescription.InactiveBackColor = System.Drawing.SystemColors.ControlLight
        Me.tabpageDescription.InactiveTextBackColor = System.Drawing.SystemColors.ControlLight
        Me.tabpageDescription.InactiveTextColor = System.Drawing.Color.Black
        Me.tabpageDescription.Location = New System.Drawing.Point(0, 25)
        Me.tabpageDescription.Name = "tabpageDescription"
        Me.tabpageDescription.SelectBackColor = System.Drawing.Color.Empty
        Me.tabpageDescription.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabpageDescription.SelectTextColor = System.Drawing.Color.Empty
        Me.tabpageDescription.Size = New System.Drawing.Size(398, 469)
        Me.tabpageDescription.TabIndex = 0
        Me.tabpageDescription.Text = "Description"
        Me.tabpageDescription.Title = "Description"
        Me.tabpageDescription.ToolTip = "Page"
        Me.tabpageDescription.Visible = False
        '
        'tabpagePreview
        '
        Me.tabpagePreview.Controls.Add(Me.SyntaxBoxControl1)
        Me.tabpagePreview.InactiveBackColor = System.Drawing.SystemColors.ControlLight
        Me.tabpagePreview.InactiveTextBackColor = System.Drawing.SystemColors.ControlLight
        Me.tabpagePreview.InactiveTextColor = System.Drawing.Color.Black
        Me.tabpagePreview.Location = New System.Drawing.Point(0, 25)
        Me.tabpagePreview.Name = "tabpagePreview"
        Me.tabpagePreview.SelectBackColor = System.Drawing.Color.Empty
        Me.tabpagePreview.Selected = False
        Me.tabpagePreview.SelectTextBackColor = System.Drawing.Color.Empty
        Me.tabpagePreview.SelectTextColor = System.Drawing.Color.Empty
        Me.tabpagePreview.Size = New System.Drawing.Size(398, 469)
        Me.tabpagePreview.TabIndex = 1
        Me.tabpagePreview.Text = "Code Preview"
        Me.tabpagePreview.Title = "Preview"
        Me.tabpagePreview.ToolTip = "Page"
        Me.tabpagePreview.Visible = False
        '
        'SyntaxBoxControl1
        '
        Me.SyntaxBoxControl1.ActiveView = Compona.Windows.Forms.ActiveView.BottomRight
        Me.SyntaxBoxControl1.AutoListPosition = Nothing
        Me.SyntaxBoxControl1.AutoListSelectedText = "a123"
        Me.SyntaxBoxControl1.AutoListVisible = False
        Me.SyntaxBoxControl1.BackColor = System.Drawing.Color.White
        Me.SyntaxBoxControl1.BorderStyle = Compona.Windows.Forms.BorderStyle.None
        Me.SyntaxBoxControl1.CopyAsRTF = False
        Me.SyntaxBoxControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SyntaxBoxControl1.Document = Me.SyntaxDocument1
        Me.SyntaxBoxControl1.FontName = "Courier new"
        Me.SyntaxBoxControl1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SyntaxBoxControl1.InfoTipCount = 1
        Me.SyntaxBoxControl1.InfoTipPosition = Nothing
        Me.SyntaxBoxControl1.InfoTipSelectedIndex = 1
        Me.SyntaxBoxControl1.InfoTipVisible = False
        Me.SyntaxBoxControl1.Location = New System.Drawing.Point(0, 0)
        Me.SyntaxBoxControl1.LockCursorUpdate = False
        Me.SyntaxBoxControl1.Name = "SyntaxBoxControl1"
        Me.SyntaxBoxControl1.ReadOnly = True
        Me.SyntaxBoxControl1.ShowGutterMargin = False
        Me.SyntaxBoxControl1.ShowLineNumbers = False
        Me.SyntaxBoxControl1.ShowScopeIndicator = False
        Me.SyntaxBoxControl1.Size = New System.Drawing.Size(398, 469)
        Me.SyntaxBoxControl1.SmoothScroll = False
        Me.SyntaxBoxControl1.SplitView = False
        Me.SyntaxBoxControl1.SplitviewH = -4
        Me.SyntaxBoxControl1.SplitviewV = -4
        Me.SyntaxBoxControl1.TabGuideColor = System.Drawing.Color.FromArgb(CType(222, Byte), CType(219, Byte), CType(214, Byte))
        Me.SyntaxBoxControl1.TabIndex = 14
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
        'pnlTreePanel
        '
        Me.pnlTreePanel.Controls.Add(Me.toggleTree)
        Me.pnlTreePanel.Controls.Add(Me.showAll)
        Me.pnlTreePanel.Controls.Add(Me.tvCustomizationTree)
        Me.pnlTreePanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlTreePanel.Location = New System.Drawing.Point(0, 0)
        Me.pnlTreePanel.Name = "pnlTreePanel"
        Me.pnlTreePanel.Size = New System.Drawing.Size(250, 494)
        Me.pnlTreePanel.TabIndex = 5
        '
        'toggleTree
        '
        Me.toggleTree.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.toggleTree.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.toggleTree.Location = New System.Drawing.Point(80, 472)
        Me.toggleTree.Name = "toggleTree"
        Me.toggleTree.TabIndex = 4
        Me.toggleTree.Text = "Collapse Tree"
        '
        'showAll
        '
        Me.showAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.showAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.showAll.Location = New System.Drawing.Point(0, 472)
        Me.showAll.Name = "showAll"
        Me.showAll.TabIndex = 3
        Me.showAll.Text = "Show All"
        Me.ToolTip1.SetToolTip(Me.showAll, "Click to see all the code customizations")
        '
        'tvCustomizationTree
        '
        Me.tvCustomizationTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Top) _
                        Or System.Windows.Forms.AnchorStyles.Right) _
                        Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.tvCustomizationTree.HideSelection = False
        Me.tvCustomizationTree.ImageIndex = -1
        Me.tvCustomizationTree.Location = New System.Drawing.Point(0, 0)
        Me.tvCustomizationTree.Name = "tvCustomizationTree"
        Me.tvCustomizationTree.SelectedImageIndex = -1
        Me.tvCustomizationTree.Size = New System.Drawing.Size(250, 471)
        Me.tvCustomizationTree.TabIndex = 2
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrint.Location = New System.Drawing.Point(526, 18)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(120, 20)
        Me.btnPrint.TabIndex = 27
        Me.btnPrint.Text = "Print Description..."
        '
        'CustomizationSelectionStep
        '
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.pnlMainPanel)
        Me.Name = "CustomizationSelectionStep"
        Me.NextStep = "CustomizationParameterSubstitutionStep"
        Me.PreviousStep = "CustomizationIntroductionStep"
        Me.Size = New System.Drawing.Size(648, 510)
        Me.StepDescription = "Select the code customization to add."
        Me.Controls.SetChildIndex(Me.pnlMainPanel, 0)
        Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.pnlStepDescription.ResumeLayout(False)
        Me.pnlMainPanel.ResumeLayout(False)
        Me.pnlDescriptionPanel.ResumeLayout(False)
        Me.tabCutomizationInfo.ResumeLayout(False)
        Me.tabpagePreview.ResumeLayout(False)
        Me.pnlTreePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
