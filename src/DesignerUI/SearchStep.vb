#Region "Imports statements"

Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Windows.Forms
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI.PageBuilder
#End Region ' Imports statements

Namespace DesignerUI
Partial Public Class SearchStep

#Region "Private Decl"
    Private _searchFields As New ArrayList()
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeUI()

    End Sub

    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)
        InitializeUI()
        ' From now on the fields chosen on the step are the search's (UpdateSearchInfo).
        Me.IsVisibleOnce = True
    End Sub

    Public Sub InitializeUI()

        Try
            Me.CurrentWizard.Cursor = Cursors.WaitCursor
            Me.SuspendLayout()

            FillSearchFields()
            PageBuilderOrderedFieldSelector1.Initialize()

            ' The combo box is filled only once, because this runs from both the constructor and
            ' every OnShowStep; filling it again would add duplicate operators and reset the
            ' choice to the stored value.
            If Me.cmbOperator.Items.Count = 0 Then
                PopulateSearchFilterOperatorList(PageBuilderWizardDialog.Instance.SearchOperator, Me.cmbOperator)
                Me.cbxCaseSensitive.Checked = PageBuilderWizardDialog.Instance.SearchIsCaseSensitive
            End If

            ' The step is optional, so the wizard can finish from here.
            Me.CurrentWizard.FinishEnabled = True
            Me.ResumeLayout(True)

        Catch ex As Exception
            DesignerUtilities2.ShowMessage(Me, "Application Wizard", ex.Message)
        Finally
            Me.CurrentWizard.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Gives the field picker the panel's columns (the dialog's ColumnDefs), each valued as the
    ''' identifier of its table and field that the dialog's SearchList holds; those in SearchList,
    ''' or on a later visit those chosen before, are the chosen ones (_searchFields).
    ''' </summary>
    Private Sub FillSearchFields()
        Dim allItems As New ArrayList()
        For Each colDef As AliasColumnDefinition In PageBuilderWizardDialog.Instance.ColumnDefs
            Dim tableName As String = colDef.TableDef.TableName
            If PageBuilderWizardDialog.Instance.MultipleTablesUsed() AndAlso colDef.AliasName <> "" Then tableName = colDef.AliasName
            allItems.Add(New System.Web.UI.WebControls.ListItem(If(PageBuilderWizardDialog.Instance.MultipleTablesUsed(), tableName & "." & colDef.DisplayName, colDef.DisplayName), CreateTableIdentifier(tableName, colDef.DisplayName)))
        Next
        ' On a later visit the fields chosen on the step stay chosen.
        Dim chosen As New ArrayList(PageBuilderWizardDialog.Instance.SearchList)
        If Me.IsVisibleOnce Then chosen = New ArrayList((From item As System.Web.UI.WebControls.ListItem In _searchFields Select item.Value).ToArray())
        _searchFields.Clear()
        For Each fieldName As String In chosen
            For Each item As System.Web.UI.WebControls.ListItem In allItems
                If String.Equals(item.Value, fieldName, StringComparison.OrdinalIgnoreCase) Then _searchFields.Add(item)
            Next
        Next
        PageBuilderOrderedFieldSelector1.AllFieldItems = allItems
        PageBuilderOrderedFieldSelector1.SelectedFieldItems = _searchFields
    End Sub

    Protected Sub PopulateSearchFilterOperatorList(ByVal initialOperatorValue As String, ByVal operatorList As ComboBox)

        Dim validOperators As ArrayList = New ArrayList(50)

        validOperators.Add(New NamedValue("is equal to", "Equals"))
        validOperators.Add(New NamedValue("contains", "Contains"))
        validOperators.Add(New NamedValue("starts with", "Starts_With"))
        validOperators.Add(New NamedValue("ends with", "Ends_With"))

        TagBinderBase.PopulateComboBox(initialOperatorValue, validOperators, operatorList, True, False, False)

    End Sub

    ''' <summary>
    ''' Writes the chosen search fields, operator and case setting to the page record.
    ''' </summary>
    Public Sub UpdateSearchInfo()
        ' Once the step was shown, its chosen fields are the search list.
        If Me.IsVisibleOnce Then
            PageBuilderWizardDialog.Instance.SearchList.Clear()
            For Each item As System.Web.UI.WebControls.ListItem In _searchFields
                PageBuilderWizardDialog.Instance.AddSearch(item.Value)
                PageBuilderWizardDialog.Instance.SearchTable = GetTableNameFromTableAndFieldName(item.Value)
            Next
        End If
        If PageBuilderWizardDialog.Instance.SearchTable IsNot Nothing Then
            ' Create a new string for the new list.
            Dim newSearchList As String = ""

            For Each fieldName As String In PageBuilderWizardDialog.Instance.SearchList
                Dim tableName As String = GetTableNameFromTableAndFieldName(fieldName)
                Dim shortFieldName As String = GetFieldNameFromTableAndFieldName(fieldName)

                Dim qualifiedFieldName As String = shortFieldName
                If PageBuilderWizardDialog.Instance.MultipleTablesUsed() Then
                    ' The generated LIVE code restricts the table name
                    qualifiedFieldName = tableName + "." + shortFieldName
                End If

                ' Builds a comma-separated list, e.g. "Id,Name", or "Orders.Id,Orders.Name" when
                ' several tables are used.
                newSearchList &= IIf(newSearchList = "", qualifiedFieldName, "," + qualifiedFieldName)
            Next

            ' With no fields selected, no search is created and any existing search is left as it
            ' is.
            If newSearchList <> "" Then  ' not empty
                Dim currentSearch As PageBuilder.SearchInfo = PageBuilderWizardDialog.Instance.record.GetSearch()
                Dim TableAlias As String = PageBuilderWizardDialog.Instance.TableDefinition.TableName
                ' Aliases are compared case-insensitively, so "orders" and "ORDERS" count as the
                ' same table.
                If Not IsNothing(currentSearch) AndAlso StringUtils.InvariantUCase(currentSearch.TableAlias).Equals(StringUtils.InvariantUCase(TableAlias)) = False Then
                    ' Search has the wrong tablealias so tablealias is updated before creatSearch.
                    PageBuilderWizardDialog.Instance.record.DeleteSearch()
                End If
                ' The case-sensitivity flag is passed as the string "True" or "False".
                PageBuilderWizardDialog.Instance.record.CreateSearch(TableAlias, newSearchList.Split(","c), PageBuilderWizardDialog.Instance.SearchOperator, Me.cbxCaseSensitive.Checked.ToString())
            End If
        End If

    End Sub

    Private Sub cmbOperator_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOperator.SelectedValueChanged
        If Me.cmbOperator.SelectedItem IsNot Nothing Then
            ' Stores the item's value (e.g. "Starts_With"), not its display text.
            PageBuilderWizardDialog.Instance.SearchOperator = cmbOperator.SelectedItem.value()
        End If
    End Sub

    Private Sub cbxCaseSensitive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxCaseSensitive.CheckedChanged
        PageBuilderWizardDialog.Instance.SearchIsCaseSensitive = Me.cbxCaseSensitive.Checked
    End Sub

End Class
End Namespace
