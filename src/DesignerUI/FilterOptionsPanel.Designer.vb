Namespace DesignerUI
Partial Friend Class FilterOptionsPanel
    Inherits PanelWizardStep

    'Component overrides dispose to clean up the component list. 
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer 
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _headerLabel As System.Windows.Forms.Label
    Friend WithEvents _secondInfoTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents _sortableAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _titleLabel As System.Windows.Forms.Label
    Friend WithEvents _fieldRowsPanel As System.Windows.Forms.Panel
    Friend WithEvents _contentPanel As System.Windows.Forms.Panel
    Friend WithEvents _secondLabel As System.Windows.Forms.Label
    Friend WithEvents _aboveColumnTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents _aboveTableTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents _outerScrollPanel As System.Windows.Forms.Panel
    Friend WithEvents _filterableAllColumnCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _aboveTableLabel As System.Windows.Forms.Label
    Friend WithEvents _aboveColumnLabel As System.Windows.Forms.Label
    Friend WithEvents _filterableAllTableCheckBox As System.Windows.Forms.CheckBox

    Friend WithEvents _enableStepsPanel As Panel
    Friend WithEvents _enableStepCheckBox As CheckBox
    Friend WithEvents _firstInfoTip As InfoIconControl

End Class
End Namespace
