Namespace DesignerUI

	Partial Friend Class SourceViewPanel
		Inherits System.Windows.Forms.UserControl

		Friend Components As System.ComponentModel.IContainer

		Friend WithEvents WebBrowserPanelControl As System.Windows.Forms.Panel
		Friend WithEvents SourceSplitterControl As System.Windows.Forms.Splitter
		Friend WithEvents SourcePanel As System.Windows.Forms.Panel


	    'Required by the Windows Form Designer: creates the controls the class uses.
	    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
	        Me.Components = New System.ComponentModel.Container()
	        Me.WebBrowserPanelControl = New System.Windows.Forms.Panel()
	        Me.SourceSplitterControl = New System.Windows.Forms.Splitter()
	        Me.SourcePanel = New System.Windows.Forms.Panel()
	        Me.SuspendLayout()
	        '
	        'WebBrowserPanelControl
	        '
	        Me.WebBrowserPanelControl.Name = "WebBrowserPanelControl"
	        Me.WebBrowserPanelControl.Location = New System.Drawing.Point(8, 8)
	        Me.WebBrowserPanelControl.Size = New System.Drawing.Size(320, 96)
	        Me.WebBrowserPanelControl.TabIndex = 0
	        Me.Controls.Add(Me.WebBrowserPanelControl)
	        '
	        'SourceSplitterControl
	        '
	        Me.SourceSplitterControl.Name = "SourceSplitterControl"
	        Me.SourceSplitterControl.Location = New System.Drawing.Point(8, 110)
	        Me.SourceSplitterControl.Size = New System.Drawing.Size(320, 3)
	        Me.SourceSplitterControl.TabIndex = 1
	        Me.Controls.Add(Me.SourceSplitterControl)
	        '
	        'SourcePanel
	        '
	        Me.SourcePanel.Name = "SourcePanel"
	        Me.SourcePanel.Location = New System.Drawing.Point(8, 119)
	        Me.SourcePanel.Size = New System.Drawing.Size(320, 96)
	        Me.SourcePanel.TabIndex = 2
	        Me.Controls.Add(Me.SourcePanel)
	        '
	        'SourceViewPanel
	        '
	        Me.AutoScroll = True
	        Me.Size = New System.Drawing.Size(480, 229)
	        Me.Name = "SourceViewPanel"
	        Me.ResumeLayout(False)
	    End Sub
	End Class
End Namespace
