#Region  "Imports statements"

Imports BaseClasses.Utils
Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Data.SqlProvider

#End Region

Namespace DesignerUI

    Partial Class TableStatisticsForm
        Inherits TagBinderBase

        Friend Const TableNameKey As String = "TableName"
        Friend Const QueryFunctionKey As String = "QueryFunction"
        Friend Const QueryParametersKey As String = "QueryParameters"
        Friend Const CountKey As String = "Count"
        Friend Const SumKey As String = "Sum"
        Private WithEvents TableSelectorComboBoxControl As System.Windows.Forms.ComboBox

#Region  " Windows Form Designer generated code "

        Friend Components As System.ComponentModel.IContainer
        Friend WithEvents NoLinkedTablesLabelControl As System.Windows.Forms.Label
        Friend WithEvents TableStatPanelControl As System.Windows.Forms.Panel
        Friend WithEvents RadioButtonsPanelControl As System.Windows.Forms.Panel
        Friend WithEvents SumRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents CountRadioControl As System.Windows.Forms.RadioButton
        Friend WithEvents StatTypeLabelControl As System.Windows.Forms.Label
        Friend WithEvents FieldComboBoxControl As System.Windows.Forms.ComboBox
        Friend WithEvents FieldLabelControl As System.Windows.Forms.Label
        Friend WithEvents DisplayGroupBoxControl As LineEditorControl

#End Region

        Friend Sub New()
            InitializeComponent()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
