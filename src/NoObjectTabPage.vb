' A tab page whose label says there is nothing to drag into the given panel, named by its
' description.
Partial Class NoObjectTabPage
	Inherits System.Windows.Forms.TabPage

	Friend Sub New()
		InitializeComponent()
	End Sub

	Friend Sub SetMessage(ByVal objectId As GalvaVik.DesignerUI.PageConfiguratorControl.PanelInfo)
		Me.lblNoObject.Text = "There is no objects to drag and drop into " + objectId.Description + "."
	End Sub
End Class
