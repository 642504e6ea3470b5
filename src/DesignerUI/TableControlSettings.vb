' Holds the choices, keys and current component for a table control settings form. The list items
' mirror those of the button type form. Ten string constants name the consumer lists of paging
' values, each built from the value name plus -Consumers. The component is kept in one field,
' which the private CurrentComponent property reads and writes.
Imports System.Web.UI.WebControls
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI
    Partial Friend Class TableControlSettings
        Inherits TagBinderBase

        Friend SelectedTableType As String

        Friend Const MinimumIndex As Integer = 0
        Friend Const MaxLength As Integer = 24
        Friend Const DefaultIndex2 As Integer = 0

        ''' <summary>
        ''' Single-string items use their text as value; Range Filter and User Control have values
        ''' without the space.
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

        ''' <summary>
        ''' Each key is a paging value name followed by -Consumers, so CurrentPage becomes
        ''' CurrentPage-Consumers; CurrentPageKey below is the bare name without the suffix.
        ''' </summary>
        Friend Const CurrentPageConsumers As String = "CurrentPage-Consumers"
        Friend Const FirstPageConsumers As String = "FirstPage-Consumers"
        Friend Const LastPageConsumers As String = "LastPage-Consumers"
        Friend Const NextPageConsumers As String = "NextPage-Consumers"
        Friend Const PageSizeConsumers As String = "PageSize-Consumers"
        Friend Const PreviousPageConsumers As String = "PreviousPage-Consumers"
        Friend Const TotalItemsConsumers As String = "TotalItems-Consumers"
        Friend Const TotalPagesConsumers As String = "TotalPages-Consumers"
        Friend Const LastItemConsumers As String = "LastItem-Consumers"
        Friend Const FirstItemConsumers As String = "FirstItem-Consumers"

        Friend Const CurrentPageKey As String = "CurrentPage"

        Friend Component As ComponentDefinition

        Friend Sub New()
            Me.InitializeComponent()
        End Sub

        ''' <summary>
        ''' A plain wrapper over Component: a value set here is seen by direct readers of the field,
        ''' and the other way round.
        ''' </summary>
        Private Property CurrentComponent() As ComponentDefinition
            Get
                Return Component
            End Get
            Set(ByVal value As ComponentDefinition)
                Component = value
            End Set
        End Property

    End Class
End Namespace
