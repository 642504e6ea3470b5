Namespace DesignerUI
    Partial Class PageSelectionStep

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
        Friend WithEvents userStepDescriptionTip As GalvaVik.DesignerUI.InfoTip
        Friend WithEvents pnlMainContent As System.Windows.Forms.Panel
        Friend WithEvents userTablePagesTree As Genghis.Windows.Forms.CustomStateTreeView
        Friend WithEvents spContent As System.Windows.Forms.Splitter
        Friend WithEvents pnlTablePropsContents As System.Windows.Forms.Panel
        Friend WithEvents userPagePropertiesSelection As GalvaVik.DesignerUI.PagePropertiesSelection
        Friend WithEvents lblStepDescription1 As System.Windows.Forms.Label
        Friend WithEvents pnlStepDescription1 As System.Windows.Forms.Panel
        Friend WithEvents userDescriptionInfo1 As GalvaVik.DesignerUI.InfoTip
        Friend WithEvents pnlTree As System.Windows.Forms.Panel
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PageSelectionStep))
            Me.userStepDescriptionTip = New GalvaVik.DesignerUI.InfoTip
            Me.pnlMainContent = New System.Windows.Forms.Panel
            Me.pnlTablePropsContents = New System.Windows.Forms.Panel
            Me.userPagePropertiesSelection = New GalvaVik.DesignerUI.PagePropertiesSelection
            Me.spContent = New System.Windows.Forms.Splitter
            Me.pnlTree = New System.Windows.Forms.Panel
            Me.userTablePagesTree = New Genghis.Windows.Forms.CustomStateTreeView
            Me.pnlStepDescription1 = New System.Windows.Forms.Panel
            Me.userDescriptionInfo1 = New GalvaVik.DesignerUI.InfoTip
            Me.lblStepDescription1 = New System.Windows.Forms.Label
            Me.pnlStepDescription.SuspendLayout()
            Me.pnlMainContent.SuspendLayout()
            Me.pnlTablePropsContents.SuspendLayout()
            Me.pnlTree.SuspendLayout()
            Me.pnlStepDescription1.SuspendLayout()
            Me.SuspendLayout()
            '
            'pnlStepDescription
            '
            Me.pnlStepDescription.Controls.Add(Me.userStepDescriptionTip)
            Me.pnlStepDescription.Name = "pnlStepDescription"
            Me.pnlStepDescription.Size = New System.Drawing.Size(512, 16)
            Me.pnlStepDescription.Controls.SetChildIndex(Me.userStepDescriptionTip, 0)
            Me.pnlStepDescription.Controls.SetChildIndex(Me.lblStepDescription, 0)
            '
            'lblStepDescription
            '
            Me.lblStepDescription.Name = "lblStepDescription"
            Me.lblStepDescription.Size = New System.Drawing.Size(464, 16)
            Me.lblStepDescription.Text = "Configure the automatically created layout pages (web pages) for your applicatio" & _
                "n."
            '
            'userStepDescriptionTip
            '
            Me.userStepDescriptionTip.AutomaticDelay = 500
            Me.userStepDescriptionTip.AutoPopDelay = 5000
            Me.userStepDescriptionTip.InfoText = ""
            Me.userStepDescriptionTip.InitialDelay = 500
            Me.userStepDescriptionTip.Location = New System.Drawing.Point(488, 0)
            Me.userStepDescriptionTip.Name = "userStepDescriptionTip"
            Me.userStepDescriptionTip.Size = New System.Drawing.Size(16, 16)
            Me.userStepDescriptionTip.TabIndex = 1
            '
            'pnlMainContent
            '
            Me.pnlMainContent.Controls.Add(Me.pnlTablePropsContents)
            Me.pnlMainContent.Controls.Add(Me.spContent)
            Me.pnlMainContent.Controls.Add(Me.pnlTree)
            Me.pnlMainContent.Controls.Add(Me.pnlStepDescription1)
            Me.pnlMainContent.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlMainContent.Location = New System.Drawing.Point(0, 0)
            Me.pnlMainContent.Name = "pnlMainContent"
            Me.pnlMainContent.Size = New System.Drawing.Size(736, 640)
            Me.pnlMainContent.TabIndex = 1
            '
            'pnlTablePropsContents
            '
            Me.pnlTablePropsContents.Controls.Add(Me.userPagePropertiesSelection)
            Me.pnlTablePropsContents.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlTablePropsContents.Location = New System.Drawing.Point(251, 24)
            Me.pnlTablePropsContents.Name = "pnlTablePropsContents"
            Me.pnlTablePropsContents.Size = New System.Drawing.Size(485, 616)
            Me.pnlTablePropsContents.TabIndex = 2
            '
            'userPagePropertiesSelection
            '
            Me.userPagePropertiesSelection.Dock = System.Windows.Forms.DockStyle.Fill
            Me.userPagePropertiesSelection.Location = New System.Drawing.Point(0, 0)
            Me.userPagePropertiesSelection.Name = "userPagePropertiesSelection"
            Me.userPagePropertiesSelection.PredefinedPage = Nothing
            Me.userPagePropertiesSelection.Size = New System.Drawing.Size(485, 616)
            Me.userPagePropertiesSelection.TabIndex = 0
            Me.userPagePropertiesSelection.TablePropsList = Nothing
            '
            'spContent
            '
            Me.spContent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.spContent.Location = New System.Drawing.Point(248, 24)
            Me.spContent.Name = "spContent"
            Me.spContent.Size = New System.Drawing.Size(3, 616)
            Me.spContent.TabIndex = 1
            Me.spContent.TabStop = False
            '
            'pnlTree
            '
            Me.pnlTree.Controls.Add(Me.userTablePagesTree)
            Me.pnlTree.Dock = System.Windows.Forms.DockStyle.Left
            Me.pnlTree.Location = New System.Drawing.Point(0, 24)
            Me.pnlTree.Name = "pnlTree"
            Me.pnlTree.Size = New System.Drawing.Size(248, 616)
            Me.pnlTree.TabIndex = 3
            '
            'userTablePagesTree
            '
            Me.userTablePagesTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.userTablePagesTree.CheckStateImageList = Nothing
            Me.userTablePagesTree.HideSelection = False
            Me.userTablePagesTree.ImageIndex = -1
            Me.userTablePagesTree.Location = New System.Drawing.Point(0, 0)
            Me.userTablePagesTree.Name = "userTablePagesTree"
            Me.userTablePagesTree.SelectedImageIndex = -1
            Me.userTablePagesTree.Size = New System.Drawing.Size(248, 616)
            Me.userTablePagesTree.TabIndex = 0
            '
            'pnlStepDescription1
            '
            Me.pnlStepDescription1.Controls.Add(Me.userDescriptionInfo1)
            Me.pnlStepDescription1.Controls.Add(Me.lblStepDescription1)
            Me.pnlStepDescription1.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlStepDescription1.Location = New System.Drawing.Point(0, 0)
            Me.pnlStepDescription1.Name = "pnlStepDescription1"
            Me.pnlStepDescription1.Size = New System.Drawing.Size(736, 24)
            Me.pnlStepDescription1.TabIndex = 2
            '
            'userDescriptionInfo1
            '
            Me.userDescriptionInfo1.AutomaticDelay = 500
            Me.userDescriptionInfo1.AutoPopDelay = 5000
            Me.userDescriptionInfo1.InfoText = ""
            Me.userDescriptionInfo1.InitialDelay = 500
            Me.userDescriptionInfo1.Location = New System.Drawing.Point(430, 0)
            Me.userDescriptionInfo1.Name = "userDescriptionInfo1"
            Me.userDescriptionInfo1.Size = New System.Drawing.Size(16, 16)
            Me.userDescriptionInfo1.TabIndex = 2
            '
            'lblStepDescription1
            '
            Me.lblStepDescription1.Image = CType(resources.GetObject("lblStepDescription1.Image"), System.Drawing.Image)
            Me.lblStepDescription1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.lblStepDescription1.Location = New System.Drawing.Point(0, 0)
            Me.lblStepDescription1.Name = "lblStepDescription1"
            Me.lblStepDescription1.Size = New System.Drawing.Size(504, 16)
            Me.lblStepDescription1.TabIndex = 1
            Me.lblStepDescription1.Text = "      Review the pages to be created.  You can edit and configure them later."
            Me.lblStepDescription1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'PageSelectionStep
            '
            Me.Controls.Add(Me.pnlMainContent)
            Me.Name = "PageSelectionStep"
            Me.Size = New System.Drawing.Size(736, 640)
            Me.StepDescription = "Configure the automatically created layout pages (web pages) for your applicatio" & _
                "n."
            Me.StepTitle = "Page Selection and Configuration"
            Me.Controls.SetChildIndex(Me.pnlMainContent, 0)
            Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
            Me.pnlStepDescription.ResumeLayout(False)
            Me.pnlMainContent.ResumeLayout(False)
            Me.pnlTablePropsContents.ResumeLayout(False)
            Me.pnlTree.ResumeLayout(False)
            Me.pnlStepDescription1.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
