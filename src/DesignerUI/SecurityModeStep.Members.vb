Namespace DesignerUI
Partial Friend Class SecurityModeStep

    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents tbxQty As System.Windows.Forms.TextBox
    Friend WithEvents lblToThesePages As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSearchText As System.Windows.Forms.Label
    Friend WithEvents tbxPattern As System.Windows.Forms.TextBox
    Friend WithEvents csInfoTipPagesSecurity As InfoIconControl
    Friend WithEvents gbxRoleControls As System.Windows.Forms.GroupBox
    Friend WithEvents gbxPages As System.Windows.Forms.GroupBox
    Friend WithEvents pnlMainBody As System.Windows.Forms.Panel
    Friend WithEvents pnlPages As System.Windows.Forms.Panel
    Friend WithEvents pnlSecurity As System.Windows.Forms.Panel
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents lblSelectPages As System.Windows.Forms.Label
    Friend WithEvents lblPermissions As System.Windows.Forms.Label
    Friend WithEvents cbxShowFolders As System.Windows.Forms.CheckBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnSet As System.Windows.Forms.Button
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents SecuritySettings1 As SecuritySettings
    Friend WithEvents dgPages As GalvaVik.DesignerUI.U.PagesGridControl

End Class
End Namespace
