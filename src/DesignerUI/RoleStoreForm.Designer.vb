Namespace DesignerUI
Partial Class RoleStoreForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not IsConfirmed Then
            SharedSettingsStore.ConnectionString = ""
            SharedSettingsStore.Name = ""
        End If
        Try
            If disposing AndAlso Container IsNot Nothing Then
                Container.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents RoleStoreNameControl As System.Windows.Forms.TextBox
    Friend WithEvents ConnectionStringLabelControl As System.Windows.Forms.Label
    Friend WithEvents ConnectionStringTextBoxControl As System.Windows.Forms.TextBox
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents CancelButtonControl As System.Windows.Forms.Button
    Friend WithEvents OkButtonControl As System.Windows.Forms.Button
    Friend WithEvents Example1LabelControl As System.Windows.Forms.Label
    Friend WithEvents Example1ExplanationLabel As System.Windows.Forms.Label
    Friend WithEvents Example2ExplanationControl As System.Windows.Forms.Label
    Friend WithEvents Example2Label As System.Windows.Forms.Label
    Friend WithEvents RoleInfoTipControl As InfoIconControl
    Friend WithEvents FileBasedStoreRadioControl As System.Windows.Forms.RadioButton
    Friend WithEvents AdStoreRadioControl As System.Windows.Forms.RadioButton
    Friend WithEvents FileStoreComboBoxControl As System.Windows.Forms.ComboBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents AdStoreComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PolicyStoreGroupBoxControl As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectionStringGroupBoxControl As System.Windows.Forms.GroupBox
    Friend WithEvents PopulateAdStringButtonControl As System.Windows.Forms.Button
    Friend Container As System.ComponentModel.IContainer
    Friend WithEvents AddNameLabel As System.Windows.Forms.Label

End Class
End Namespace
