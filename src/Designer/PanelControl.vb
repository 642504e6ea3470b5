' Holds the designer settings of one panel as an object graph that XmlSerializer can read and
' write, with each public property passing straight through to a private field whose initializer
' gives the default. CopyFrom and CopyFieldLabels take settings from another panel, rebuilding
' arrays and the panel header element by element so the two panels share no child controls. The
' Querys array links table fields to controls: AddQuery appends to it, LoadQueries fills it from
' hashtables, and ResetQueries and ClearQueries empty it. The first query's right-side prefix is
' what the parent, child and first-prefix lookups return, and GetPageOption turns ID and PanelPath
' into a settings key.
Namespace Designer

  <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code")> _
  Partial Public Class PanelControl

    ''' <summary>
    ''' A new panel starts with ID 1, which GetPageOption maps to the Parent key; 2 and 4 map to
    ''' Child and Grandparent.
    ''' </summary>
    Private idField As Integer = 1
    Private nameField As String = ""
    Private aboveTableFilterButtonNameField As String = ""
    Private abvTblFilterButtonConsumersField As String = ""
    ''' <summary>
    ''' Array fields start as Nothing, not empty, and CopyFrom leaves them Nothing when the source
    ''' array is Nothing or empty, so readers such as CountAboveTableFilters test for Nothing before
    ''' using Length.
    ''' </summary>
    Private buttonsField() As ButtonControl
    Private buttonGroupNameField As String = ""
    Private causesSaveField As Boolean = False
    Private columnSpanField As Integer = 0
    Private dataSourceField As String = ""
    Private dataSourceArgField As String = ""
    Private defaultSortOrderField As String = ""
    Private editedPanelRegionsField() As EditedRegionsType
    Private fieldLabelsField() As FieldLabelControl
    Private fieldsLayoutField As FieldsLayoutType
    Private fieldValuesField() As FieldValueControl
    Private filtersField() As FilterControl
    Private filterGroupNameField As String = ""
    Private grandTotalGroupField As String = ""
    Private grandTotalTextField As String = ""
    Private grandTotalsField() As GrandTotalControl
    Private hasButtonPaginationBarField As Boolean = True
    Private hasColumnHeadersField As Boolean = True
    Private hasFilterField As Boolean = True
    Private hasGrandTotalsField As Boolean = False
    Private hasPageTotalsField As Boolean = False
    Private hasPaginationField As Boolean = True
    Private hasPanelButtonsField As Boolean = True
    Private hasPanelHeaderField As Boolean = True
    Private hasQueryDefinitionField As Boolean = False
    Private hasRowButtonsField As Boolean = True
    Private hasRowSelectionCheckboxField As Boolean = True
    Private hasSearchField As Boolean = True
    Private hasSortableColumnField As Boolean = True
    Private headerRowNameField As String = ""
    Private hideDataUntilSearchedField As Boolean = False
    Private insideControlField As String = ""
    Private insideItemTemplateField As Boolean = False
    Private isLayoutProformaField As Boolean = False
    Private isPlaceHolderField As Boolean = False
    ''' <summary>
    ''' PageSize is unsigned, so it can never be negative; a new panel starts at 10.
    ''' </summary>
    Private pageSizeField As UInteger = 10
    Private pageTotalsField() As PageTotalControl
    Private pageTotalGroupField As String = ""
    Private pageTotalTextField As String = ""
    ''' <summary>
    ''' Unlike the other string fields, this one has no initializer and starts as Nothing; CopyFrom
    ''' then keeps the target's value when the source panel's Pagination is also Nothing.
    ''' </summary>
    Private paginationField As String
    Private paginationLayoutField As String = "..\Shared\Pagination.html"
    Private panelDataSourceTypeField As String = ""
    Private panelHeaderField As PanelHeader
    Private panelPathField As String = ""
    Private panelStyleField As String = ""
    Private panelTypeField As String = ""
    ''' <summary>
    ''' Querys stays Nothing until AddQuery, LoadQueries, ResetQueries or ClearQueries assigns an
    ''' array, while GetParentControlName and GetChildControlName index its first entry directly.
    ''' </summary>
    Private querysField() As QueryType
    Private queryDefinitionField As QueryDefinitionType
        ''' <summary>
        ''' These two name defaults hold the text "true" rather than an empty string, and CopyFrom
        ''' overwrites them with any source value that is not Nothing.
        ''' </summary>
        Private recordRowNameField As String = "true"
    Private searchControlsField() As PageSearchControl
    Private searchGroupNameField As String = ""
    Private secondarySortOrderField As String = ""
    Private selectRowCheckBoxNameField As String = "true"
    Private tableNameField As String = ""
    ''' <summary>
    ''' These defaults contain the literal text {TABLE_NAME}, and the properties return it
    ''' unchanged.
    ''' </summary>
    Private tabContainerNameField As String = "{TABLE_NAME}TabContainer"
    Private tabPanelNameField As String = "{TABLE_NAME}TabPanel"
    Private toggleAllNameField As String = ""
    Private toolTipField As String = ""
    Private xSLTemplateNameField As String = ""
    Private placeHolderNameField As String = ""
    Private panelsLocationField As PanelsLocationType = PanelsLocationType.None
    Private childDefaultLocationField As PanelsLocationType = PanelsLocationType.None
    Private initialRowDisplayStyleField As InitialRowDisplayStyleType = InitialRowDisplayStyleType.FirstRowExpanded
    Private rowDisplayActionField As RowDisplayActionType = RowDisplayActionType.ExpandSelectedRowAndCollapseOtherRows

    ''' <summary>
    ''' Parent, TabContainersList and TabPanelsList are not touched by CopyFrom, so a copied panel
    ''' keeps its own values for them.
    ''' </summary>
    Private parentField As ParentControl
    Private tabContainersListField() As TabContainer
    Private tabPanelsListField() As TabPanel

    Public Property ID() As Integer
      Get
        Return idField
      End Get
      Set(ByVal value As Integer)
        idField = value
      End Set
    End Property

    Public Property Name() As String
      Get
        Return nameField
      End Get
      Set(ByVal value As String)
        nameField = value
      End Set
    End Property

    Public Property AboveTableFilterButtonName() As String
      Get
        Return aboveTableFilterButtonNameField
      End Get
      Set(ByVal value As String)
        aboveTableFilterButtonNameField = value
      End Set
    End Property

    Public Property AbvTblFilterButtonConsumers() As String
      Get
        Return abvTblFilterButtonConsumersField
      End Get
      Set(ByVal value As String)
        abvTblFilterButtonConsumersField = value
      End Set
    End Property

    ''' <summary>
    ''' XmlArrayItem names each child element Button inside the Buttons wrapper element; with
    ''' IsNullable False, XmlSerializer writes no nil element for an item that is Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Button", IsNullable:=False)> _
    Public Property Buttons() As ButtonControl()
      Get
        Return buttonsField
      End Get
      Set(ByVal value As ButtonControl())
        buttonsField = value
      End Set
    End Property

    Public Property ButtonGroupName() As String
      Get
        Return buttonGroupNameField
      End Get
      Set(ByVal value As String)
        buttonGroupNameField = value
      End Set
    End Property

    Public Property CausesSave() As Boolean
      Get
        Return causesSaveField
      End Get
      Set(ByVal value As Boolean)
        causesSaveField = value
      End Set
    End Property

    Public Property ColumnSpan() As Integer
      Get
        Return columnSpanField
      End Get
      Set(ByVal value As Integer)
        columnSpanField = value
      End Set
    End Property

    Public Property DataSource() As String
      Get
        Return dataSourceField
      End Get
      Set(ByVal value As String)
        dataSourceField = value
      End Set
    End Property

    Public Property DataSourceArg() As String
      Get
        Return dataSourceArgField
      End Get
      Set(ByVal value As String)
        dataSourceArgField = value
      End Set
    End Property

    ''' <summary>
    ''' With DefaultValue "", XmlSerializer omits this element when the value is an empty string,
    ''' and when reading a document without it the field keeps its "" initializer.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute("")> _
    Public Property DefaultSortOrder() As String
      Get
        Return defaultSortOrderField
      End Get
      Set(ByVal value As String)
        defaultSortOrderField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("EditedRegion", IsNullable:=False)> _
    Public Property EditedPanelRegions() As EditedRegionsType()
      Get
        Return editedPanelRegionsField
      End Get
      Set(ByVal value As EditedRegionsType())
        editedPanelRegionsField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("FieldLabel", IsNullable:=False)> _
    Public Property FieldLabels() As FieldLabelControl()
      Get
        Return fieldLabelsField
      End Get
      Set(ByVal value As FieldLabelControl())
        fieldLabelsField = value
      End Set
    End Property

    Public Property FieldsLayout() As FieldsLayoutType
      Get
        Return fieldsLayoutField
      End Get
      Set(ByVal value As FieldsLayoutType)
        fieldsLayoutField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("FieldValue", IsNullable:=False)> _
    Public Property FieldValues() As FieldValueControl()
      Get
        Return fieldValuesField
      End Get
      Set(ByVal value As FieldValueControl())
        fieldValuesField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("Filter", IsNullable:=False)> _
    Public Property Filters() As FilterControl()
      Get
        Return filtersField
      End Get
      Set(ByVal value As FilterControl())
        filtersField = value
      End Set
    End Property

    Public Property FilterGroupName() As String
      Get
        Return filterGroupNameField
      End Get
      Set(ByVal value As String)
        filterGroupNameField = value
      End Set
    End Property

    Public Property GrandTotalGroup() As String
      Get
        Return grandTotalGroupField
      End Get
      Set(ByVal value As String)
        grandTotalGroupField = value
      End Set
    End Property

    Public Property GrandTotalText() As String
      Get
        Return grandTotalTextField
      End Get
      Set(ByVal value As String)
        grandTotalTextField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("GrandTotal", IsNullable:=False)> _
    Public Property GrandTotals() As GrandTotalControl()
      Get
        Return grandTotalsField
      End Get
      Set(ByVal value As GrandTotalControl())
        grandTotalsField = value
      End Set
    End Property

    Public Property HasButtonPaginationBar() As Boolean
      Get
        Return hasButtonPaginationBarField
      End Get
      Set(ByVal value As Boolean)
        hasButtonPaginationBarField = value
      End Set
    End Property

    Public Property HasColumnHeaders() As Boolean
      Get
        Return hasColumnHeadersField
      End Get
      Set(ByVal value As Boolean)
        hasColumnHeadersField = value
      End Set
    End Property

    Public Property HasFilter() As Boolean
      Get
        Return hasFilterField
      End Get
      Set(ByVal value As Boolean)
        hasFilterField = value
      End Set
    End Property

    Public Property HasGrandTotals() As Boolean
      Get
        Return hasGrandTotalsField
      End Get
      Set(ByVal value As Boolean)
        hasGrandTotalsField = value
      End Set
    End Property

    Public Property HasPageTotals() As Boolean
      Get
        Return hasPageTotalsField
      End Get
      Set(ByVal value As Boolean)
        hasPageTotalsField = value
      End Set
    End Property

    Public Property HasPagination() As Boolean
      Get
        Return hasPaginationField
      End Get
      Set(ByVal value As Boolean)
        hasPaginationField = value
      End Set
    End Property

    Public Property HasPanelButtons() As Boolean
      Get
        Return hasPanelButtonsField
      End Get
      Set(ByVal value As Boolean)
        hasPanelButtonsField = value
      End Set
    End Property

    Public Property HasPanelHeader() As Boolean
      Get
        Return hasPanelHeaderField
      End Get
      Set(ByVal value As Boolean)
        hasPanelHeaderField = value
      End Set
    End Property

    Public Property HasQueryDefinition() As Boolean
      Get
        Return hasQueryDefinitionField
      End Get
      Set(ByVal value As Boolean)
        hasQueryDefinitionField = value
      End Set
    End Property

    Public Property HasRowButtons() As Boolean
      Get
        Return hasRowButtonsField
      End Get
      Set(ByVal value As Boolean)
        hasRowButtonsField = value
      End Set
    End Property

    Public Property HasRowSelectionCheckbox() As Boolean
      Get
        Return hasRowSelectionCheckboxField
      End Get
      Set(ByVal value As Boolean)
        hasRowSelectionCheckboxField = value
      End Set
    End Property

    Public Property HasSearch() As Boolean
      Get
        Return hasSearchField
      End Get
      Set(ByVal value As Boolean)
        hasSearchField = value
      End Set
    End Property

    Public Property HasSortableColumn() As Boolean
      Get
        Return hasSortableColumnField
      End Get
      Set(ByVal value As Boolean)
        hasSortableColumnField = value
      End Set
    End Property

    Public Property HeaderRowName() As String
      Get
        Return headerRowNameField
      End Get
      Set(ByVal value As String)
        headerRowNameField = value
      End Set
    End Property

    Public Property HideDataUntilSearched() As Boolean
      Get
        Return hideDataUntilSearchedField
      End Get
      Set(ByVal value As Boolean)
        hideDataUntilSearchedField = value
      End Set
    End Property

    Public Property InsideControl() As String
      Get
        Return insideControlField
      End Get
      Set(ByVal value As String)
        insideControlField = value
      End Set
    End Property

    Public Property InsideItemTemplate() As Boolean
      Get
        Return insideItemTemplateField
      End Get
      Set(ByVal value As Boolean)
        insideItemTemplateField = value
      End Set
    End Property

    Public Property IsLayoutProforma() As Boolean
      Get
        Return isLayoutProformaField
      End Get
      Set(ByVal value As Boolean)
        isLayoutProformaField = value
      End Set
    End Property

    Public Property IsPlaceHolder() As Boolean
      Get
        Return isPlaceHolderField
      End Get
      Set(ByVal value As Boolean)
        isPlaceHolderField = value
      End Set
    End Property

    Public Property PageSize() As UInteger
      Get
        Return pageSizeField
      End Get
      Set(ByVal value As UInteger)
        pageSizeField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("PageTotal", IsNullable:=False)> _
    Public Property PageTotals() As PageTotalControl()
      Get
        Return pageTotalsField
      End Get
      Set(ByVal value As PageTotalControl())
        pageTotalsField = value
      End Set
    End Property

    Public Property PageTotalGroup() As String
      Get
        Return pageTotalGroupField
      End Get
      Set(ByVal value As String)
        pageTotalGroupField = value
      End Set
    End Property

    Public Property PageTotalText() As String
      Get
        Return pageTotalTextField
      End Get
      Set(ByVal value As String)
        pageTotalTextField = value
      End Set
    End Property

    Public Property Pagination() As String
      Get
        Return paginationField
      End Get
      Set(ByVal value As String)
        paginationField = value
      End Set
    End Property

    Public Property PaginationLayout() As String
      Get
        Return paginationLayoutField
      End Get
      Set(ByVal value As String)
        paginationLayoutField = value
      End Set
    End Property

    Public Property PanelDataSourceType() As String
      Get
        Return panelDataSourceTypeField
      End Get
      Set(ByVal value As String)
        panelDataSourceTypeField = value
      End Set
    End Property

    Public Property PanelHeader() As PanelHeader
      Get
        Return panelHeaderField
      End Get
      Set(ByVal value As PanelHeader)
        panelHeaderField = value
      End Set
    End Property

    Public Property PanelPath() As String
      Get
        Return panelPathField
      End Get
      Set(ByVal value As String)
        panelPathField = value
      End Set
    End Property

    Public Property PanelStyle() As String
      Get
        Return panelStyleField
      End Get
      Set(ByVal value As String)
        panelStyleField = value
      End Set
    End Property

    Public Property PanelType() As String
      Get
        Return panelTypeField
      End Get
      Set(ByVal value As String)
        panelTypeField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("Query", IsNullable:=False)> _
    Public Property Querys() As QueryType()
      Get
        Return querysField
      End Get
      Set(ByVal value As QueryType())
        querysField = value
      End Set
    End Property

    Public Property QueryDefinition() As QueryDefinitionType
      Get
        Return queryDefinitionField
      End Get
      Set(ByVal value As QueryDefinitionType)
        queryDefinitionField = value
      End Set
    End Property

    Public Property RecordRowName() As String
      Get
        Return recordRowNameField
      End Get
      Set(ByVal value As String)
        recordRowNameField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("Search", IsNullable:=False)> _
    Public Property SearchControls() As PageSearchControl()
      Get
        Return searchControlsField
      End Get
      Set(ByVal value As PageSearchControl())
        searchControlsField = value
      End Set
    End Property

    Public Property SearchGroupName() As String
      Get
        Return searchGroupNameField
      End Get
      Set(ByVal value As String)
        searchGroupNameField = value
      End Set
    End Property

    ''' <summary>
    ''' Same DefaultValue rule as DefaultSortOrder: an empty SecondarySortOrder is not written out.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute("")> _
    Public Property SecondarySortOrder() As String
      Get
        Return secondarySortOrderField
      End Get
      Set(ByVal value As String)
        secondarySortOrderField = value
      End Set
    End Property

    Public Property SelectRowCheckBoxName() As String
      Get
        Return selectRowCheckBoxNameField
      End Get
      Set(ByVal value As String)
        selectRowCheckBoxNameField = value
      End Set
    End Property

    Public Property TableName() As String
      Get
        Return tableNameField
      End Get
      Set(ByVal value As String)
        tableNameField = value
      End Set
    End Property

    Public Property TabContainerName() As String
      Get
        Return tabContainerNameField
      End Get
      Set(ByVal value As String)
        tabContainerNameField = value
      End Set
    End Property

    Public Property TabPanelName() As String
      Get
        Return tabPanelNameField
      End Get
      Set(ByVal value As String)
        tabPanelNameField = value
      End Set
    End Property

    Public Property ToggleAllName() As String
      Get
        Return toggleAllNameField
      End Get
      Set(ByVal value As String)
        toggleAllNameField = value
      End Set
    End Property

    Public Property ToolTip() As String
      Get
        Return toolTipField
      End Get
      Set(ByVal value As String)
        toolTipField = value
      End Set
    End Property

    Public Property XSLTemplateName() As String
      Get
        Return xSLTemplateNameField
      End Get
      Set(ByVal value As String)
        xSLTemplateNameField = value
      End Set
    End Property

    Public Property PlaceHolderName() As String
      Get
        Return placeHolderNameField
      End Get
      Set(ByVal value As String)
        placeHolderNameField = value
      End Set
    End Property

    ''' <summary>
    ''' XmlSerializer decides whether to omit this element by comparing with this declared
    ''' DefaultValue, which is separate from the None set by the field initializer.
    ''' </summary>
    <System.ComponentModel.DefaultValueAttribute(5)> _
    Public Property PanelsLocation() As PanelsLocationType
      Get
        Return panelsLocationField
      End Get
      Set(ByVal value As PanelsLocationType)
        panelsLocationField = value
      End Set
    End Property

    Public Property ChildDefaultLocation() As PanelsLocationType
      Get
        Return childDefaultLocationField
      End Get
      Set(ByVal value As PanelsLocationType)
        childDefaultLocationField = value
      End Set
    End Property

    Public Property InitialRowDisplayStyle() As InitialRowDisplayStyleType
      Get
        Return initialRowDisplayStyleField
      End Get
      Set(ByVal value As InitialRowDisplayStyleType)
        initialRowDisplayStyleField = value
      End Set
    End Property

    Public Property RowDisplayAction() As RowDisplayActionType
      Get
        Return rowDisplayActionField
      End Get
      Set(ByVal value As RowDisplayActionType)
        rowDisplayActionField = value
      End Set
    End Property

    Public Property Parent() As ParentControl
      Get
        Return parentField
      End Get
      Set(ByVal value As ParentControl)
        parentField = value
      End Set
    End Property

    ''' <summary>
    ''' Each TabContainer is written as a TabContainers element inside the TabContainersList
    ''' wrapper, and TabPanelsList below follows the same pattern.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("TabContainers", IsNullable:=False)> _
    Public Property TabContainersList() As TabContainer()
      Get
        Return tabContainersListField
      End Get
      Set(ByVal value As TabContainer())
        tabContainersListField = value
      End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("TabPanels", IsNullable:=False)> _
    Public Property TabPanelsList() As TabPanel()
      Get
        Return tabPanelsListField
      End Get
      Set(ByVal value As TabPanel())
        tabPanelsListField = value
      End Set
    End Property
        
    ''' <summary>
    ''' Copies settings from additional onto this panel and returns at once when additional is
    ''' Nothing. A string overwrites the target only when the source value is not Nothing, so
    ''' Nothing keeps the target's value while an empty string replaces it. Value-type members such
    ''' as Booleans, ColumnSpan, PageSize and the enums are always copied, because IsNothing on a
    ''' value type is False. ID, CausesSave, EditedPanelRegions, HasGrandTotals, HasPageTotals, the
    ''' total groups and texts, QueryDefinition, Parent and the tab lists are not copied here.
    ''' </summary>
    Friend Sub CopyFrom(ByVal additional As PanelControl)
      If (IsNothing(additional)) Then
        Return
      End If
      Dim tempAboveTableFilterButtonName As String = additional.AboveTableFilterButtonName
      If (Not IsNothing(tempAboveTableFilterButtonName)) Then Me.AboveTableFilterButtonName = tempAboveTableFilterButtonName
      Dim tempAbvTblFilterButtonConsumers As String = additional.AbvTblFilterButtonConsumers
      If (Not IsNothing(tempAbvTblFilterButtonConsumers)) Then Me.AbvTblFilterButtonConsumers = tempAbvTblFilterButtonConsumers
      Dim tempButtonGroupName As String = additional.ButtonGroupName
      If (Not IsNothing(tempButtonGroupName)) Then Me.ButtonGroupName = tempButtonGroupName
      ' The target array is cleared first, so an empty or Nothing source leaves Buttons as
      ' Nothing, rather than keeping the old entries or becoming a zero-length array.
      Me.Buttons = Nothing
            If (Not IsNothing(additional.Buttons) AndAlso additional.Buttons.Length > 0) Then
                ' Each element is a new ButtonControl filled through its own CopyFrom, so the two
                ' panels hold separate ButtonControl instances and replacing an element in one
                ' does not affect the other.
                Me.Buttons = DirectCast(Array.CreateInstance(GetType(ButtonControl), additional.Buttons.Length), ButtonControl())
                Dim i As Integer
                For i = 0 To additional.Buttons.Length - 1
                    Me.Buttons(i) = New ButtonControl
                    Me.Buttons(i).CopyFrom(additional.Buttons(i))
                Next i
            End If
            Dim tempColumnSpan As Integer = additional.ColumnSpan
      ' tempColumnSpan is an Integer, so this test always passes and ColumnSpan is always taken
      ' from additional, 0 included.
      If (Not IsNothing(tempColumnSpan)) Then Me.ColumnSpan = tempColumnSpan
      Dim tempDataSource As String = additional.DataSource
      If (Not IsNothing(tempDataSource)) Then Me.DataSource = tempDataSource
      Dim tempDataSourceArg As String = additional.DataSourceArg
      If (Not IsNothing(tempDataSourceArg)) Then Me.DataSourceArg = tempDataSourceArg
      Dim tempDefaultSortOrder As String = additional.DefaultSortOrder
      If (Not IsNothing(tempDefaultSortOrder)) Then Me.DefaultSortOrder = tempDefaultSortOrder
      ' FieldLabels, FieldValues, Filters, GrandTotals, PageTotals and SearchControls follow the
      ' same clear-then-rebuild pattern as Buttons.
      Me.FieldLabels = Nothing
            If (Not IsNothing(additional.FieldLabels) AndAlso additional.FieldLabels.Length > 0) Then
                Me.FieldLabels = DirectCast(Array.CreateInstance(GetType(FieldLabelControl), additional.FieldLabels.Length), FieldLabelControl())
                Dim i As Integer
                For i = 0 To additional.FieldLabels.Length - 1
                    Me.FieldLabels(i) = New FieldLabelControl
                    Me.FieldLabels(i).CopyFrom(additional.FieldLabels(i))
                Next i
            End If
            Me.FieldValues = Nothing
            If (Not IsNothing(additional.FieldValues) AndAlso additional.FieldValues.Length > 0) Then
                Me.FieldValues = DirectCast(Array.CreateInstance(GetType(FieldValueControl), additional.FieldValues.Length), FieldValueControl())
                Dim i As Integer
                For i = 0 To additional.FieldValues.Length - 1
                    Me.FieldValues(i) = New FieldValueControl
                    Me.FieldValues(i).CopyFrom(additional.FieldValues(i))
                Next i
            End If
            Dim tempFieldsLayout As FieldsLayoutType = additional.FieldsLayout
      If (Not IsNothing(tempFieldsLayout)) Then Me.FieldsLayout = tempFieldsLayout
      Dim tempFilterGroupName As String = additional.FilterGroupName
      If (Not IsNothing(tempFilterGroupName)) Then Me.FilterGroupName = tempFilterGroupName
      Dim tempHasFilter As Boolean = additional.HasFilter
      ' HasFilter and Filters are copied independently: a source with HasFilter False still has
      ' its Filters copied, and the two counting methods then report zero for this panel.
      If (Not IsNothing(tempHasFilter)) Then Me.HasFilter = tempHasFilter
      Me.Filters = Nothing
            If (Not IsNothing(additional.Filters) AndAlso additional.Filters.Length > 0) Then
                Me.Filters = DirectCast(Array.CreateInstance(GetType(FilterControl), additional.Filters.Length), FilterControl())
                Dim i As Integer
                For i = 0 To additional.Filters.Length - 1
                    Me.Filters(i) = New FilterControl
                    Me.Filters(i).CopyFrom(additional.Filters(i))
                Next i
            End If
            Me.GrandTotals = Nothing
            If (Not IsNothing(additional.GrandTotals) AndAlso additional.GrandTotals.Length > 0) Then
                Me.GrandTotals = DirectCast(Array.CreateInstance(GetType(GrandTotalControl), additional.GrandTotals.Length), GrandTotalControl())
                Dim i As Integer
                For i = 0 To additional.GrandTotals.Length - 1
                    Me.GrandTotals(i) = New GrandTotalControl
                    Me.GrandTotals(i).CopyFrom(additional.GrandTotals(i))
                Next i
            End If
            Dim tempHasButtonPaginationBar As Boolean = additional.HasButtonPaginationBar
      If (Not IsNothing(tempHasButtonPaginationBar)) Then Me.HasButtonPaginationBar = tempHasButtonPaginationBar
      Dim tempHasColumnHeaders As Boolean = additional.HasColumnHeaders
      If (Not IsNothing(tempHasColumnHeaders)) Then Me.HasColumnHeaders = tempHasColumnHeaders
      Dim tempHasPagination As Boolean = additional.HasPagination
      If (Not IsNothing(tempHasPagination)) Then Me.HasPagination = tempHasPagination
      Dim tempHasPanelButtons As Boolean = additional.HasPanelButtons
      If (Not IsNothing(tempHasPanelButtons)) Then Me.HasPanelButtons = tempHasPanelButtons
      Dim tempHasPanelHeader As Boolean = additional.HasPanelHeader
      If (Not IsNothing(tempHasPanelHeader)) Then Me.HasPanelHeader = tempHasPanelHeader
      Dim tempHasRowSelectionCheckbox As Boolean = additional.HasRowSelectionCheckbox
      If (Not IsNothing(tempHasRowSelectionCheckbox)) Then Me.HasRowSelectionCheckbox = tempHasRowSelectionCheckbox
      Dim tempHasSearch As Boolean = additional.HasSearch
      If (Not IsNothing(tempHasSearch)) Then Me.HasSearch = tempHasSearch
      Dim tempHasSortableColumn As Boolean = additional.HasSortableColumn
      If (Not IsNothing(tempHasSortableColumn)) Then Me.HasSortableColumn = tempHasSortableColumn
      Dim tempHeaderRowName As String = additional.HeaderRowName
      If (Not IsNothing(tempHeaderRowName)) Then Me.HeaderRowName = tempHeaderRowName
      Dim tempInsideControl As String = additional.InsideControl
      If (Not IsNothing(tempInsideControl)) Then Me.InsideControl = tempInsideControl
      Dim tempInsideItemTemplate As Boolean = additional.InsideItemTemplate
      If (Not IsNothing(tempInsideItemTemplate)) Then Me.InsideItemTemplate = tempInsideItemTemplate
      Dim tempName As String = additional.Name
      If (Not IsNothing(tempName)) Then Me.Name = tempName
      Dim tempToolTip As String = additional.ToolTip
      If (Not IsNothing(tempToolTip)) Then Me.ToolTip = tempToolTip
      Dim tempPageSize As UInteger = additional.PageSize
      If (Not IsNothing(tempPageSize)) Then Me.PageSize = tempPageSize
      Me.PageTotals = Nothing
            If (Not IsNothing(additional.PageTotals) AndAlso additional.PageTotals.Length > 0) Then
                Me.PageTotals = DirectCast(Array.CreateInstance(GetType(PageTotalControl), additional.PageTotals.Length), PageTotalControl())
                Dim i As Integer
                For i = 0 To additional.PageTotals.Length - 1
                    Me.PageTotals(i) = New PageTotalControl
                    Me.PageTotals(i).CopyFrom(additional.PageTotals(i))
                Next i
            End If
            Dim tempPagination As String = additional.Pagination
      If (Not IsNothing(tempPagination)) Then Me.Pagination = tempPagination
      Dim tempPaginationLayout As String = additional.PaginationLayout
      If (Not IsNothing(tempPaginationLayout)) Then Me.PaginationLayout = tempPaginationLayout
      ' PanelHeader is cleared and then, only when the source has one, rebuilt as a new
      ' PanelHeader through its CopyFrom, so copying from a panel without a header removes this
      ' panel's header.
      Me.PanelHeader = Nothing
            Dim tempPanelHeader As PanelHeader = additional.PanelHeader
            If (Not IsNothing(tempPanelHeader)) Then
                tempPanelHeader = New PanelHeader
                tempPanelHeader.CopyFrom(additional.PanelHeader)
                Me.PanelHeader = tempPanelHeader
            End If
      Dim tempPanelPath As String = additional.PanelPath
      If (Not IsNothing(tempPanelPath)) Then Me.PanelPath = tempPanelPath
      Dim tempPanelStyle As String = additional.PanelStyle
      If (Not IsNothing(tempPanelStyle)) Then Me.PanelStyle = tempPanelStyle
      Dim tempPanelType As String = additional.PanelType
      If (Not IsNothing(tempPanelType)) Then Me.PanelType = tempPanelType
      ' A Nothing TableName is treated like an empty one here, because VB string equality counts
      ' Nothing as "". SetQuery receives the source's parent name and filter, and it runs before
      ' TableName is copied further down, so during that call Me.TableName still holds this
      ' panel's previous value.
      If (additional.TableName <> "") Then
        Me.SetQuery(additional.GetParentControlName(), additional.GetParentFilter())
      End If
      Dim tempRecordName As String = additional.RecordRowName
      If (Not IsNothing(tempRecordName)) Then Me.RecordRowName = tempRecordName
      Me.SearchControls = Nothing
            If (Not IsNothing(additional.SearchControls) AndAlso additional.SearchControls.Length > 0) Then
                Me.SearchControls = DirectCast(Array.CreateInstance(GetType(PageSearchControl), additional.SearchControls.Length), PageSearchControl())
                Dim i As Integer
                For i = 0 To additional.SearchControls.Length - 1
                    Me.SearchControls(i) = New PageSearchControl
                    Me.SearchControls(i).CopyFrom(additional.SearchControls(i))
                Next i
            End If
            Dim tempSearchGroupName As String = additional.SearchGroupName
      If (Not IsNothing(tempSearchGroupName)) Then Me.SearchGroupName = tempSearchGroupName
      Dim tempSortOrder As String = additional.SecondarySortOrder
      If (Not IsNothing(tempSortOrder)) Then Me.SecondarySortOrder = tempSortOrder
      Dim tempSelectRowCheckBox As String = additional.SelectRowCheckBoxName
      If (Not IsNothing(tempSelectRowCheckBox)) Then Me.SelectRowCheckBoxName = tempSelectRowCheckBox
      Dim tempTableName As String = additional.TableName
      If (Not IsNothing(tempTableName)) Then Me.TableName = tempTableName
      Dim tempToggleAllName As String = additional.ToggleAllName
      If (Not IsNothing(tempToggleAllName)) Then Me.ToggleAllName = tempToggleAllName
      ' LayoutDef is assigned directly from the source instead of being rebuilt through a CopyFrom
      ' as PanelHeader is, and a Nothing source value keeps this panel's layout.
      If (Not IsNothing(additional.LayoutDef)) Then Me.LayoutDef = additional.LayoutDef
      Dim tempXSLTemplateName As String = additional.XSLTemplateName
      If (Not IsNothing(tempXSLTemplateName)) Then Me.XSLTemplateName = tempXSLTemplateName
      Dim tempPanelsLocation As PanelsLocationType = additional.PanelsLocation
      If (Not IsNothing(tempPanelsLocation)) Then Me.PanelsLocation = tempPanelsLocation
      Dim tempChildDefaultLocation As PanelsLocationType = additional.ChildDefaultLocation
      If (Not IsNothing(tempChildDefaultLocation)) Then Me.ChildDefaultLocation = tempChildDefaultLocation
      Dim tempRowDisplayAction As RowDisplayActionType = additional.RowDisplayAction
      If (Not IsNothing(tempRowDisplayAction)) Then Me.RowDisplayAction = tempRowDisplayAction
      Dim tempInitialRowDisplayStyleField As InitialRowDisplayStyleType = additional.InitialRowDisplayStyle
      If (Not IsNothing(tempInitialRowDisplayStyleField)) Then Me.InitialRowDisplayStyle = tempInitialRowDisplayStyleField
        End Sub

    ''' <summary>
    ''' Replaces FieldLabels with copies of the given labels, each copied into a new
    ''' FieldLabelControl. Unlike CopyFrom, an empty input yields a zero-length array rather than
    ''' Nothing, while a Nothing input leaves FieldLabels as Nothing.
    ''' </summary>
    Friend Sub CopyFieldLabels(ByVal additional() As FieldLabelControl)
      Me.FieldLabels = Nothing
      If (IsNothing(additional)) Then
        Return
      End If

      Me.FieldLabels = DirectCast(Array.CreateInstance(GetType(FieldLabelControl), additional.Length), FieldLabelControl())
      ' Returning here keeps the zero-length array created on the line above.
      If (additional.Length <= 0) Then Return
      Dim i As Integer
      Dim fieldLabel As FieldLabelControl
      For i = 0 To additional.Length - 1
        fieldLabel = New FieldLabelControl()
        fieldLabel.CopyFrom(additional(i))
        Me.FieldLabels(i) = fieldLabel
      Next i
    End Sub

    ''' <summary>
    ''' Because IsNullable is True, XmlSerializer writes a Nothing LayoutDef as an element marked
    ''' xsi:nil instead of leaving it out.
    ''' </summary>
    Private layoutDefField As LayoutDefinition
    <System.Xml.Serialization.XmlElementAttribute("LayoutDef", IsNullable:=True)> Public Property LayoutDef() As LayoutDefinition
      Get
        Return layoutDefField
      End Get
      Set(ByVal value As LayoutDefinition)
        layoutDefField = value
      End Set
    End Property

    ''' <summary>
    ''' Maps an operator string to its XML token. The six comparison symbols pass through unchanged,
    ''' and the word forms become short tokens; for example, "IS NOT NULL" gives "!null" and "LIKE
    ''' END_WITH" gives "endsWith". Any other text, such as "&lt;&gt;" or an empty string, throws
    ''' ArgumentException with the operator in the message.
    ''' </summary>
    Private Function ConvertToXmlOperatorType(ByVal value As String) As String
            Select Case value
                Case "="
                    Return value
                Case "<"
                    Return value
                Case "<="
                    Return value
                Case ">"
                    Return value
                Case "!="
                    Return value
                Case ">="
                    Return value
                Case "IS NULL"
                    Return "null"
                Case "IS NOT NULL"
                    Return "!null"
                Case "contains"
                    Return "contains"
                Case "does not contain"
                    Return "!contains"
                Case "LIKE START_WITH"
                    Return "startsWith"
                Case "LIKE END_WITH"
                    Return "endsWith"
                Case "LIKE"
                    Return "like"
                Case "NOT LIKE"
                    Return "!like"
                Case Else
                    Throw New ArgumentException("Operator " + value + " is not yet supported in ConvertToXmlOperatorType")
            End Select
        End Function

    ''' <summary>
    ''' True only when TableName is not empty and GetParentControlName returns a non-empty name; a
    ''' Nothing TableName counts as empty in VB string comparison. GetParentControlName may be
    ''' evaluated twice, and each call reads Querys(0) whenever GetParentFilter is not empty.
    ''' </summary>
    Public Function HasParentControl() As Boolean
      If (Me.TableName = "") OrElse IsNothing(Me.GetParentControlName()) OrElse Me.GetParentControlName() = "" Then
        Return False
      End If
      Return True
    End Function

    ''' <summary>
    ''' Holds only the result of the last GetParentControlName call, which overwrites it every time
    ''' before returning it.
    ''' </summary>
    Private _parentControlName As String = Nothing
    Private _parentIdField As String = Nothing
    ''' <summary>
    ''' Returns "" when GetParentFilter returns an empty string or Nothing. Otherwise it returns the
    ''' right-side prefix of the first query, which AddQuery stores as the control name. Querys must
    ''' hold at least one entry whenever the filter is not empty.
    ''' </summary>
    Public Function GetParentControlName() As String
      If Me.GetParentFilter() = "" Then
        _parentControlName = ""
      Else
        _parentControlName = (Me.Querys(0)).RightQueryContent.Prefix
      End If
      Return _parentControlName
    End Function

    ''' <summary>
    ''' Appends one query per Hashtable in field to the existing Querys without clearing them first,
    ''' so call ResetQueries or ClearQueries beforehand to replace them. Each Hashtable needs
    ''' ForeignKeyName, LeftQueryContent and RightQueryContent keys, and each content Hashtable
    ''' needs Prefix, Suffix and Type; a missing key yields Nothing, and the ToString call then
    ''' throws. A Nothing or empty list leaves Querys as it was.
    ''' </summary>
    Public Sub LoadQueries(ByVal field As ArrayList)
      If (field Is Nothing OrElse field.Count <= 0) Then
        Return
      End If

      Dim tempQuery(field.Count - 1) As QueryType
      Dim i As Integer
      For i = 0 To field.Count - 1
        ' DirectCast requires each entry to be a Hashtable, and any other object throws
        ' InvalidCastException.
        Dim fk As Collections.Hashtable = DirectCast(field(i), Collections.Hashtable)
        Dim Name As String = fk.Item("ForeignKeyName").ToString()
        Dim leftContent As Collections.Hashtable = DirectCast(fk.Item("LeftQueryContent"), Collections.Hashtable)
        Dim leftFieldName As String = leftContent.Item("Prefix").ToString()
        Dim leftFieldSuffix As String = leftContent.Item("Suffix").ToString()
        ' Type is parsed with case ignored, so "tablefield" and "TableField" both succeed, while a
        ' name that is not a QueryContentTypeType member throws ArgumentException. The parsed
        ' value is passed on, but AddQuery stores fixed types regardless.
        Dim leftQueryType As QueryContentTypeType = CType([Enum].Parse(GetType(QueryContentTypeType), leftContent.Item("Type").ToString(), True), QueryContentTypeType)
        Dim rightContent As Collections.Hashtable = DirectCast(fk.Item("RightQueryContent"), Collections.Hashtable)
        Dim rightFieldName As String = rightContent.Item("Prefix").ToString()
        Dim rightFieldSuffix As String = rightContent.Item("Suffix").ToString()
        Dim rightQueryType As QueryContentTypeType = CType([Enum].Parse(GetType(QueryContentTypeType), rightContent.Item("Type").ToString(), True), QueryContentTypeType)
        AddQuery(leftQueryType, leftFieldName, leftFieldSuffix, rightQueryType, rightFieldName, rightFieldSuffix, Name)
      Next i
    End Sub

    ''' <summary>
    ''' Dim with an upper bound of -1 creates a zero-length array, so Querys becomes empty rather
    ''' than Nothing; HasQueries then returns False, and AddQuery can append to it.
    ''' </summary>
    Public Sub ResetQueries()
      Dim tempQuery(-1) As QueryType
      Me.Querys = tempQuery
    End Sub

    ''' <summary>
    ''' Mirrors HasParentControl but tests GetChildControlName, which reads the same first query's
    ''' right-side prefix, so when both filters are non-empty the parent and child names are the
    ''' same string.
    ''' </summary>
    Public Function HasChildControl() As Boolean
      If (Me.TableName = "") OrElse IsNothing(Me.GetChildControlName()) OrElse Me.GetChildControlName() = "" Then
        Return False
      End If
      Return True
    End Function

    ''' <summary>
    ''' Like _parentControlName, this holds only the last result of GetChildControlName.
    ''' </summary>
    Private _childControlName As String = Nothing
    Private _childIdField As String = Nothing
    ''' <summary>
    ''' Returns "" when GetChildFilter returns an empty string or Nothing, and otherwise
    ''' Querys(0).RightQueryContent.Prefix, so Querys must hold an entry whenever the child filter
    ''' is not empty.
    ''' </summary>
    Public Function GetChildControlName() As String
      If GetChildFilter() = "" Then
        _childControlName = ""
      Else
        _childControlName = (Me.Querys(0)).RightQueryContent.Prefix
      End If
      Return _childControlName
    End Function

    ''' <summary>
    ''' Appends one query linking a table field to a control. The left side is always stored as
    ''' TableField and the right side always as Control, whatever types are passed in. When Querys
    ''' is Nothing, as on a new panel, it starts from the empty array that ResetQueries leaves.
    ''' </summary>
    Public Sub AddQuery(ByVal LeftControlType As QueryContentTypeType, ByVal LeftTableOrControlName As String, ByVal LeftFieldOrControlSuffix As String, ByVal RightFilterType As QueryContentTypeType, ByVal RightFilterControlName As String, ByVal RightFilterSuffix As String, ByVal ForeignKeyName As String)
      ' Starting from an empty array gives the ArrayList constructor below a real collection to
      ' copy, since that constructor throws on Nothing.
      If (IsNothing(Me.Querys)) Then Me.ResetQueries()
      ' The list copies the current queries, the new one is appended, and ToArray builds a new
      ' array one longer. Querys then points to that new array, so an array reference taken
      ' earlier does not show the added query. Example: two queries in, three out, with the new
      ' one at index 2.
      Dim tempQuery As ArrayList = New ArrayList(Me.Querys)
      Dim qmQuery As New QueryType
      Dim leftQueryContent As New QueryContentType
      leftQueryContent.Type = QueryContentTypeType.TableField
      leftQueryContent.Prefix = LeftTableOrControlName
      leftQueryContent.Suffix = LeftFieldOrControlSuffix

      Dim rightQueryContent As New QueryContentType
      rightQueryContent.Type = QueryContentTypeType.Control
      rightQueryContent.Prefix = RightFilterControlName
      rightQueryContent.Suffix = RightFilterSuffix

      qmQuery.LeftQueryContent = leftQueryContent
      qmQuery.RightQueryContent = rightQueryContent
      qmQuery.ForeignKeyName = ForeignKeyName

      tempQuery.Add(qmQuery)
      ' ToArray with GetType(QueryType) returns a typed QueryType array, which is what lets the
      ' DirectCast succeed.
      Me.Querys = DirectCast(tempQuery.ToArray(GetType(QueryType)), QueryType())
    End Sub

    ''' <summary>
    ''' Has the same effect as ResetQueries: Querys becomes a zero-length array.
    ''' </summary>
    Public Sub ClearQueries()
      Dim tempQuery(-1) As QueryType
      Me.Querys = tempQuery
    End Sub

    ''' <summary>
    ''' Reads the same value as the else branch of GetParentControlName, but consults no filter and
    ''' returns "" when Querys is Nothing or empty.
    ''' </summary>
    Public Function GetFirstQueryPrefix() As String
      If (IsNothing(Me.Querys) OrElse Me.Querys.Length = 0) Then
        Return ""
      End If

      Return Me.Querys(0).RightQueryContent.Prefix
    End Function

    ''' <summary>
    ''' Uses the same guard as GetFirstQueryPrefix and returns the first query's foreign key name,
    ''' which LoadQueries takes from the ForeignKeyName key.
    ''' </summary>
    Public Function GetFirstForeignKeyName() As String
      If (IsNothing(Me.Querys) OrElse Me.Querys.Length = 0) Then
        Return ""
      End If

      Return Me.Querys(0).ForeignKeyName
    End Function

    ''' <summary>
    ''' Renames a control in every query whose right side is of type Control with prefix oldValue;
    ''' since AddQuery always stores Control on the right, any query built there qualifies when the
    ''' prefix matches. Left sides are never changed. Querys must not be Nothing, because For Each
    ''' over Nothing throws NullReferenceException.
    ''' </summary>
    Public Sub RenameControlPrefix(ByVal oldValue As String, ByVal newValue As String)
      Dim query As QueryType
      For Each query In Me.Querys
        If (query.RightQueryContent.Type = QueryContentTypeType.Control) AndAlso (query.RightQueryContent.Prefix = oldValue) Then
          query.RightQueryContent.Prefix = newValue
        End If
      Next
    End Sub

    ''' <summary>
    ''' Nothing and a zero-length array both count as no queries, so a fresh panel and one just
    ''' passed through ResetQueries or ClearQueries both give False.
    ''' </summary>
    Public Function HasQueries() As Boolean
      If (IsNothing(Me.Querys) OrElse Me.Querys.Length = 0) Then
        Return False
      End If

      Return True
    End Function

    Public Function CountAboveTableFilters() As Integer
      Dim cnt As Integer = 0
      ' Filters are counted only when HasFilter is True. A Nothing Filters array counts as none.
      If (Me.HasFilter AndAlso Not IsNothing(Me.Filters) AndAlso Me.Filters.Length > 0) Then
        Dim filter As FilterControl
        For Each filter In Me.Filters
          ' Filters in other formats are skipped, so this count plus CountAboveColumnFilters can
          ' be less than Filters.Length.
          If (filter.Format = FilterFormatType.AboveTable) Then
            cnt += 1
          End If
        Next
      End If
      Return cnt
    End Function

    Public Function CountAboveColumnFilters() As Integer
      Dim cnt As Integer = 0
      ' Same rule as CountAboveTableFilters: a Nothing Filters array counts as none.
      If (Me.HasFilter AndAlso Not IsNothing(Me.Filters) AndAlso Me.Filters.Length > 0) Then
        Dim filter As FilterControl
        For Each filter In Me.Filters
          ' Example: three filters formatted AboveTable, AboveColumn and AboveColumn give 2 here
          ' and 1 from CountAboveTableFilters, provided HasFilter is True.
          If (filter.Format = FilterFormatType.AboveColumn) Then
            cnt += 1
          End If
        Next
      End If
      Return cnt
    End Function

        ''' <summary>
        ''' Applies migration settings to additionalPanel by file name, then sets its PanelPath,
        ''' XSLTemplateName and PanelStyle for the ten known layout names. A Nothing or blank
        ''' panelPath returns before anything changes. Only additionalPanel is changed here, and no
        ''' field of Me is assigned.
        ''' </summary>
        Private Sub Merge(ByVal additionalPanel As PanelControl, ByVal panelPath As String)

            ' Nothing is tested before Trim, which would throw on Nothing; a path made only of
            ' spaces also returns here.
            If (panelPath Is Nothing) Then
                Return
            End If
            If panelPath.Trim = "" Then Return

            ' The extension is dropped so the bare name can be matched; for example, a file name
            ' of "Show Table - Scrolling.xml" gives "Show Table - Scrolling".
            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(BaseClasses.Utils.FileUtils.GetFileName(panelPath))

            ' The migration helper runs first, so for a matching name the Select below overrides
            ' any PanelPath, XSLTemplateName or PanelStyle it set.
            GalvaVik.DesignerUI.Editing.MigrationHelpers.SetPanelControlSettings(fileName, additionalPanel)

            ' Matching is on the lower-cased name, so "Edit Table - Scrolling" and "edit table -
            ' scrolling" both give PanelPath "Edit Table.xml", template "EditTable" and style
            ' "Scrolling". A name that matches no case leaves the three settings as the helper
            ' left them.
            Select Case BaseClasses.Utils.StringUtils.InvariantLCase(fileName)
                Case "show table"
                    additionalPanel.PanelPath = "Show Table.xml"
                    additionalPanel.XSLTemplateName = "ShowTable"
                    additionalPanel.PanelStyle = "Regular"
                Case "show table - scrolling"
                    additionalPanel.PanelPath = "Show Table.xml"
                    additionalPanel.XSLTemplateName = "ShowTable"
                    additionalPanel.PanelStyle = "Scrolling"
                Case "edit table"
                    additionalPanel.PanelPath = "Edit Table.xml"
                    additionalPanel.XSLTemplateName = "EditTable"
                    additionalPanel.PanelStyle = "Regular"
                Case "edit table - scrolling"
                    additionalPanel.PanelPath = "Edit Table.xml"
                    additionalPanel.XSLTemplateName = "EditTable"
                    additionalPanel.PanelStyle = "Scrolling"
                Case "add record - label on side"
                    additionalPanel.PanelPath = "Add Record - detail table below.xml"
                    additionalPanel.XSLTemplateName = "AddRecord-detailtablebelow"
                    additionalPanel.PanelStyle = "Label on Side"
                Case "add record - label on top"
                    additionalPanel.PanelPath = "Add Record - detail table below.xml"
                    additionalPanel.XSLTemplateName = "AddRecord-detailtablebelow"
                    additionalPanel.PanelStyle = "Label on Top"
                Case "edit record - label on side"
                    additionalPanel.PanelPath = "Edit Record - detail table below.xml"
                    additionalPanel.XSLTemplateName = "EditRecord-detailtablebelow"
                    additionalPanel.PanelStyle = "Label on Side"
                Case "edit record - label on top"
                    additionalPanel.PanelPath = "Edit Record - detail table below.xml"
                    additionalPanel.XSLTemplateName = "EditRecord-detailtablebelow"
                    additionalPanel.PanelStyle = "Label on Top"
                Case "show record - label on side"
                    additionalPanel.PanelPath = "Show Record - detail table below.xml"
                    additionalPanel.XSLTemplateName = "ShowRecord-detailtablebelow"
                    additionalPanel.PanelStyle = "Label on Side"
                Case "show record - label on top"
                    additionalPanel.PanelPath = "Show Record - detail table below.xml"
                    additionalPanel.XSLTemplateName = "ShowRecord-detailtablebelow"
                    additionalPanel.PanelStyle = "Label on Top"

            End Select
        End Sub
    ''' <summary>
    ''' Builds a settings key from PanelPath and ID, then looks up strTemplate under it. IDs 1, 2
    ''' and 4 append /Parent, /Child and /Grandparent to the page definition path after every space
    ''' is removed; any other ID, 3 included, leaves the key as "". Example: if the path came back
    ''' as "Show Table", ID 2 gives "ShowTable/Child".
    ''' </summary>
    Public Function GetPageOption(ByVal strTemplate As String) As Object
      Dim baseKey As String = ""
      Select Case Me.ID
        Case 1
          baseKey = DesignTemplateHelper.GetPageDefinitionPath(Me.PanelPath, False).Replace(" ", "") & "/Parent"
        Case 2
          baseKey = DesignTemplateHelper.GetPageDefinitionPath(Me.PanelPath, False).Replace(" ", "") & "/Child"
        Case 4
          baseKey = DesignTemplateHelper.GetPageDefinitionPath(Me.PanelPath, False).Replace(" ", "") & "/Grandparent"
      End Select
      Return AppInfoSettings.Current.GetPageOptionValue(strTemplate, baseKey)
    End Function

  End Class
End Namespace
