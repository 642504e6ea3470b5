' Holds the choices and fixed values for a settings form that picks a button type: list items for
' the type filter, index, length and layout constants, and the selected type string.
Imports System.Web.UI.WebControls

Namespace DesignerUI
    Partial Friend Class ButtonTypeSettings
        Inherits TagBinderBase

        Friend SelectedButtonType As String

        Friend Const MinimumIndex As Integer = 0
        Friend Const MaxLength As Integer = 24
        Friend Const DefaultIndex3 As Integer = 0
        Friend Const ColumnCount As Integer = 2
        Friend Const ButtonWidth As Integer = 146
        Friend Const RowCount As Integer = 4

        ''' <summary>
        ''' An item built from one string uses it as both text and value; Range Filter and User
        ''' Control carry values without the space, so code comparing values must use RangeFilter
        ''' and UserControl.
        ''' </summary>
        Friend AnyItem As Object = New ListItem("Any")
        Friend ButtonItem As Object = New ListItem("Button")
        Friend FooterItem As Object = New ListItem("Footer")
        Friend HeaderItem As Object = New ListItem("Header")
        Friend MenuItem As Object = New ListItem("Menu")
        Friend PaginationItem As Object = New ListItem("Pagination")
        Friend RangeFilterItem As Object = New ListItem("Range Filter", "RangeFilter")
        Friend SearchItem As Object = New ListItem("Search")
        Friend UserControlItem As Object = New ListItem("User Control", "UserControl")

        Friend Const TableControlMarker As String = "InternalUse:TableControl"
        Friend Const HiliteSettingsKey As String = "HiliteSettings"

        Friend Sub New()
            Me.InitializeComponent()
        End Sub

    End Class
End Namespace
