Partial Friend Class ConnectionSettingsControl
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents InfoTipDatabase As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents cmbDatabase As GalvaVik.Designer.DropDownTooltipComboBox
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents InfoTipTable As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents cmbTable As GalvaVik.Designer.DropDownTooltipComboBox
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents btnMore As System.Windows.Forms.Button
    Friend WithEvents InfoTipServer As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents cmbServers As GalvaVik.Designer.DropDownTooltipComboBox
    Friend WithEvents lblServers As System.Windows.Forms.Label

End Class
