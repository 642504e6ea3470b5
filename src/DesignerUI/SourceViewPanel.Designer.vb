Namespace DesignerUI

	Partial Friend Class SourceViewPanel
		Inherits System.Windows.Forms.UserControl

		Friend Components As System.ComponentModel.IContainer

		Friend WithEvents WebBrowserPanelControl As System.Windows.Forms.Panel
		Friend WithEvents SourceSplitterControl As System.Windows.Forms.Splitter
		Friend WithEvents SourcePanel As System.Windows.Forms.Panel

	End Class
End Namespace
