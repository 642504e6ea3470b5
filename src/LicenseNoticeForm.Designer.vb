Partial Class LicenseNoticeForm
	Inherits System.Windows.Forms.Form

	Friend components As System.ComponentModel.IContainer
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents linkLBL As System.Windows.Forms.LinkLabel
	Friend WithEvents pBox As System.Windows.Forms.PictureBox

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
End Class
