Namespace DesignerUI

Partial Class PostSaveStep
    Inherits GalvaVik.DesignerUI.BaseForm

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents SendEmailRadio As System.Windows.Forms.RadioButton
    Friend WithEvents StayRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GoToPageButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents EnterpriseImageControl As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents CloseWindowRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GoToUrlRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GoBackRadio As System.Windows.Forms.RadioButton
    Friend WithEvents GoBackRefreshRadio As System.Windows.Forms.RadioButton

#End Region

End Class

End Namespace
