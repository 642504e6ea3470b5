' Provides a wizard step that shows table options in a property grid. It narrows a property table
' to a fixed set of names and can mark entries read-only. The constructor runs designer
' initialization, then InitializeSettings, and only after that wires the grid-change and
' step-checkbox handlers. ApplyReadOnly, when locking, indexes the shared ReadOnlyNameTable, so
' initializePropertiesToDisplay must have filled it first. Option Strict Off is what allows the
' late-bound Object-to-enum comparisons below.
Option Strict Off

Imports System.Collections

Namespace DesignerUI
Partial Friend Class TableOptionsPanel
    Inherits PanelWizardStep

    Friend CurrentSetting As String
    Friend HasChanges As Boolean
    Friend Const PaginationControlCaption As String = "Pagination control"
    Friend Const ColumnHeadingCaption As String = "Column heading"
    Friend Const ExpandCollapseToggleCaption As String = "Expand and Collapse Toggle button"
    Friend Const DefaultTableRowsCaption As String = "Default table panel rows"
    Friend Const FieldLabelsLocationCaption As String = "Field Labels Location"
    Friend Const HasScrollingCaption As String = "Has scrolling"
    Friend Const HideDataUntilSearchedCaption As String = "Hide data until searched"
    ''' <summary>
    ''' Shared by every instance and built once. Each key and value is the same property name, so a
    ''' non-null lookup means ApplyReadOnly must not lock that name.
    ''' </summary>
    Friend Shared ReadOnlyNameTable As Hashtable
    Friend Const PanelHeadingCaption As String = "Panel heading"
    Friend Const TableRowButtonsCaption As String = "Table Row Buttons"
    Friend Const TableButtonsCaption As String = "Table Buttons"
    Friend Const ResetButtonName As String = "ResetButton"
    Friend Const PdfButtonName As String = "PDFButton"
    Friend Const RefreshButtonName As String = "RefreshButton"
    Friend Const OkButtonName As String = "OKButton"
    Friend Const RowShowButtonName As String = "RowShowButton"
    Friend Const DeleteButtonName As String = "DeleteButton"
    Friend Const SaveButtonName As String = "SaveButton"
    Friend Const CancelButtonName As String = "CancelButton"
    Friend Const NewButtonName As String = "NewButton"
    Friend Const AddButtonName As String = "AddButton"
    Friend Const EditButtonName As String = "EditButton"
    Friend Const ExportExcelButtonName As String = "ExportExcelButton"
    Friend Const ExportButtonName As String = "ExportButton"
    Friend Const CopyButtonName As String = "CopyButton"
    ''' <summary>
    ''' Whitelist for ActiveProperties: a spec whose name is not listed here is left out of the
    ''' returned table.
    ''' </summary>
    Friend PropertyNames As String() = {"TableButtons", "TableRowButtons", "ColumnHeadings", "PageSize", "PaginationControl", "PanelHeading", "ExpandCollapse", "HideDataUntilSearched", "PanelsLocation"}
    Friend Const PanelHeadingLabel As String = "Panel heading"
    Friend Const PageSizeLabel As String = "Page size"
    ''' <summary>
    ''' Copied into ReadOnlyNameTable; when locking, ApplyReadOnly does not set these names
    ''' read-only.
    ''' </summary>
    Friend ReadOnlyPropertyNames As String() = {"PageSize", "HideDataUntilSearched"}
    Friend PropertyBagField As Designer.PropertyTable
    Friend IsLocked As Boolean
    Friend WithEvents PropertySheetField As Designer.PropertyGridControl
    Friend Const RowCopyButtonName As String = "RowCopyButton"
    Friend Const RowEditButtonName As String = "RowEditButton"
    Friend Const RowDeleteButtonName As String = "RowDeleteButton"
    Friend Const EnablePanelButtonsCaption As String = "Enable panel buttons"
    Friend Const ColumnHeadingsCaption As String = "Column headings"
    Friend Const TableRowSelectionCheckboxCaption As String = "Table row selection checkbox"
    Friend Const PaginationControlTitle As String = "Pagination control"

    Friend Sub New()
        MyBase.New()
        InitializeComponent()
        InitializeSettings()
        ' The handlers are attached only if the controls exist after the two initialization calls,
        ' which avoids a null dereference.
        If PropertySheetField IsNot Nothing Then
            AddHandler PropertySheetField.PropertyValueChanged, AddressOf PropertySheetField_PropertyValueChanged
        End If
        If EnableStepCheckBoxField IsNot Nothing Then
            AddHandler EnableStepCheckBoxField.CheckedChanged, AddressOf EnableStepCheckBoxField_CheckedChanged
        End If
    End Sub

    Private Property CurrentPropertyTable As Designer.PropertyTable
        Get
            Return PropertyBagField
        End Get
        Set(value As Designer.PropertyTable)
            PropertyBagField = value
        End Set
    End Property

#Region "  Private Methods"

    Friend Function ActiveProperties(ByVal InTable As Designer.PropertyTable) As Designer.PropertyTable
        Dim outTable As Designer.PropertyTable = New Designer.PropertyTable
        ' The adapter lets the array be searched with Contains, which uses case-sensitive string
        ' equality: "pagesize" would not match "PageSize".
        Dim desiredProp As ArrayList = ArrayList.Adapter(PropertyNames)
        Dim bp As Designer.PropertySpec
        ' Only top-level specs are filtered, and matches keep InTable's order; a kept spec carries
        ' its value, including any nested table, as it is.
        For Each bp In InTable.Properties
            If (desiredProp.Contains(bp.Name)) Then
                outTable.Add(bp)
            End If
        Next
        Return outTable
    End Function

    Private Sub initializePropertiesToDisplay()
        If ReadOnlyNameTable Is Nothing Then
            ' Capacity 3 is only a starting size. Hashtable.Add throws if ReadOnlyPropertyNames
            ' repeats a name.
            ReadOnlyNameTable = New Hashtable(3)
            Dim val As String
            For Each val In ReadOnlyPropertyNames
                ReadOnlyNameTable.Add(val, val)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each spec whose value is a nested PropertyTable is handled recursively before the spec
    ''' itself, so nested groups are locked or unlocked too. With Readonly True, "TableButtons"
    ''' becomes read-only while "PageSize" keeps its current state. With False, every spec is
    ''' unlocked whatever the name table holds.
    ''' </summary>
    Friend Sub ApplyReadOnly(ByRef InTable As Designer.PropertyTable, Optional ByVal [Readonly] As Boolean = True)
        Dim bp As Designer.PropertySpec
        For Each bp In InTable.Properties
            If (TypeOf bp.Value Is Designer.PropertyTable) Then
                ApplyReadOnly(CType(bp.Value, Designer.PropertyTable), [Readonly])
            End If
            If ([Readonly]) Then
                If (ReadOnlyNameTable(bp.Name) Is Nothing) Then
                    bp.ReadOnlyProperty = True
                End If
            Else
                bp.ReadOnlyProperty = False
            End If
        Next
    End Sub

    Private Function PopulateExpandCollapseSubProperties() As Hashtable
        Dim htProps As New Hashtable
        ' Fills a fresh Hashtable by passing it to CopySpecificProperty for each of the two button
        ' property names.
        Me.CopySpecificProperty(htProps, "TableButtons")
        Me.CopySpecificProperty(htProps, "TableRowButtons")
        Return htProps
    End Function

    'Returns True when ExpandCollapse is being turned off.
    Private Function ExpandCollapsePropertyChanged(ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) As Object
        ' Both comparisons are late-bound on Object values. Only a change from True to False
        ' returns True; False to False or True to True returns False, boxed in an Object.
        If e.OldValue = Designer.BoolEnum.[True] AndAlso e.ChangedItem.Value = Designer.BoolEnum.[False] Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region
End Class
End Namespace
