Namespace DesignerUI
Partial Friend Class SortOrderPanel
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

    Friend WithEvents _primarySortCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _sortByAscendingButton As System.Windows.Forms.RadioButton
    Friend WithEvents _secondarySortCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _secondarySortLabel As System.Windows.Forms.Label
    Friend WithEvents _warningLabel As System.Windows.Forms.Label
    Friend WithEvents _defaultSortLabel As System.Windows.Forms.Label
    Friend WithEvents _alwaysSortPanel As System.Windows.Forms.Panel
    Friend WithEvents _alwaysSortByDescendingButton As System.Windows.Forms.RadioButton
    Friend WithEvents _sortByDescendingButton As System.Windows.Forms.RadioButton
    Friend WithEvents _sortPanel As System.Windows.Forms.Panel
    Friend WithEvents _alwaysSortByAscendingButton As System.Windows.Forms.RadioButton

End Class
End Namespace
