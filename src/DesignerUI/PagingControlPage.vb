' Designer page for a PagingControl node that lets the user pick a pagination type and stores it
' as the PaginationType attribute. The node constructor fills the combo with ten fixed options,
' selects the one matching the stored attribute, and only then attaches the change handler. Each
' later change writes the chosen Value back through AttributeGroup. Both paths then refresh the
' page size label and button combo, which are active only for the PageSize type.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Data.OleDb
Imports System.Threading.Thread
Imports System.CodeDom.Compiler
Imports Microsoft.Win32


Namespace DesignerUI
Partial Friend Class PagingControlPage

#Region "Declarations"

    ''' <summary>
    ''' Text is the label shown in the combo; Value is the string stored in, and matched against,
    ''' the PaginationType attribute, so Values must stay unique.
    ''' </summary>
    Friend CurrentPageOption As New System.Web.UI.WebControls.ListItem("Current Page", "CurrentPage")
    Friend FirstItemOption As New System.Web.UI.WebControls.ListItem("First Item", "FirstItem")
    Friend FirstPageOption As New System.Web.UI.WebControls.ListItem("First Page", "FirstPage")
    Friend LastItemOption As New System.Web.UI.WebControls.ListItem("Last Item", "LastItem")
    Friend LastPageOption As New System.Web.UI.WebControls.ListItem("Last Page", "LastPage")
    Friend NextPageOption As New System.Web.UI.WebControls.ListItem("Next Page", "NextPage")
    Friend PageSizeOption As New System.Web.UI.WebControls.ListItem("Page Size", "PageSize")
    Friend PreviousPageOption As New System.Web.UI.WebControls.ListItem("Previous Page", "PreviousPage")
    Friend TotalItemsOption As New System.Web.UI.WebControls.ListItem("Total Items", "TotalItems")
    Friend TotalPagesOption As New System.Web.UI.WebControls.ListItem("Total Pages", "TotalPages")

#End Region

#Region "Constructor & Destructor"

    ''' <summary>
    ''' Skips Initialize, so the combo keeps its designer items and no stored value is loaded.
    ''' </summary>
    Friend Sub New()

        Me.InitializeComponent()

        AddHandler Me.PaginationTypeComboField.SelectedValueChanged, AddressOf Me.PaginationTypeComboField_SelectedValueChanged
    End Sub

    Friend Sub New(ByVal node As MarkupTreeNode, ByVal cbf As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
        MyBase.New(node, cbf, "PagingControl")
        Me.InitializeComponent()
        Me.Initialize()
        ' Attached after Initialize, so the selection Initialize sets does not fire the handler or
        ' rewrite the attribute.
        AddHandler Me.PaginationTypeComboField.SelectedValueChanged, AddressOf Me.PaginationTypeComboField_SelectedValueChanged
    End Sub

#End Region

    Friend Const PaginationTypeAttribute As String = "PaginationType"

    ''' <summary>
    ''' Lists the pagination types and selects the bound compositor's one; with none, the first
    ''' type is selected.
    ''' </summary>
    Private Sub Initialize()
        ' Clearing first means repeated calls or designer-added items never leave duplicates.
        PaginationTypeComboField.Items.Clear()
        For Each item As System.Web.UI.WebControls.ListItem In New System.Web.UI.WebControls.ListItem() { _
                CurrentPageOption, FirstItemOption, FirstPageOption, LastItemOption, LastPageOption, _
                NextPageOption, PageSizeOption, PreviousPageOption, TotalItemsOption, TotalPagesOption}
            PaginationTypeComboField.Items.Add(item)
        Next

        ' With no AttributeGroup, current stays empty, no Value matches, and index 0 (Current
        ' Page) remains selected.
        Dim current As String = ""
        If AttributeGroup IsNot Nothing Then current = AttributeGroup.GetAttribute(PaginationTypeAttribute)
        PaginationTypeComboField.SelectedIndex = 0
        ' The loop keeps scanning after a match; with unique Values at most one index matches,
        ' e.g. a stored "LastPage" selects index 4.
        For i As Integer = 0 To PaginationTypeComboField.Items.Count - 1
            If CType(PaginationTypeComboField.Items(i), System.Web.UI.WebControls.ListItem).Value = current Then
                PaginationTypeComboField.SelectedIndex = i
            End If
        Next
        ' Needed here because the change handler is not yet attached when the selection is set.
        ShowPageSizeOptions()
    End Sub

    ''' <summary>
    ''' Stores the chosen type on the bound compositor; the page size instructions and button
    ''' apply only to the PageSize type.
    ''' </summary>
    Private Sub PaginationTypeComboField_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim selected As System.Web.UI.WebControls.ListItem = TryCast(PaginationTypeComboField.SelectedItem, System.Web.UI.WebControls.ListItem)
        ' When nothing is selected or the item is not a ListItem, nothing is stored and the page
        ' size controls keep their state.
        If selected Is Nothing Then Return
        If AttributeGroup IsNot Nothing Then AttributeGroup.CreateOrUpdateAttribute(PaginationTypeAttribute, selected.Value)
        ShowPageSizeOptions()
    End Sub

    Private Sub ShowPageSizeOptions()
        Dim selected As System.Web.UI.WebControls.ListItem = TryCast(PaginationTypeComboField.SelectedItem, System.Web.UI.WebControls.ListItem)
        ' Matches on Value, so only the "PageSize" option shows the label and enables the button
        ' combo.
        Dim isPageSize As Boolean = selected IsNot Nothing AndAlso selected.Value = PageSizeOption.Value
        PageSizeInstructionsLabelField.Visible = isPageSize
        PaginationButtonComboField.Enabled = isPageSize
    End Sub

End Class
End Namespace
