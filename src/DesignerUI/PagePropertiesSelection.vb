Imports GalvaVik.Designer

Namespace DesignerUI

    ''' <summary>
    ''' Shows the panel properties of the predefined page chosen in the page selection step for
    ''' editing. An edit marks the page changed; a changed page is handed to RebuildPage when
    ''' another page takes its place.
    ''' </summary>
    Friend Class PagePropertiesSelection
        Inherits UserControl

        Friend Event RebuildPage(ByVal predefinedPage As PreDefinedPageProperties)

        Private _predefinedPage As PreDefinedPageProperties
        Private _tablePropsList As ArrayList
        Private WithEvents PropertiesGrid As PropertyGrid

        Friend Sub New()
            MyBase.New()
            PropertiesGrid = New PropertyGrid()
            PropertiesGrid.Dock = DockStyle.Fill
            PropertiesGrid.ToolbarVisible = False
            Me.Controls.Add(PropertiesGrid)
        End Sub

        Friend Property PredefinedPage() As PreDefinedPageProperties
            Get
                Return _predefinedPage
            End Get
            Set(ByVal value As PreDefinedPageProperties)
                _predefinedPage = value
            End Set
        End Property

        ''' <summary>The table properties of the page's table.</summary>
        Friend Property TablePropsList() As ArrayList
            Get
                Return _tablePropsList
            End Get
            Set(ByVal value As ArrayList)
                _tablePropsList = value
            End Set
        End Property

        ''' <summary>
        ''' Shows the page (Nothing clears the view); the page already shown is loaded again only
        ''' with forceInitialize. A read-only page is shown but cannot be edited.
        ''' </summary>
        Friend Sub InitializeUI(ByVal page As PreDefinedPageProperties, ByVal tablePropsList As ArrayList, ByVal forceInitialize As Boolean)
            If page IsNot Nothing AndAlso page Is _predefinedPage AndAlso Not forceInitialize Then Return

            If _predefinedPage IsNot Nothing AndAlso _predefinedPage IsNot page AndAlso _predefinedPage.PagePanelProps.Changed Then
                RaiseEvent RebuildPage(_predefinedPage)
            End If

            _predefinedPage = page
            _tablePropsList = tablePropsList
            If page Is Nothing Then
                PropertiesGrid.SelectedObject = Nothing
            Else
                PropertiesGrid.SelectedObject = page.PagePanelProps
                PropertiesGrid.Enabled = Not page.IsReadOnly
            End If
        End Sub

        Private Sub PropertiesGrid_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles PropertiesGrid.PropertyValueChanged
            If _predefinedPage IsNot Nothing Then _predefinedPage.PagePanelProps.Changed = True
        End Sub

    End Class

End Namespace
