' Row control that carries an index, a ProjectSettings model and a PageMenuEntry. Clicks on its
' labels are reported as events whose only argument is the row itself.
Namespace DesignerUI
Partial Friend Class SelectableRowControl

    Friend Event RowSelected As RowSelectedHandler

    Friend Event RowClicked As RowClickedHandler

    Friend Event RowDeselected As RowCheckedHandler

    Friend _rowIndex As Integer
    Friend _rowModel As GalvaVik.Designer.ProjectSettings
    Friend _rowContext As PageMenuEntry

    Friend Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The page-name label and the checkbox are wired here with AddHandler, while the menu-name
        ' label is wired with Handles further down.
        AddHandler PageNameLabel.Click, AddressOf lblPageName_Click
        AddHandler RowSelectionCheckBox.CheckedChanged, AddressOf chkRowSelection_CheckedChanged
    End Sub

    Friend Property RowIndex() As Integer
        Get
            Return _rowIndex
        End Get
        Set(ByVal Value As Integer)
            _rowIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' RowModel has no setter, so it can only be filled through the Friend field _rowModel.
    ''' </summary>
    Friend ReadOnly Property RowModel() As GalvaVik.Designer.ProjectSettings
        Get
            Return _rowModel
        End Get
    End Property

    Friend Property RowContext() As PageMenuEntry
        Get
            Return _rowContext
        End Get
        Set(ByVal Value As PageMenuEntry)
            _rowContext = Value
        End Set
    End Property

    ''' <summary>
    ''' RowClicked passes this row, so one handler can serve every row and read its index, model and
    ''' context.
    ''' </summary>
    Private Sub lblMenuName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNameLabel.Click
        RaiseEvent RowClicked(Me)
    End Sub

    ''' <summary>
    ''' All three delegates share one signature taking the row, which lets a single method handle
    ''' more than one of the events.
    ''' </summary>
    Friend Delegate Sub RowSelectedHandler(ByVal selectedRow As SelectableRowControl)

    Friend Delegate Sub RowClickedHandler(ByVal selectedRow As SelectableRowControl)

    Friend Delegate Sub RowCheckedHandler(ByVal selectedRow As SelectableRowControl)

End Class
End Namespace
