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

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.RbtnSaveData = New System.Windows.Forms.RadioButton()
            Me.RbtnSaveDataTableAndRecord = New System.Windows.Forms.RadioButton()
            Me.RbtnRefreshData = New System.Windows.Forms.RadioButton()
            Me.RbtnAddRecordToTable = New System.Windows.Forms.RadioButton()
            Me.RbtnDeleteRecordFromTable = New System.Windows.Forms.RadioButton()
            Me.RbtnDeleteRecord = New System.Windows.Forms.RadioButton()
            Me.RbtnExportDataFromTable = New System.Windows.Forms.RadioButton()
            Me.RbtnExportDataExcelFromTable = New System.Windows.Forms.RadioButton()
            Me.RbtnReportDataFromTable = New System.Windows.Forms.RadioButton()
            Me.RbtnWordReportFromTable = New System.Windows.Forms.RadioButton()
            Me.RbtnImportData = New System.Windows.Forms.RadioButton()
            Me.RbtnResetFilters = New System.Windows.Forms.RadioButton()
            Me.RbtnSearch = New System.Windows.Forms.RadioButton()
            Me.RbtnUpdatePanels = New System.Windows.Forms.RadioButton()
            Me.RbtnExpandCollapseRow = New System.Windows.Forms.RadioButton()
            Me.RbtnLogOut = New System.Windows.Forms.RadioButton()
            Me.RbtnRedirect = New System.Windows.Forms.RadioButton()
            Me.RbtnPagination = New System.Windows.Forms.RadioButton()
            Me.RbtnCustom = New System.Windows.Forms.RadioButton()
            Me.RbtnPaginationFirstPage = New System.Windows.Forms.RadioButton()
            Me.RbtnPaginationPreviousPage = New System.Windows.Forms.RadioButton()
            Me.RbtnPaginationNextPage = New System.Windows.Forms.RadioButton()
            Me.RbtnPaginationLastPage = New System.Windows.Forms.RadioButton()
            Me.RbtnPaginationPageSize = New System.Windows.Forms.RadioButton()
            Me.PnlButtonAction = New System.Windows.Forms.Panel()
            Me.PnlPagination = New System.Windows.Forms.Panel()
            Me.Panel2 = New System.Windows.Forms.Panel()
            Me.Panel3 = New System.Windows.Forms.Panel()
            Me.TableListBoxControl = New System.Windows.Forms.ListBox()
            Me.RecordListBoxControl = New System.Windows.Forms.ListBox()
            Me.LstbxActionAfterCommand = New System.Windows.Forms.ListBox()
            Me.BtnAddActionAfterCommand = New System.Windows.Forms.Button()
            Me.BtnEditActionAfterCommand = New System.Windows.Forms.Button()
            Me.BtnDeleteActionAfterCommand = New System.Windows.Forms.Button()
            Me.LblCustomCmdInfo = New System.Windows.Forms.Label()
            Me.LblTableControl = New System.Windows.Forms.Label()
            Me.LblRecordControl = New System.Windows.Forms.Label()
            Me.GbxButtonAction = New LineEditorControl()
            Me.GbxGoToPage = New LineEditorControl()
            Me.CbxCausesValidation = New System.Windows.Forms.CheckBox()
            Me.FileAspxPageSelector = New System.Windows.Forms.OpenFileDialog()
            Me.PbxButtonActionHelp = New System.Windows.Forms.PictureBox()
            Me.PbxGoToPageHelp = New System.Windows.Forms.PictureBox()
            Me.ButtonTextPicker = New ButtonTextPickerControl()
            Me.SuspendLayout()
            Me.RbtnSaveData.Name = "RbtnSaveData"
            Me.RbtnSaveData.Text = "Save data"
            Me.RbtnSaveData.SetBounds(4, 4, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnSaveData)
            Me.RbtnSaveDataTableAndRecord.Name = "RbtnSaveDataTableAndRecord"
            Me.RbtnSaveDataTableAndRecord.Text = "Save table and record data"
            Me.RbtnSaveDataTableAndRecord.SetBounds(4, 26, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnSaveDataTableAndRecord)
            Me.RbtnRefreshData.Name = "RbtnRefreshData"
            Me.RbtnRefreshData.Text = "Refresh data"
            Me.RbtnRefreshData.SetBounds(4, 48, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnRefreshData)
            Me.RbtnAddRecordToTable.Name = "RbtnAddRecordToTable"
            Me.RbtnAddRecordToTable.Text = "Add record to table"
            Me.RbtnAddRecordToTable.SetBounds(4, 70, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnAddRecordToTable)
            Me.RbtnDeleteRecordFromTable.Name = "RbtnDeleteRecordFromTable"
            Me.RbtnDeleteRecordFromTable.Text = "Delete record(s) from table"
            Me.RbtnDeleteRecordFromTable.SetBounds(4, 92, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnDeleteRecordFromTable)
            Me.RbtnDeleteRecord.Name = "RbtnDeleteRecord"
            Me.RbtnDeleteRecord.Text = "Delete record"
            Me.RbtnDeleteRecord.SetBounds(4, 114, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnDeleteRecord)
            Me.RbtnExportDataFromTable.Name = "RbtnExportDataFromTable"
            Me.RbtnExportDataFromTable.Text = "Export data to CSV"
            Me.RbtnExportDataFromTable.SetBounds(4, 136, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnExportDataFromTable)
            Me.RbtnExportDataExcelFromTable.Name = "RbtnExportDataExcelFromTable"
            Me.RbtnExportDataExcelFromTable.Text = "Export data to Excel"
            Me.RbtnExportDataExcelFromTable.SetBounds(4, 158, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnExportDataExcelFromTable)
            Me.RbtnReportDataFromTable.Name = "RbtnReportDataFromTable"
            Me.RbtnReportDataFromTable.Text = "Report data to PDF"
            Me.RbtnReportDataFromTable.SetBounds(4, 180, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnReportDataFromTable)
            Me.RbtnWordReportFromTable.Name = "RbtnWordReportFromTable"
            Me.RbtnWordReportFromTable.Text = "Report data to Word"
            Me.RbtnWordReportFromTable.SetBounds(4, 202, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnWordReportFromTable)
            Me.RbtnImportData.Name = "RbtnImportData"
            Me.RbtnImportData.Text = "Import data"
            Me.RbtnImportData.SetBounds(4, 224, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnImportData)
            Me.RbtnResetFilters.Name = "RbtnResetFilters"
            Me.RbtnResetFilters.Text = "Reset filters"
            Me.RbtnResetFilters.SetBounds(4, 246, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnResetFilters)
            Me.RbtnSearch.Name = "RbtnSearch"
            Me.RbtnSearch.Text = "Search"
            Me.RbtnSearch.SetBounds(4, 268, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnSearch)
            Me.RbtnUpdatePanels.Name = "RbtnUpdatePanels"
            Me.RbtnUpdatePanels.Text = "Update panels"
            Me.RbtnUpdatePanels.SetBounds(4, 290, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnUpdatePanels)
            Me.RbtnExpandCollapseRow.Name = "RbtnExpandCollapseRow"
            Me.RbtnExpandCollapseRow.Text = "Expand / collapse row"
            Me.RbtnExpandCollapseRow.SetBounds(4, 312, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnExpandCollapseRow)
            Me.RbtnLogOut.Name = "RbtnLogOut"
            Me.RbtnLogOut.Text = "Log out"
            Me.RbtnLogOut.SetBounds(4, 334, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnLogOut)
            Me.RbtnRedirect.Name = "RbtnRedirect"
            Me.RbtnRedirect.Text = "Redirect"
            Me.RbtnRedirect.SetBounds(4, 356, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnRedirect)
            Me.RbtnPagination.Name = "RbtnPagination"
            Me.RbtnPagination.Text = "Pagination"
            Me.RbtnPagination.SetBounds(4, 378, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnPagination)
            Me.RbtnCustom.Name = "RbtnCustom"
            Me.RbtnCustom.Text = "Custom"
            Me.RbtnCustom.SetBounds(4, 400, 220, 20)
            Me.PnlButtonAction.Controls.Add(Me.RbtnCustom)
            Me.RbtnPaginationFirstPage.Name = "RbtnPaginationFirstPage"
            Me.RbtnPaginationFirstPage.Text = "First page"
            Me.RbtnPaginationFirstPage.SetBounds(4, 4, 150, 20)
            Me.PnlPagination.Controls.Add(Me.RbtnPaginationFirstPage)
            Me.RbtnPaginationPreviousPage.Name = "RbtnPaginationPreviousPage"
            Me.RbtnPaginationPreviousPage.Text = "Previous page"
            Me.RbtnPaginationPreviousPage.SetBounds(4, 26, 150, 20)
            Me.PnlPagination.Controls.Add(Me.RbtnPaginationPreviousPage)
            Me.RbtnPaginationNextPage.Name = "RbtnPaginationNextPage"
            Me.RbtnPaginationNextPage.Text = "Next page"
            Me.RbtnPaginationNextPage.SetBounds(4, 48, 150, 20)
            Me.PnlPagination.Controls.Add(Me.RbtnPaginationNextPage)
            Me.RbtnPaginationLastPage.Name = "RbtnPaginationLastPage"
            Me.RbtnPaginationLastPage.Text = "Last page"
            Me.RbtnPaginationLastPage.SetBounds(4, 70, 150, 20)
            Me.PnlPagination.Controls.Add(Me.RbtnPaginationLastPage)
            Me.RbtnPaginationPageSize.Name = "RbtnPaginationPageSize"
            Me.RbtnPaginationPageSize.Text = "Page size"
            Me.RbtnPaginationPageSize.SetBounds(4, 92, 150, 20)
            Me.PnlPagination.Controls.Add(Me.RbtnPaginationPageSize)
            Me.PnlButtonAction.SetBounds(8, 24, 230, 426)
            Me.PnlPagination.SetBounds(244, 24, 160, 118)
            Me.PnlPagination.Enabled = False
            Me.LblTableControl.Text = "Table control:"
            Me.LblTableControl.SetBounds(0, 0, 160, 16)
            Me.TableListBoxControl.SetBounds(0, 18, 160, 80)
            Me.Panel2.Controls.Add(Me.LblTableControl)
            Me.Panel2.Controls.Add(Me.TableListBoxControl)
            Me.Panel2.SetBounds(244, 150, 160, 100)
            Me.LblRecordControl.Text = "Record control:"
            Me.LblRecordControl.SetBounds(0, 0, 160, 16)
            Me.RecordListBoxControl.SetBounds(0, 18, 160, 80)
            Me.Panel3.Controls.Add(Me.LblRecordControl)
            Me.Panel3.Controls.Add(Me.RecordListBoxControl)
            Me.Panel3.SetBounds(244, 255, 160, 100)
            Me.LblCustomCmdInfo.Text = "Handle the button's Click event in code."
            Me.LblCustomCmdInfo.SetBounds(244, 360, 220, 32)
            Me.LblCustomCmdInfo.Visible = False
            Me.GbxButtonAction.Text = "Button action"
            Me.GbxButtonAction.SetBounds(8, 4, 460, 16)
            Me.PbxButtonActionHelp.SetBounds(472, 4, 16, 16)
            Me.GbxGoToPage.Text = "Action after command"
            Me.GbxGoToPage.SetBounds(8, 458, 460, 16)
            Me.PbxGoToPageHelp.SetBounds(472, 458, 16, 16)
            Me.LstbxActionAfterCommand.SetBounds(8, 478, 360, 80)
            Me.BtnAddActionAfterCommand.Text = "Add..."
            Me.BtnAddActionAfterCommand.SetBounds(376, 478, 90, 23)
            Me.BtnEditActionAfterCommand.Text = "Edit..."
            Me.BtnEditActionAfterCommand.SetBounds(376, 504, 90, 23)
            Me.BtnDeleteActionAfterCommand.Text = "Delete"
            Me.BtnDeleteActionAfterCommand.SetBounds(376, 530, 90, 23)
            Me.BtnEditActionAfterCommand.Enabled = False
            Me.BtnDeleteActionAfterCommand.Enabled = False
            Me.CbxCausesValidation.Text = "Causes validation"
            Me.CbxCausesValidation.SetBounds(8, 564, 200, 20)
            Me.ButtonTextPicker.SetBounds(244, 564, 220, 21)
            Me.FileAspxPageSelector.Filter = "ASPX pages (*.aspx)|*.aspx"
            Me.Controls.Add(Me.GbxButtonAction)
            Me.Controls.Add(Me.PbxButtonActionHelp)
            Me.Controls.Add(Me.PnlButtonAction)
            Me.Controls.Add(Me.PnlPagination)
            Me.Controls.Add(Me.Panel2)
            Me.Controls.Add(Me.Panel3)
            Me.Controls.Add(Me.LblCustomCmdInfo)
            Me.Controls.Add(Me.GbxGoToPage)
            Me.Controls.Add(Me.PbxGoToPageHelp)
            Me.Controls.Add(Me.LstbxActionAfterCommand)
            Me.Controls.Add(Me.BtnAddActionAfterCommand)
            Me.Controls.Add(Me.BtnEditActionAfterCommand)
            Me.Controls.Add(Me.BtnDeleteActionAfterCommand)
            Me.Controls.Add(Me.CbxCausesValidation)
            Me.Controls.Add(Me.ButtonTextPicker)
            Me.Name = "ButtonActionDialog"
            Me.Size = New System.Drawing.Size(500, 594)
            Me.ResumeLayout(False)
        End Sub

        Friend WithEvents ButtonTextPicker As ButtonTextPickerControl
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
