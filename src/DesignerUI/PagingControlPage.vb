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
    ''' Each item's Text is the label shown; its Value is the key, with no spaces.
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

    Friend Sub New()

        Me.InitializeComponent()

        ' Attached after InitializeComponent, which creates the combo box; attaching before it
        ' would fail on a null field.
        AddHandler Me.PaginationTypeComboField.SelectedValueChanged, AddressOf Me.PaginationTypeComboField_SelectedValueChanged
    End Sub

    ''' <summary>
    ''' Passes "PagingControl" to the base with the node and definition; Initialize runs after
    ''' InitializeComponent so the controls already exist.
    ''' </summary>
    Friend Sub New(ByVal node As MarkupTreeNode, ByVal cbf As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
        MyBase.New(node, cbf, "PagingControl")
        Me.InitializeComponent()
        Me.Initialize()
        AddHandler Me.PaginationTypeComboField.SelectedValueChanged, AddressOf Me.PaginationTypeComboField_SelectedValueChanged
    End Sub

#End Region

End Class
End Namespace
