Namespace DesignerUI

    Partial Friend Class ButtonActionDialog
        Inherits ComponentEditorPanel

        Private components As System.ComponentModel.IContainer

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents RbtnExportDataExcelFromTable As System.Windows.Forms.RadioButton
        Friend WithEvents TableListBoxControl As System.Windows.Forms.ListBox
        Friend WithEvents RbtnImportData As System.Windows.Forms.RadioButton
        Friend WithEvents GbxButtonAction As LineEditorControl
        Friend WithEvents RbtnReportDataFromTable As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnWordReportFromTable As System.Windows.Forms.RadioButton
        Friend WithEvents BtnEditActionAfterCommand As System.Windows.Forms.Button
        Friend WithEvents BtnDeleteActionAfterCommand As System.Windows.Forms.Button
        Friend WithEvents CbxCausesValidation As System.Windows.Forms.CheckBox
        Friend WithEvents BtnAddActionAfterCommand As System.Windows.Forms.Button
        Friend WithEvents LstbxActionAfterCommand As System.Windows.Forms.ListBox
        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents RbtnExpandCollapseRow As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnUpdatePanels As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnResetFilters As System.Windows.Forms.RadioButton
        Friend WithEvents GbxGoToPage As LineEditorControl
        Friend WithEvents RbtnSaveDataTableAndRecord As System.Windows.Forms.RadioButton
        Friend WithEvents LblCustomCmdInfo As System.Windows.Forms.Label
        Friend WithEvents RbtnCustom As System.Windows.Forms.RadioButton
        Friend WithEvents LblTableControl As System.Windows.Forms.Label
        Friend WithEvents LblRecordControl As System.Windows.Forms.Label
        Friend WithEvents RecordListBoxControl As System.Windows.Forms.ListBox
        Friend WithEvents PnlPagination As System.Windows.Forms.Panel
        Friend WithEvents RbtnPaginationPageSize As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnPaginationPreviousPage As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnPagination As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnPaginationFirstPage As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnPaginationLastPage As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnPaginationNextPage As System.Windows.Forms.RadioButton
        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents RbtnLogOut As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnRedirect As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnSearch As System.Windows.Forms.RadioButton
        Friend WithEvents FileAspxPageSelector As System.Windows.Forms.OpenFileDialog
        Friend WithEvents PbxGoToPageHelp As System.Windows.Forms.PictureBox
        Friend WithEvents PbxButtonActionHelp As System.Windows.Forms.PictureBox
        Friend WithEvents PnlButtonAction As System.Windows.Forms.Panel
        Friend WithEvents RbtnExportDataFromTable As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnDeleteRecordFromTable As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnRefreshData As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnSaveData As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnAddRecordToTable As System.Windows.Forms.RadioButton
        Friend WithEvents RbtnDeleteRecord As System.Windows.Forms.RadioButton

    End Class
End Namespace
