Namespace DesignerUI
Partial Friend Class FieldFilterPanel
    Inherits GalvaVik.DesignerUI.PanelWizardStep

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents EnableStep As System.Windows.Forms.CheckBox
    Friend WithEvents pnlEnblSteps As System.Windows.Forms.Panel
    Friend WithEvents cmbOperator As System.Windows.Forms.ComboBox
    Friend WithEvents InfoTip1 As InfoIconControl
    Friend WithEvents PageBuilderOrderedFieldSelector1 As FieldPickerControl
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents cbxCaseSensitive As System.Windows.Forms.CheckBox

End Class
End Namespace
