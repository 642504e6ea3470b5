Namespace DesignerUI
Partial Public Class TableSelectionStep
  Inherits BaseAppWizardStep

#Region " Windows Form Designer generated code "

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

	Friend WithEvents tableStepInfo As GalvaVik.DesignerUI.InfoTip
    Friend WithEvents pbxBulp As System.Windows.Forms.PictureBox
	Friend WithEvents userDatabaseTableSelection As GalvaVik.DesignerUI.DatabaseTableSelection

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
	  Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TableSelectionStep))
    Me.tableStepInfo = New GalvaVik.DesignerUI.InfoTip
    Me.pbxBulp = New System.Windows.Forms.PictureBox
    Me.userDatabaseTableSelection = New GalvaVik.DesignerUI.DatabaseTableSelection
    Me.pnlStepDescription.SuspendLayout()
    Me.SuspendLayout()
    '
    'pnlStepDescription
    '
    Me.pnlStepDescription.Controls.Add(Me.tableStepInfo)
    Me.pnlStepDescription.Controls.Add(Me.pbxBulp)
    Me.pnlStepDescription.Name = "pnlStepDescription"
    Me.pnlStepDescription.Size = New System.Drawing.Size(528, 16)
    Me.pnlStepDescription.Controls.SetChildIndex(Me.pbxBulp, 0)
    Me.pnlStepDescription.Controls.SetChildIndex(Me.tableStepInfo, 0)
    Me.pnlStepDescription.Controls.SetChildIndex(Me.lblStepDescription, 0)
    '
    'lblStepDescription
    '
    Me.lblStepDescription.AutoSize = True
    Me.lblStepDescription.Location = New System.Drawing.Point(16, 0)
    Me.lblStepDescription.Name = "lblStepDescription"
    Me.lblStepDescription.Size = New System.Drawing.Size(399, 16)
    Me.lblStepDescription.Text = "Create web pages and menu items for the selected database tables and views."
    Me.lblStepDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'tableStepInfo
    '
    Me.tableStepInfo.AutomaticDelay = 100
    Me.tableStepInfo.AutoPopDelay = 30000
    Me.tableStepInfo.InfoText = ""
    Me.tableStepInfo.InitialDelay = 100
    Me.tableStepInfo.Location = New System.Drawing.Point(488, 0)
    Me.tableStepInfo.Name = "tableStepInfo"
    Me.tableStepInfo.Size = New System.Drawing.Size(16, 16)
    Me.tableStepInfo.TabIndex = 1
    '
    'pbxBulp
    '
    Me.pbxBulp.Image = CType(resources.GetObject("pbxBulp.Image"), System.Drawing.Image)
    Me.pbxBulp.Location = New System.Drawing.Point(0, 0)
    Me.pbxBulp.Name = "pbxBulp"
    Me.pbxBulp.Size = New System.Drawing.Size(16, 16)
    Me.pbxBulp.TabIndex = 10
    Me.pbxBulp.TabStop = False
    '
    'userDatabaseTableSelection
    '
    Me.userDatabaseTableSelection.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.userDatabaseTableSelection.Location = New System.Drawing.Point(8, 24)
    Me.userDatabaseTableSelection.Name = "userDatabaseTableSelection"
    Me.userDatabaseTableSelection.Size = New System.Drawing.Size(712, 312)
    Me.userDatabaseTableSelection.TabIndex = 1
    '
    'TableSelectionStep
    '
    Me.Controls.Add(Me.userDatabaseTableSelection)
    Me.Name = "TableSelectionStep"
    Me.Size = New System.Drawing.Size(728, 336)
    Me.StepDescription = "Create web pages and menu items for the selected database tables and views."
    Me.StepTitle = "Tables"
    Me.Controls.SetChildIndex(Me.userDatabaseTableSelection, 0)
    Me.Controls.SetChildIndex(Me.pnlStepDescription, 0)
    Me.pnlStepDescription.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

#End Region

End Class
End Namespace
