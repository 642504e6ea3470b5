Namespace DesignerUI
Partial Class TableOptionsPanel
    Inherits PanelWizardStep

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents SaveCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents CancelCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents FirstLabelField As System.Windows.Forms.Label
    Friend WithEvents SaveButtonImageField As System.Windows.Forms.PictureBox
    Friend WithEvents CancelButtonImageField As System.Windows.Forms.PictureBox
    Friend WithEvents SecondLabelField As System.Windows.Forms.Label
    Friend WithEvents RecordButtonsPanelField As System.Windows.Forms.Panel
    Friend WithEvents EnableStepCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents EnableStepsPanelField As System.Windows.Forms.Panel
    Friend WithEvents TableButtonsPanelField As System.Windows.Forms.Panel
    Friend WithEvents InfoTipField As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents OkButtonImageField As System.Windows.Forms.PictureBox
    Friend WithEvents OkCheckBoxField As System.Windows.Forms.CheckBox
    Friend WithEvents SettingsLabelField As System.Windows.Forms.Label
End Class
End Namespace
