Namespace DesignerUI
    Partial Class IisRegistrationDialog
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents lblInstructions As System.Windows.Forms.Label
        Friend WithEvents lblInstructions2 As System.Windows.Forms.Label
        Friend WithEvents cbxUninstall As System.Windows.Forms.CheckBox
        Friend WithEvents cbxInstall As System.Windows.Forms.CheckBox
        Friend WithEvents cbxScripts As System.Windows.Forms.CheckBox
        Friend WithEvents btnOk As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button
        Friend WithEvents btnHelp As System.Windows.Forms.Button
        Friend WithEvents Label2 As System.Windows.Forms.Label
    End Class
End Namespace
