Partial Class InstallPromptForm
#Region " Windows Form Designer generated code "

	Friend Components As System.ComponentModel.IContainer
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (Components Is Nothing) Then
				Components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents lblMessage As System.Windows.Forms.Label
	Friend WithEvents lnkInstall As System.Windows.Forms.LinkLabel
	Friend WithEvents btnOK As System.Windows.Forms.Button

#End Region

End Class
