' Builds and maintains compositors, which are named attribute groups inside a ComponentDefinition:
' record and table panels, search areas, totals, text, html, menus, headers, footers, links and
' buttons. It also keeps the producer/consumer links between them consistent. Most creation
' methods follow one pattern: validate the name, let EnsureCompositor add the group only when it
' is missing, write attributes and passthrough attributes (some removed again when the input is
' blank), then record placement with CompositorCreateAttribute. Bindings live in two forms:
' ProducerConsumerPair lists on the definition and on each compositor, and comma-separated
' "Consumers" or "<suffix>-Consumers" passthrough lists on producers. Removal and renaming walk
' both forms, plus pagination lists, redirect URLs and InsideControl.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.Generated

Partial Friend Class CompositorHelper

    Friend Const FieldInputKey As String = "field_input"
    Friend Const FilterInputKey As String = "Filter_Input"

    Friend Const CssClassAttr As String = "CssClass"
    Friend Const ColumnsAttr As String = "Columns"
    Friend Const DefaultPageSizeText As String = "30"
    Friend Const CssClassName As String = "CssClass"
    Friend Const SearchInputKey As String = "Search_Input"

    ''' <summary>
    ''' SearchForTextKey and the other "Txt:" keys below are TextPrefix followed by a name. Keys of
    ''' this form are stored with PassThroughValue, the type CreateTextCompositor uses when its text
    ''' is to be a resource.
    ''' </summary>
    Friend Const TextPrefix As String = "Txt:"
    Friend Const SearchForTextKey As String = "Txt:SearchFor"

    ''' <summary>
    ''' The "{0}-{1}" pattern joins a compositor name and a member name, so "Pager" and
    ''' "CurrentPage" give "Pager-CurrentPage". LinkPaginationAttributes and
    ''' CreateCompositorProducerForEventBehavior build names with the same literal pattern.
    ''' </summary>
    Friend Const HyphenFormat As String = "{0}-{1}"
    Friend Const HyphenFormatSecond As String = "{0}-{1}"

    Friend Const SearchWord As String = "Search"
    ''' <summary>
    ''' "Btn:" keys follow the same rule as the "Txt:" keys; ApplyFilterList passes
    ''' SearchGoButtonTextKey's literal as button text with createTextAsResource True.
    ''' </summary>
    Friend Const ButtonPrefix As String = "Btn:"
    Friend Const SearchGoButtonTextKey As String = "Btn:SearchGoButtonText"

    Friend Const PageTotalTextKey As String = "Txt:PageTotal"

    Friend Const GrandTotalTextKey As String = "Txt:GrandTotal"

    Friend Const ToTextKey As String = "Txt:To"

    ''' <summary>
    ''' These are the passthrough names SetDataReaderSortOrder writes on a consumer; a blank sort
    ''' order removes the matching attribute rather than storing an empty value.
    ''' </summary>
    Friend Const DataReaderSortByKey As String = "DataReaderSortBy"
    Friend Const DataReaderAlwaysSortByKey As String = "DataReaderAlwaysSortBy"

    Friend Const SignInTextKey As String = "Txt:SignIn"
    Friend Const SignOutTextKey As String = "Txt:SignOut"

    Friend Const InternalUseFieldKey As String = "InternalUse:Field"
    Friend Const InternalUseTableKey As String = "InternalUse:Table"

    Friend Const VirtualIdKey As String = "VirtualId"

    Friend Const CssClassValue As String = "CssClass"
    Friend Const UncheckedValueKey As String = "UncheckedValue"
    Friend Const ImageUrlKey As String = "ImageURL"
    Friend Const CausesValidationKey As String = "CausesValidation"
    Friend Const CommandNameKey As String = "CommandName"
    Friend Const CommandArgumentKey As String = "CommandArgument"
    Friend Const ConsumersKey As String = "Consumers"
    Friend Const RedirectUrlKey As String = "RedirectURL"
    Friend Const RedirectArgumentKey As String = "RedirectArgument"
    Friend Const ToolTipKey As String = "ToolTip"
    Friend Const TextKey As String = "Text"

    ''' <summary>
    ''' Parent/child keys written by CreateTableCompositor and ConfigureTableCompositor;
    ''' RenameBindingReferences rewrites ParentControlName when the named parent compositor is
    ''' renamed.
    ''' </summary>
    Friend Const ParentIdFieldKey As String = "ParentIdField"
    Friend Const ParentControlNameKey As String = "ParentControlName"
    Friend Const ChildIdFieldKey As String = "ChildIdField"
    Friend Const ChildControlNameKey As String = "ChildControlName"
    Friend Const HtmlEncodeWhiteSpaceKey As String = "HtmlEncodeWhiteSpace"

    ''' <summary>
    ''' InsideControl and InsideItemTemplate are plain attributes, not passthrough ones;
    ''' CompositorCreateAttribute writes them once, and RenameDriverReferences follows a rename of
    ''' the enclosing control.
    ''' </summary>
    Friend Const InsideControlKey As String = "InsideControl"
    Friend Const InsideItemTemplateKey As String = "InsideItemTemplate"

    Friend Const OnMouseOverKey As String = "onmouseover"
    Friend Const OnMouseOutKey As String = "onmouseout"

    ''' <summary>
    ''' Each "Button-" key equals PairFormatThird applied to "Button" and the plain key, which is
    ''' how CreatePlainButtonCompositor names them; "Button-RedirectURL" is also the name
    ''' RenameDriverReferences looks for in redirect handling.
    ''' </summary>
    Friend Const ButtonCausesValidationKey As String = "Button-CausesValidation"
    Friend Const ButtonCommandNameKey As String = "Button-CommandName"
    Friend Const ButtonConsumersKey As String = "Button-Consumers"
    Friend Const ButtonTextKey As String = "Button-Text"
    Friend Const ButtonRedirectUrlKey As String = "Button-RedirectURL"

    Friend Const ButtonTypeName As String = "Button"

    ''' <summary>
    ''' These names are the suffixes CreateProducerConsumerBindings uses for a Pagination producer
    ''' feeding a Table, giving lists such as "NextPage-Consumers" on the pagination compositor.
    ''' </summary>
    Friend Const PageSizeButtonName As String = "PageSizeButton"
    Friend Const FirstPageName As String = "FirstPage"
    Friend Const PreviousPageName As String = "PreviousPage"
    Friend Const NextPageName As String = "NextPage"
    Friend Const LastPageName As String = "LastPage"

    Friend Const ButtonKindName As String = "Button"

    ''' <summary>
    ''' Member names that LinkPaginationAttributes joins to a pagination name and appends to the
    ''' matching Pagination* list attribute, for example "Pager-TotalPages" into
    ''' PaginationTotalPages.
    ''' </summary>
    Friend Const CurrentPageKey As String = "CurrentPage"
    Friend Const TotalItemsKey As String = "TotalItems"
    Friend Const TotalPagesKey As String = "TotalPages"
    Friend Const PageSizeKey As String = "PageSize"

    Friend Const PaginationCurrentPageKey As String = "PaginationCurrentPage"
    Friend Const PaginationTotalItemsKey As String = "PaginationTotalItems"
    Friend Const PaginationTotalPagesKey As String = "PaginationTotalPages"
    Friend Const PaginationPageSizeKey As String = "PaginationPageSize"

    ''' <summary>
    ''' CreatePlainButtonCompositor formats every button passthrough name with this pattern, for
    ''' example "Button" and ToolTipKey give "Button-ToolTip".
    ''' </summary>
    Friend Const PairFormatThird As String = "{0}-{1}"

    ''' <summary>
    ''' Backing field of the cdf property. The Shared methods in this class do not read it; each
    ''' takes the definition as its component or cdf argument.
    ''' </summary>
    Friend Definition As ComponentDefinition
    ''' <summary>
    ''' Backing field of the hasMergePanel property; the Shared create methods decide merging from
    ''' their own hasMergePanel or hasMergeComponent argument, not from this field.
    ''' </summary>
    Friend Ready As Boolean

    Friend Property cdf() As ComponentDefinition
        Get
            Return Definition
        End Get
        Set(ByVal Value As ComponentDefinition)
            Definition = Value
        End Set
    End Property

    Friend Property hasMergePanel() As Boolean
        Get
            Return Ready
        End Get
        Set(ByVal Value As Boolean)
            Ready = Value
        End Set
    End Property

#Region "Panel"

    ''' <summary>
    ''' Creates a record panel.
    ''' </summary>
    ''' <param name="compositorName">name of the panel.</param>
    ''' <param name="tableName">name of the table bound to this panel.</param>
    ''' <param name="parentIdField">name of the field in the parent table for this panel's parent/child relationship.</param>
    ''' <param name="parentControlName">name of the producing control in the parent for the parent/child relationship.</param>
    ''' <param name="asDataStore">True - the panel gets a VirtualId instead of a URL.</param>
    ''' <param name="dataSource">data source of the panel. Removed when empty or nothing.</param>
    ''' <param name="dataSourceArg">argument of the data source. Removed when empty or nothing.</param>
    ''' <param name="hasMergePanel">True - only the compositor and its inside control attributes are set.</param>
    Friend Shared Sub CreateTableCompositor(ByVal compositorName As String, ByVal tableName As String, ByVal parentIdField As String, ByVal parentControlName As String, ByVal asDataStore As Boolean, ByVal queryDefinition As ComponentDefinitionTypes.QueryDefinition, ByVal dataSource As String, ByVal dataSourceArg As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal hasMergePanel As Boolean, ByVal component As ComponentDefinition)
        ' Throws ArgumentException for a blank name and ArgumentNullException for a missing
        ' component, so every later call may use component directly.
        ValidateCompositorName(compositorName, component)
        If (tableName Is Nothing OrElse tableName.Trim() = "") Then
            Throw (New Exception("The tablename cannot be nothing or empty string"))
        End If

        Dim compositor As ComponentAttributeGroup

        ' EnsureCompositor only adds a "Record" group when the name is free; an existing
        ' compositor keeps its type, and the calls below re-apply its attributes in place.
        Dim panelExisting As Boolean = CompositorExists(compositorName, component)
        If panelExisting = False Then
            ' Panel doesn't exist yet
            EnsureCompositor(compositorName, "Record", component)
        End If

        ' Placement is write-once: InsideControl and InsideItemTemplate are set only if absent, so
        ' calling again with a different container does not move an existing panel.
        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)

        ' A merge panel stops here, leaving Table, parent links, query, URL or VirtualId and data
        ' source exactly as they were.
        If hasMergePanel = True Then
            Return
        End If

        ' Table is a plain attribute set through SetCompositorAttribute, while everything after it
        ' is a passthrough attribute.
        SetCompositorAttribute(compositorName, "Table", tableName, component)

        ' ParentControlName is kept only together with a non-blank ParentIdField. A blank field
        ' removes both; a field with a blank control name keeps the field and removes only the
        ' control name.
        If (Not parentIdField Is Nothing AndAlso parentIdField.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "ParentIdField", parentIdField)

            If (Not parentControlName Is Nothing AndAlso parentControlName.Trim() <> "") Then
                component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "ParentControlName", parentControlName)
            Else
                If component.GetCompositor(compositorName).IsPropertyExists("ParentControlName", False) Then
                    component.RemoveCompositorPassthroughAttribute(compositorName, "ParentControlName", False)
                End If
            End If
        Else
            If component.GetCompositor(compositorName).IsPropertyExists("ParentIdField", False) Then
                component.RemoveCompositorPassthroughAttribute(compositorName, "ParentIdField", False)
            End If
            If component.GetCompositor(compositorName).IsPropertyExists("ParentControlName", False) Then
                component.RemoveCompositorPassthroughAttribute(compositorName, "ParentControlName", False)
            End If
        End If

        ' A query is stored only when it has at least one where clause; Nothing or a definition
        ' with zero clauses clears the stored query by passing Nothing.
        If (Not queryDefinition Is Nothing) AndAlso (queryDefinition.whereClauses.Count > 0) Then
            component.setQueryDefinitionInCompositor(compositorName, queryDefinition)
        Else
            component.setQueryDefinitionInCompositor(compositorName, Nothing)
        End If

        ' Fetched after the query is set so the existence checks below see the compositor's
        ' current properties.
        compositor = component.GetCompositor(compositorName)

        ' Exactly one of VirtualId and URL remains. A data store gets VirtualId "0" and loses URL;
        ' otherwise URL is the class name NameFormatter.GetClassName derives from tableName, and
        ' VirtualId is removed.
        If asDataStore Then
            ' Remove URL attribute when the panel has a VirtualId.
            SetCompositorPassThroughAttribute(compositorName, "VirtualId", "0", component)

            If compositor.IsPropertyExists("URL", False) Then
                component.RemoveCompositorPassthroughAttribute(compositorName, "URL", False)
            End If
        Else
            SetCompositorPassThroughAttribute(compositorName, "URL", NameFormatter.GetClassName(tableName), component)

            If compositor.IsPropertyExists("VirtualId", False) Then
                component.RemoveCompositorPassthroughAttribute(compositorName, "VirtualId", False)
            End If
        End If

        ' Here Nothing and a blank value both remove the data source. ConfigureTableCompositor
        ' instead leaves the attribute untouched when the argument is Nothing.
        If (Not dataSource Is Nothing) AndAlso (dataSource.Trim() <> "") Then
            SetCompositorPassThroughAttribute(compositorName, "InternalUse:DataSource", dataSource, component)
        Else
            ' Removal is called without first checking IsPropertyExists, unlike the parent-link
            ' and URL branches above.
            component.RemoveCompositorPassthroughAttribute(compositorName, "InternalUse:DataSource", False)
        End If

        ' The data source argument follows the same set-or-remove rule as the data source.
        If (Not dataSourceArg Is Nothing) AndAlso (dataSourceArg.Trim() <> "") Then
            SetCompositorPassThroughAttribute(compositorName, "InternalUse:DataSourceArg", dataSourceArg, component)
        Else
            component.RemoveCompositorPassthroughAttribute(compositorName, "InternalUse:DataSourceArg", False)
        End If

    End Sub

#End Region

#Region "Table"

    ''' <summary>
    ''' Creates a table component.
    ''' </summary>
    ''' <param name="compositorName">name of the table.</param>
    ''' <param name="tableName">name of the table bound to this table.</param>
    ''' <param name="parentIdField">name of the field in the parent table for this table's parent/child relationship.</param>
    ''' <param name="parentControlName">name of the producing control in the parent for the parent/child relationship.</param>
    ''' <param name="dataSource">data source of the table. Removed when empty.</param>
    ''' <param name="dataSourceArg">argument of the data source. Removed when empty.</param>
    ''' <param name="hasMergeComponent">True - only the compositor and its inside control attributes are set.</param>
    Friend Shared Sub ConfigureTableCompositor(ByVal compositorName As String, ByVal tableName As String, ByVal parentIdField As String, ByVal parentControlName As String, ByVal queryDefinition As ComponentDefinitionTypes.QueryDefinition, ByVal dataSource As String, ByVal dataSourceArg As String, ByVal insideControl As String, ByVal _
     insideItemTemplate As Boolean, ByVal hasMergeComponent As Boolean, ByVal component As ComponentDefinition)

        ' Validation comes before the table name check, so a blank compositor name is reported
        ' ahead of a blank table name.
        ValidateCompositorName(compositorName, component)

        If (tableName Is Nothing OrElse tableName.Trim() = "") Then
            Throw (New Exception("The tablename cannot be nothing or empty string"))
        End If

        ' The default PageSize of "10" is written only when the table is first created and not
        ' merged; re-configuring an existing table never resets a page size the user changed.
        If Not CompositorExists(compositorName, component) Then
            EnsureCompositor(compositorName, "Table", component)
            If hasMergeComponent = False Then
                ' Add the default page size
                component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "PageSize", "10")
            End If
        End If

        ' Placement is applied even for merged tables, and only where no placement exists yet.
        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)

        ' For a merged table nothing below runs: data source, query, Table and parent links stay
        ' as they were.
        If hasMergeComponent = False Then

            ' Three-way rule: Nothing leaves the attribute alone, a blank string removes it, and
            ' any other value replaces it.
            If (Not dataSource Is Nothing) Then
                If (dataSource.Trim() <> "") Then
                    component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "InternalUse:DataSource", dataSource)
                Else
                    component.RemoveCompositorPassthroughAttribute(compositorName, "InternalUse:DataSource", False)
                End If
            End If

            If (Not dataSourceArg Is Nothing) Then
                If (dataSourceArg.Trim() <> "") Then
                    component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "InternalUse:DataSourceArg", dataSourceArg)
                Else
                    component.RemoveCompositorPassthroughAttribute(compositorName, "InternalUse:DataSourceArg", False)
                End If
            End If

            ' Same query rule as CreateTableCompositor: where clauses present store the
            ' definition, otherwise the stored query is cleared.
            If (Not queryDefinition Is Nothing) AndAlso (queryDefinition.whereClauses.Count > 0) Then
                component.setQueryDefinitionInCompositor(compositorName, queryDefinition)
            Else
                component.setQueryDefinitionInCompositor(compositorName, Nothing)
            End If

            component.CreateOrUpdateCompositorAttribute(compositorName, "Table", tableName)

            ' Same parent-link rule as CreateTableCompositor: ParentControlName survives only
            ' alongside a non-blank ParentIdField.
            If (Not parentIdField Is Nothing AndAlso parentIdField.Trim() <> "") Then
                component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "ParentIdField", parentIdField)

                If (Not parentControlName Is Nothing AndAlso parentControlName.Trim() <> "") Then
                    component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "ParentControlName", parentControlName)
                Else
                    If component.GetCompositor(compositorName).IsPropertyExists("ParentControlName", False) Then
                        component.RemoveCompositorPassthroughAttribute(compositorName, "ParentControlName", False)
                    End If
                End If
            Else
                If component.GetCompositor(compositorName).IsPropertyExists("ParentIdField", False) Then
                    component.RemoveCompositorPassthroughAttribute(compositorName, "ParentIdField", False)
                End If
                If component.GetCompositor(compositorName).IsPropertyExists("ParentControlName", False) Then
                    component.RemoveCompositorPassthroughAttribute(compositorName, "ParentControlName", False)
                End If
            End If

        End If

    End Sub

#End Region

#Region "Search Area"

    ''' <summary>
    ''' Compares invariant upper-case prefixes, so any name beginning with "From" or "To" in any
    ''' case is excluded, for example "FromDate", "toDate" and also "Total". Every other name counts
    ''' as a filter.
    ''' </summary>
    Friend Shared Function IsFilterableName(ByVal filter As String) As Boolean
        If BaseClasses.Utils.StringUtils.InvariantUCase(filter).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("From")) OrElse _
         BaseClasses.Utils.StringUtils.InvariantUCase(filter).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase("To")) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds or refreshes a search button that drives the filters, then binds each filterable
    ''' field to it; an empty filter list instead tears down an existing compositor.
    ''' </summary>
    Friend Shared Sub ApplyFilterList(ByVal compositorName As String, ByVal buttonType As String, ByVal imageUrl As String, ByVal layoutName As String, ByVal filters As ArrayList, ByVal consumerName As String, ByVal consumerType As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal asTemplate As Boolean, ByVal component As ComponentDefinition)

        ValidateCompositorName(compositorName, component)

        ' Nothing is an error, while an empty list is valid and means remove.
        If filters Is Nothing Then
            Throw (New ArgumentNullException("The filters list cannot be nothing."))
        End If

        Dim filterNames As ArrayList
        Dim filterName As String

        ' Filterable names are first collected in consumer form for the button's consumer list.
        ' The same test is applied again in the second loop, so both loops skip the same
        ' "From"/"To" names.
        If filters.Count > 0 Then
            filterNames = New ArrayList(10)
            For Each filterName In filters
                If IsFilterableName(filterName) Then
                    ' The button's consumer list gets the names passed through NameFormatter.ToConsumerName,
                    ' while the loop below binds the raw filter names.
                    filterNames.Add(NameFormatter.ToConsumerName(filterName))
                End If
            Next

            ' The search button consumes the filters.
            CreateButtonCompositor(compositorName, buttonType, consumerName, consumerType, "", imageUrl, "", "False", "Search", False, "", filterNames, "", "", "", False, "Btn:SearchGoButtonText", True, layoutName, insideControl, insideItemTemplate, component, Nothing, Nothing, Nothing)

            ' CreateButtonCompositor returns early for an existing button without touching
            ' placement, so this call still supplies InsideControl and InsideItemTemplate when
            ' they are missing.
            CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)

            ' Each filterable field is bound with the compositor as producer and "FieldFilter" as
            ' consumer type. A "Button" producer lands in the "Button-Consumers" list; an
            ' "ImageButton" producer falls to the general case and lands in "Consumers". With
            ' asTemplate True nothing is registered.
            For Each filterName In filters
                If IsFilterableName(filterName) Then
                    CreateProducerConsumerBindings(compositorName, buttonType, filterName, "FieldFilter", asTemplate, component)
                End If
            Next
        ElseIf CompositorExists(compositorName, component) Then
            ' Reached only for an empty filter list; removes the compositor and every binding and
            ' consumer-list entry that names it.
            RemoveCompositorAndBindings(compositorName, component)
        End If

    End Sub

#End Region

#Region "Pagination"

    Friend Shared Sub AddPageSumTotal(ByVal compositorName As String, ByVal column As Schema.ColumnDefinition, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal asTemplate As Boolean, ByVal component As ComponentDefinition)
        ' Delegates with the aggregate "Sum" over the "CurrentPage" scope; AddAllPagesSumTotal
        ' differs only by passing "AllPages".
        AddAggregateTotal(compositorName, "Sum", "CurrentPage", column, insideControl, insideItemTemplate, asTemplate, component)
    End Sub

    Friend Shared Sub AddPageTotalText(ByVal compositorName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)
        ' The label is stored as the key "Txt:PageTotal" with createTextAsResource True, so it is
        ' written with PassThroughValue and replaces any previous Text on an existing compositor.
        CreateTextCompositor(compositorName, "Txt:PageTotal", True, insideControl, insideItemTemplate, component)
    End Sub

    Friend Shared Sub AddAllPagesSumTotal(ByVal compositorName As String, ByVal column As Schema.ColumnDefinition, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal asTemplate As Boolean, ByVal component As ComponentDefinition)
        AddAggregateTotal(compositorName, "Sum", "AllPages", column, insideControl, insideItemTemplate, asTemplate, component)
    End Sub

    Friend Shared Sub AddGrandTotalText(ByVal compositorName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)
        ' Same as AddPageTotalText with the "Txt:GrandTotal" key.
        CreateTextCompositor(compositorName, "Txt:GrandTotal", True, insideControl, insideItemTemplate, component)
    End Sub

#End Region

#Region "Selection"

    Friend Shared Sub AddSelectionCompositor(ByVal compositorName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)

        ' Name validation happens inside EnsureCompositor; an existing compositor of any type is
        ' reused and only its missing placement is filled in.
        EnsureCompositor(compositorName, "Selection", component)

        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

#End Region

#Region "Html"

    ''' <summary>
    ''' Writes a default heading label for a page or panel: the table's display name, optionally
    ''' prefixed by the operation mode, or a sign-in/out resource key, and optionally followed by a
    ''' configure hint.
    ''' </summary>
    Friend Shared Sub CreateHtmlCompositor(ByVal compositorName As String, ByVal tableName As String, ByVal pageOperationMode As String, ByVal useFieldNameAsDefaultText As Boolean, ByVal createdNewObject As Boolean, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal addMarkupInDefaultValue As Boolean, ByVal component As ComponentDefinition)

        ValidateCompositorName(compositorName, component)

        ' Runs for a new compositor or when the caller says the object was just created. An
        ' existing compositor with createdNewObject False is left wholly untouched. With
        ' createdNewObject True its type stays, but Text and HtmlEncodeWhiteSpace are rewritten.
        If (Not component.IsCompositorExisting(compositorName)) OrElse createdNewObject Then
            EnsureCompositor(compositorName, "Html", component)

            Dim valueType As PassThroughValueType
            Dim defaultText As String = ""
            ' Only one-record and multiple-records modes start from the formatted table name;
            ' every other mode starts from an empty string.
            If DesignTemplateHelper.IsOneRecordPanel(pageOperationMode) OrElse DesignTemplateHelper.IsMultipleRecordsPanel(pageOperationMode) Then
                ' Setup the default value for the text attribute
                defaultText = DesignerUtilities.FormatDisplayName(tableName)
            End If

            ' The default type stores the text as given. Only the sign-in and sign-out branches
            ' switch to PassThroughValue, because they store "Txt:" keys.
            valueType = PassThroughValueType.PassThroughValueAsSpecified

            ' With useFieldNameAsDefaultText True, the display name is used unchanged and
            ' sign-in/out keys are never chosen. Otherwise a prefix is added unless the text
            ' already starts with it, compared in upper case: "Customer" in "Add One Record" gives
            ' "Add Customer", while "Address Book" stays as it is because it starts with "ADD".
            If Not useFieldNameAsDefaultText Then
                ' Now alter the default text based on the mode. For instance "Customer" becomes "Add Customer".
                If pageOperationMode = "Add One Record" AndAlso Not BaseClasses.Utils.StringUtils.InvariantUCase(defaultText).StartsWith("ADD") Then
                    defaultText = "Add " & defaultText
                ElseIf pageOperationMode = "Edit One Record" AndAlso Not BaseClasses.Utils.StringUtils.InvariantUCase(defaultText).StartsWith("EDIT") Then
                    defaultText = "Edit " & defaultText
                ElseIf pageOperationMode = "Show One Record" AndAlso Not BaseClasses.Utils.StringUtils.InvariantUCase(defaultText).StartsWith("SHOW") Then
                    defaultText = "Show " & defaultText
                ElseIf (pageOperationMode = "Sign In") Then
                    defaultText = "Txt:SignIn"
                    valueType = PassThroughValueType.PassThroughValue
                ElseIf (pageOperationMode = "Sign Out") Then
                    defaultText = "Txt:SignOut"
                    valueType = PassThroughValueType.PassThroughValue
                End If
            End If

            ' The hint names the Record wizard only for one-record panels and the Table wizard
            ' otherwise. With mode "Edit One Record" and display name "Customer" the text becomes
            ' "Edit Customer (Click Configure... to use the Record Panel Wizard)".
            If (addMarkupInDefaultValue) Then
                Dim tm As String = "Table"
                If DesignTemplateHelper.IsOneRecordPanel(pageOperationMode) Then
                    tm = "Record"
                End If
                defaultText += String.Format(" (Click Configure... to use the {0} Panel Wizard)", tm)
            End If

            ' Placement is written before the Text attribute; both go to the compositor just
            ' ensured above.
            CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)

            ' Create/update the passthrough label
            SetPassThroughAttributeWithType(compositorName, _
                "Text", _
                defaultText, _
                valueType, component)

            ' The whitespace of an html control is html encoded by default.
            SetCompositorPassThroughAttribute(compositorName, "HtmlEncodeWhiteSpace", Boolean.TrueString, component)
        End If
    End Sub

#End Region

#Region "Text"

    ''' <summary>
    ''' Creates or reuses a "Text" compositor and always overwrites its Text; Nothing becomes an
    ''' empty string.
    ''' </summary>
    Friend Shared Sub CreateTextCompositor(ByVal compositorName As String, ByVal text As String, ByVal createTextAsResource As Boolean, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)

        ValidateCompositorName(compositorName, component)

        EnsureCompositor(compositorName, "Text", component)

        Dim textStr As String = text
        If (textStr Is Nothing) Then
            textStr = ""
        End If

        ' Resource text uses PassThroughValue and literal text uses PassThroughValueAsSpecified,
        ' the same choice the link and button builders make for their text and tooltips.
        Dim type As PassThroughValueType = PassThroughValueType.PassThroughValue
        If (Not createTextAsResource) Then
            type = PassThroughValueType.PassThroughValueAsSpecified
        End If

        component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "Text", textStr, type)

        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

#End Region

#Region "Html Text"

    ''' <summary>
    ''' Identical to CreateTextCompositor except that the group type is "Html". Unlike
    ''' CreateHtmlCompositor, it sets no HtmlEncodeWhiteSpace attribute.
    ''' </summary>
    Friend Shared Sub CreateHtmlTextCompositor(ByVal compositorName As String, ByVal html As String, ByVal createTextAsResource As Boolean, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)
        ValidateCompositorName(compositorName, component)

        EnsureCompositor(compositorName, "Html", component)

        Dim textStr As String = html
        If (textStr Is Nothing) Then
            textStr = ""
        End If

        Dim type As PassThroughValueType = PassThroughValueType.PassThroughValue
        If (Not createTextAsResource) Then
            type = PassThroughValueType.PassThroughValueAsSpecified
        End If

        component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "Text", textStr, type)

        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

#End Region

#Region "Sort"

    ''' <summary>
    ''' Stores the default and always-attached sort expressions on an existing consumer; it never
    ''' creates the consumer.
    ''' </summary>
    Friend Shared Sub SetDataReaderSortOrder(ByVal consumerName As String, ByVal defaultSortOrder As String, ByVal defaultSortOrderAlwaysAttached As String, ByVal hasMergeComponent As Boolean, ByVal component As ComponentDefinition)

        ValidateCompositorName(consumerName, component)

        ' A merged component, or a consumer that does not exist, returns without change and
        ' without an error.
        If hasMergeComponent Then
            Return
        End If

        If Not component.IsCompositorExisting(consumerName) Then
            Return
        End If

        ' Save the sortings in the passthrough attr.
        If (Not defaultSortOrder Is Nothing) AndAlso (defaultSortOrder.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(consumerName, DataReaderSortByKey, defaultSortOrder)
        Else
            Dim compositor As ComponentAttributeGroup = component.GetCompositor(consumerName)
            If compositor.IsPropertyExists(DataReaderSortByKey, False) Then
                component.RemoveCompositorPassthroughAttribute(consumerName, DataReaderSortByKey, False)
            End If
        End If

        If (Not defaultSortOrderAlwaysAttached Is Nothing) AndAlso (defaultSortOrderAlwaysAttached.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(consumerName, DataReaderAlwaysSortByKey, defaultSortOrderAlwaysAttached)
        Else
            Dim compositor As ComponentAttributeGroup = component.GetCompositor(consumerName)
            If compositor.IsPropertyExists(DataReaderAlwaysSortByKey, False) Then
                component.RemoveCompositorPassthroughAttribute(consumerName, DataReaderAlwaysSortByKey, False)
            End If
        End If
    End Sub

#End Region

#Region "Menu"

    Friend Shared Sub CreateMenuCompositor(ByVal compositorName As String, ByVal layoutName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)

        ' Creates or reuses a "Menu" compositor and rewrites Layout on every call.
        ValidateCompositorName(compositorName, component)

        EnsureCompositor(compositorName, "Menu", component)

        ' layoutName must not be Nothing, since Replace is called on it directly. Forward slashes
        ' become backslashes, so "Menus/Top.ascx" is stored as "Menus\Top.ascx".
        component.CreateOrUpdateCompositorAttribute(compositorName, "Layout", layoutName.Replace("/", "\"))

        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

#End Region

#Region "Footer"

    Friend Shared Sub CreateFooterCompositor(ByVal compositorName As String, ByVal layoutName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)

        ValidateCompositorName(compositorName, component)

        ' Same steps as CreateMenuCompositor with group type "Footer"; Layout is rewritten on each
        ' call with slashes turned into backslashes.
        EnsureCompositor(compositorName, "Footer", component)

        component.CreateOrUpdateCompositorAttribute(compositorName, "Layout", layoutName.Replace("/", "\"))

        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

#End Region

#Region "Header"

    Friend Shared Sub CreateHeaderCompositor(ByVal compositorName As String, ByVal layoutName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)

        ValidateCompositorName(compositorName, component)

        ' Same steps as CreateMenuCompositor with group type "Header".
        EnsureCompositor(compositorName, "Header", component)

        component.CreateOrUpdateCompositorAttribute(compositorName, "Layout", layoutName.Replace("/", "\"))

        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

#End Region

#Region "Link"

    ''' <summary>
    ''' Creates or reuses a "HyperLink" compositor. Each value is written only when it is non-blank,
    ''' and a blank value never removes one stored earlier, so re-running with fewer values keeps
    ''' the old ones.
    ''' </summary>
    Friend Shared Sub CreateHyperLinkCompositor(ByVal compositorName As String, ByVal hyperLinkNavigateUrlText As String, ByVal hyperLinkTextText As String, ByVal createTextAsResource As Boolean, ByVal tooltipText As String, ByVal createTooltipAsResource As Boolean, ByVal cssClassText As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)

        ValidateCompositorName(compositorName, component)

        EnsureCompositor(compositorName, "HyperLink", component)

        ' NavigateURL and CssClass are stored with the default passthrough type. Text and ToolTip
        ' each pick PassThroughValue or PassThroughValueAsSpecified from their own resource flag.
        If (Not (hyperLinkNavigateUrlText) Is Nothing) AndAlso hyperLinkNavigateUrlText.Trim() <> "" Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "NavigateURL", hyperLinkNavigateUrlText)
        End If
        If (Not hyperLinkTextText Is Nothing) AndAlso hyperLinkTextText.Trim() <> "" Then
            Dim type As PassThroughValueType = PassThroughValueType.PassThroughValue
            If (Not createTextAsResource) Then
                type = PassThroughValueType.PassThroughValueAsSpecified
            End If
            SetPassThroughAttributeWithType(compositorName, "Text", hyperLinkTextText, type, component)
        End If
        If Not (tooltipText Is Nothing) AndAlso tooltipText.Trim() <> "" Then
            Dim type As PassThroughValueType = PassThroughValueType.PassThroughValue
            If (Not createTooltipAsResource) Then
                type = PassThroughValueType.PassThroughValueAsSpecified
            End If
            SetPassThroughAttributeWithType(compositorName, "ToolTip", tooltipText, type, component)
        End If
        If Not (cssClassText) Is Nothing AndAlso cssClassText.Trim() <> "" Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "CssClass", cssClassText)
        End If

        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

#End Region

#Region "Producer Consumer"

    ''' <summary>
    ''' Both compositors must exist, or an exception is thrown. Appends the pagination's four member
    ''' names to the compositor's pagination lists; for example, pagination "Pager" adds
    ''' "Pager-CurrentPage" to PaginationCurrentPage. RenameDriverReferences later rewrites these
    ''' names entry by entry.
    ''' </summary>
    Friend Shared Sub LinkPaginationAttributes(ByVal compositorName As String, ByVal paginationName As String, ByVal component As ComponentDefinition)

        ' Both names are validated before either existence check, so a blank pagination name
        ' raises ArgumentException rather than the "does not exist" exception.
        ValidateCompositorName(compositorName, component)
        ValidateCompositorName(paginationName, component)

        If Not component.IsCompositorExisting(compositorName) Then
            Throw New System.Exception("The component " + compositorName + " does not exist.")
        End If
        If Not component.IsCompositorExisting(paginationName) Then
            Throw New System.Exception("The component " + paginationName + " does not exist.")
        End If

        Dim oldCompositor As ComponentAttributeGroup = component.GetCompositor(compositorName)

        ' Each call appends without checking for an entry already present, so linking the same
        ' pagination twice leaves "Pager-CurrentPage,Pager-CurrentPage" in the list.
        Dim currentPageName As String = String.Format("{0}-{1}", paginationName, "CurrentPage")
        SetPassThroughAttributeList(compositorName, "PaginationCurrentPage", currentPageName, component)

        Dim pageSizeName As String
        Dim totalItemsName As String = String.Format("{0}-{1}", paginationName, "TotalItems")
        SetPassThroughAttributeList(compositorName, "PaginationTotalItems", totalItemsName, component)

        Dim totalPageName As String = String.Format("{0}-{1}", paginationName, "TotalPages")
        SetPassThroughAttributeList(compositorName, "PaginationTotalPages", totalPageName, component)

        pageSizeName = String.Format("{0}-{1}", paginationName, "PageSize")
        SetPassThroughAttributeList(compositorName, "PaginationPageSize", pageSizeName, component)

    End Sub

    ''' <summary>
    ''' Appends one entry to a comma list held in a passthrough attribute, creating the attribute on
    ''' first use.
    ''' </summary>
    Friend Shared Sub SetPassThroughAttributeList(ByVal compositorName As String, ByVal attributeName As String, ByVal attributeValue As String, ByVal component As ComponentDefinition)
        ValidateCompositorName(compositorName, component)
        ' The value goes through the name check too, so a blank entry throws ArgumentException
        ' instead of adding an empty item.
        ValidateCompositorName(attributeValue, component)

        Dim compositor As ComponentAttributeGroup = component.GetCompositor(compositorName)

        ' Append the value to a comma separated list.
        If compositor.IsPropertyExists(attributeName, False) = False Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, attributeName, attributeValue)
        Else
            ' An existing empty value gets no leading comma: "" plus "B-PageSize" gives
            ' "B-PageSize", while "A-PageSize" plus it gives "A-PageSize,B-PageSize".
            Dim oldAttrValue As String = component.GetCompositorPassthroughAttribute(compositorName, attributeName)
            If oldAttrValue.Length > 0 Then
                oldAttrValue += ","
            End If
            oldAttrValue += attributeValue
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, attributeName, oldAttrValue)
        End If
    End Sub

#End Region

#Region "Button"

    Friend Shared Sub CreateButtonCompositor(ByVal compositorName As String, ByVal buttonType As String, ByVal consumerName As String, ByVal consumerType As String, ByVal buttonLabel As String, ByVal imageUrl As String, ByVal disabledImageUrl As String, ByVal causesValidation As String, ByVal commandName As String, ByVal coupleProducerAndConsumer As Boolean, ByVal commandArgument As String, _
         ByVal consumers As ArrayList, ByVal redirectUrl As String, ByVal redirectArgument As String, ByVal tooltip As String, ByVal createTooltipAsResource As Boolean, ByVal textText As String, ByVal createTextAsResource As Boolean, ByVal layoutName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition, _
         Optional ByVal confirmMessage As String = Nothing, Optional ByVal mouseOverImageUrl As String = Nothing, Optional ByVal mouseOutImageUrl As String = Nothing)

        ' Validates, then routes by exact, case-sensitive type. Each builder takes its own subset
        ' of the arguments: the plain button gets text and layout, and the image button gets image
        ' URLs, the confirm message and mouse images.
        ValidateCompositorName(compositorName, component)

        If (buttonType Is Nothing) OrElse (buttonType.Trim() = "") Then
            Throw (New ArgumentException("The type cannot be nothing or empty string"))
        End If

        Select Case buttonType
            Case "Button"
                CreatePlainButtonCompositor(compositorName, consumerName, consumerType, buttonLabel, causesValidation, commandName, coupleProducerAndConsumer, commandArgument, consumers, redirectUrl, redirectArgument, tooltip, createTooltipAsResource, textText, createTextAsResource, layoutName, insideControl, insideItemTemplate, component)
            Case "ImageButton"
                CreateImageButtonCompositor(compositorName, consumerName, consumerType, buttonLabel, imageUrl, disabledImageUrl, causesValidation, commandName, coupleProducerAndConsumer, commandArgument, consumers, redirectUrl, redirectArgument, tooltip, createTooltipAsResource, insideControl, insideItemTemplate, component, confirmMessage, mouseOverImageUrl, mouseOutImageUrl)
            Case Else
                ' Any other value, including a different casing such as "button", throws
                ' ArgumentException.
                Throw (New ArgumentException("The button type is not supported. Only ImageButton and Button are supported."))
        End Select
    End Sub

#End Region

#Region "Producer"

    ''' <summary>
    ''' Reads only the plain "Consumers" list of the producer; suffixed lists such as
    ''' "Button-Consumers" are not included. cdf must not be Nothing, since it is used without a
    ''' check.
    ''' </summary>
    Friend Shared Function GetConsumerNames(ByVal producerName As String, ByVal cdf As ComponentDefinition) As ArrayList
        If producerName Is Nothing OrElse producerName.Trim() = "" Then
            Throw (New ArgumentException("The producer name cannot be nothing or empty string."))
        End If

        Dim consumerProperty As String
        Dim attrGroup As ComponentAttributeGroup = cdf.GetCompositor(producerName)

        consumerProperty = "Consumers"

        Dim consumerList As New ArrayList()

        If attrGroup.IsPropertyExists(consumerProperty, False) Then
            Dim consumerValue As String = attrGroup.GetProperty(consumerProperty, False).ToString()
            ' A missing or blank list gives an empty ArrayList. Otherwise entries are split on
            ' commas and kept exactly, without trimming, so "A, B" yields "A" and " B".
            If consumerValue IsNot Nothing AndAlso consumerValue.Trim() <> "" Then

                Dim consumerItemList() As String = Split(consumerValue, ",")
                For consumerIndex As Integer = 0 To consumerItemList.Length - 1
                    consumerList.Add(consumerItemList(consumerIndex))
                Next
            End If
        End If

        Return consumerList
    End Function

#End Region

#Region "Producer Consumer Bindings"

    ''' <summary>
    ''' Registers the consumer in the consumer attributes of the producer.
    ''' <param name="producerName">
    ''' producerName - name of the producer
    ''' </param>
    ''' <param name="producerType">
    ''' producerType - type of the producer
    ''' </param>
    ''' <param name="consumerName">
    ''' consumerName - name of the consumer
    ''' </param>
    ''' <param name="consumerType">
    ''' consumerType - type of the consumer
    ''' </param>
    ''' <param name="asTemplate">
    ''' True - nothing is registered for template files
    ''' </param>
    ''' </summary>
    Friend Shared Sub CreateProducerConsumerBindings(ByVal producerName As String, ByVal producerType As String, ByVal consumerName As String, ByVal consumerType As String, ByVal asTemplate As Boolean, ByVal component As ComponentDefinition)
        ' All four names and the component are checked before anything is written, so a bad
        ' argument leaves the definition unchanged.
        If (producerName Is Nothing) OrElse (producerName.Trim() = "") Then
            Throw (New ArgumentException("The producer name cannot be nothing or empty string."))
        End If
        If (producerType Is Nothing) OrElse (producerType.Trim() = "") Then
            Throw (New ArgumentException("The producer type cannot be nothing or empty string."))
        End If
        If (consumerName Is Nothing) OrElse (consumerName.Trim() = "") Then
            Throw (New ArgumentException("The consumer name cannot be nothing or empty string."))
        End If
        If (consumerType Is Nothing) OrElse (consumerType.Trim() = "") Then
            Throw (New ArgumentException("The consumer type cannot be nothing or empty string."))
        End If
        If component Is Nothing Then
            Throw (New ArgumentNullException("componet"))
        End If

        ' Templates register nothing, yet the argument checks above still apply to them.
        If asTemplate = True Then
            Return
        End If

        ' The producer/consumer types choose which consumer lists on the producer receive the
        ' consumer. Pagination to Table writes five lists, one per paging control, such as
        ' "NextPage-Consumers". Search to Table writes "SearchArea-Consumers". Button, for any
        ' consumer type, writes "Button-Consumers". Every other pairing writes the plain
        ' "Consumers" list.
        If producerType = "Pagination" AndAlso consumerType = "Table" Then
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, "PageSizeButton", False, component)
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, "FirstPage", False, component)
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, "PreviousPage", False, component)
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, "NextPage", False, component)
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, "LastPage", False, component)
        ElseIf producerType = "Search" AndAlso consumerType = "Table" Then
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, "SearchArea", False, component)
        ElseIf producerType = "FieldFilter" AndAlso consumerType = "Table" Then
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, Nothing, False, component)
        ElseIf producerType = "CategoryFilter" AndAlso consumerType = "Table" Then
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, Nothing, False, component)
        ElseIf producerType = "FieldLabel" AndAlso consumerType = "Table" Then
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, Nothing, False, component)
        ElseIf producerType = "Button" Then
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, "Button", False, component)
        Else
            CreateCompositorProducerForEventBehavior(consumerName, producerName, Nothing, Nothing, False, component)
        End If
    End Sub

    ''' <summary>
    ''' Builds binding pairs without touching any definition; the dotted member names it produces
    ''' are what the remove and rename methods match with their "name." prefix test.
    ''' </summary>
    Friend Shared Function BuildProducerConsumerPairs(ByVal producerName As String, ByVal producerType As String, ByVal consumerName As String, ByVal consumerType As String) As ArrayList
        If (producerName Is Nothing) OrElse (producerName.Trim() = "") Then
            Throw (New ArgumentException("The producer name cannot be nothing or empty string."))
        End If
        If (producerType Is Nothing) OrElse (producerType.Trim() = "") Then
            Throw (New ArgumentException("The producer type cannot be nothing or empty string."))
        End If
        If (consumerName Is Nothing) OrElse (consumerName.Trim() = "") Then
            Throw (New ArgumentException("The consumer name cannot be nothing or empty string."))
        End If
        If (consumerType Is Nothing) OrElse (consumerType.Trim() = "") Then
            Throw (New ArgumentException("The consumer type cannot be nothing or empty string."))
        End If

        Dim pair As ComponentDefinitionTypes.ProducerConsumerPair
        Dim pairs As New ArrayList(10)

        ' Pagination to Table yields 20 pairs: ten from "Pager.PageSize" through
        ' "Pager.TotalItems" to the table, then the same ten with the table as producer.
        ' FieldFilter, CategoryFilter, FieldLabel and Search yield one pair each way. Button
        ' yields only "Name.Button" to the consumer, and any other pairing yields a single plain
        ' pair.
        If producerType = "Pagination" AndAlso consumerType = "Table" Then
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".PageSize", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".CurrentPage", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".TotalPages", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".FirstPage", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".PreviousPage", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".NextPage", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".LastPage", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".FirstItem", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".LastItem", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".TotalItems", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".PageSize")
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".CurrentPage")
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".TotalPages")
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".FirstPage")
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".PreviousPage")
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".NextPage")
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".LastPage")
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".FirstItem")
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".LastItem")
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".TotalItems")
            pairs.Add(pair)
        ElseIf producerType = "Search" AndAlso consumerType = "Table" Then
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".SearchArea", consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName & ".SearchArea")
            pairs.Add(pair)
        ElseIf producerType = "FieldFilter" AndAlso consumerType = "Table" Then
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName, consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName)
            pairs.Add(pair)
        ElseIf producerType = "CategoryFilter" AndAlso consumerType = "Table" Then
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName, consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName)
            pairs.Add(pair)
        ElseIf producerType = "FieldLabel" AndAlso consumerType = "Table" Then
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName, consumerName)
            pairs.Add(pair)
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(consumerName, producerName)
            pairs.Add(pair)
        ElseIf producerType = "Button" Then
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName & ".Button", consumerName)
            pairs.Add(pair)
        Else
            pair = New ComponentDefinitionTypes.ProducerConsumerPair(producerName, consumerName)
            pairs.Add(pair)
        End If

        Return pairs
    End Function

    ''' <summary>
    ''' Drops every pair touching either name from the definition's own bindings when compositorName
    ''' is blank, otherwise from that compositor's bindings. A compositorName that does not exist
    ''' changes nothing.
    ''' </summary>
    Friend Shared Sub RemoveEventBindingsFor(ByVal firstName As String, ByVal secondName As String, ByVal compositorName As String, ByVal component As ComponentDefinition)
        Dim newList As ArrayList
        Dim pcPair As ComponentDefinitionTypes.ProducerConsumerPair
        Dim oldList As ArrayList = Nothing
        newList = New ArrayList(25)

        If compositorName Is Nothing OrElse compositorName.Trim() = "" Then
            oldList = DirectCast(component.GetEventBindingsForSelf(), ArrayList)
        ElseIf CompositorExists(compositorName, component) Then
            oldList = DirectCast(component.GetCompositor(compositorName).GetAllEventBindings(), ArrayList)
        End If

        If oldList Is Nothing Then
            Return
        End If

        ' Matching is case-insensitive on the whole name or on the name followed by a dot. For
        ' firstName "Pager", "Pager" and "pager.NextPage" are dropped, while "Pager2" is kept.
        For Each pcPair In oldList
            Dim isOldPair As Boolean = False
            ' A pair of either name, or of one of their sub dependents, is removed.
            If BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(firstName)) OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(firstName) + ".") OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(firstName)) OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(firstName) + ".") OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(secondName)) OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(secondName) + ".") OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(secondName)) OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(secondName) + ".") Then
                isOldPair = True
            End If

            If Not isOldPair Then
                newList.Add(pcPair)
            End If
        Next

        ' The filtered copy replaces the old list in the same place it was read from; the
        ' existence check is repeated so the write goes to the same target.
        If compositorName Is Nothing OrElse compositorName.Trim() = "" Then
            component.setEventBindingsInSelf(newList)
        ElseIf CompositorExists(compositorName, component) Then
            component.setEventBindingsInCompositor(compositorName, newList)
        End If
    End Sub

    ''' <summary>
    ''' Strips a removed compositor from every binding store: first the definition-level pairs, then
    ''' each remaining compositor's pairs and all of its consumer lists.
    ''' </summary>
    Friend Shared Sub DetachComponentBindings(ByVal oldName As String, ByVal component As ComponentDefinition)
        Dim currentCompositor As ComponentAttributeGroup
        Dim group As DictionaryEntry
        Dim pcPair As ComponentDefinitionTypes.ProducerConsumerPair

        '  Get the EventBinding for self as it forms the global view of the compositors producing consumers.
        Dim oldList As ArrayList
        Dim newList As New ArrayList()
        oldList = DirectCast(component.GetEventBindingsForSelf(), ArrayList)

        Dim isOldPair As Boolean
        ' Pairs are matched case-insensitively on the exact name or the name followed by "." to
        ' catch dotted member bindings such as "Pager.NextPage". Survivors keep their order in the
        ' new list.
        For Each pcPair In oldList
            isOldPair = False
            ' Has to be a producer or consumer with exact name or a sub dependent of it.
            If BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(oldName) + ".") OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) OrElse _
               BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(oldName) + ".") Then
                isOldPair = True
            End If
            If Not isOldPair Then
                newList.Add(pcPair)
            End If
        Next

        component.setEventBindingsInSelf(newList)

        Dim consumerProperty As String
        Dim consumerValue As String
        Dim isOldGroupPair As Boolean
        Dim consumer As String
        Dim consumerItems() As String
        Dim remainingConsumers As String

        ' Each compositor gets a fresh filtered list. The compositor being removed is normally
        ' already gone from the groups, so only the others are cleaned.
        For Each group In component.GetAttributeGroups()
            newList = New ArrayList(10)
            currentCompositor = DirectCast(group.Value, ComponentAttributeGroup)
            oldList = DirectCast(currentCompositor.GetAllEventBindings(), ArrayList)

            For Each pcPair In oldList
                isOldGroupPair = False
                ' Has to be a producer or consumer with exact name or a sub dependent of it.
                If BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) OrElse _
                   BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(oldName) + ".") OrElse _
                   BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) OrElse _
                   BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(oldName) + ".") Then
                    isOldGroupPair = True
                End If

                If Not isOldGroupPair Then
                    newList.Add(pcPair)
                End If
            Next

            ' Creating a new list is better than modifying the attributes.
            currentCompositor.eventBindings = newList

            ' Remove the compositor from the consumer list.
            ' Every consumer list of the compositor is cleaned: "Consumers", "Button-Consumers"
            ' and suffixed lists such as "NextPage-Consumers".
            For Each consumerProperty In GetConsumerListNames(currentCompositor)
                consumerValue = currentCompositor.GetPropertyString(consumerProperty, False)

                If consumerValue IsNot Nothing AndAlso consumerValue.Trim() <> "" Then
                    remainingConsumers = ""
                    consumerItems = consumerValue.Split(","c)
                    For Each consumer In consumerItems
                        If Not BaseClasses.Utils.StringUtils.InvariantUCase(consumer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) AndAlso Not BaseClasses.Utils.StringUtils.InvariantUCase(consumer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(oldName) + "-") Then
                            If remainingConsumers.Length > 0 Then
                                remainingConsumers += ","
                            End If
                            remainingConsumers += consumer
                        End If
                    Next
                    currentCompositor.CreateOrUpdatePassthroughAttribute(consumerProperty, remainingConsumers)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rewrites every reference to a renamed compositor: the definition's pairs, each compositor's
    ''' pairs, consumer lists, query drivers and ParentControlName. Pairs keep their order, and
    ''' unmatched pairs are copied unchanged.
    ''' </summary>
    Friend Shared Sub RenameBindingReferences(ByVal oldName As String, ByVal newName As String, ByVal component As ComponentDefinition)
        Dim currentCompositor As ComponentAttributeGroup
        Dim group As DictionaryEntry
        Dim pcPair As ComponentDefinitionTypes.ProducerConsumerPair
        Dim oldList As ArrayList
        Dim newList As New ArrayList()
        oldList = DirectCast(component.GetEventBindingsForSelf(), ArrayList)

        Dim renamedPair As ComponentDefinitionTypes.ProducerConsumerPair
        Dim consumerProperty As String
        Dim consumerValue As String
        Dim renamedGroupPair As ComponentDefinitionTypes.ProducerConsumerPair
        Dim consumer As String
        Dim consumerItems() As String
        Dim renamedConsumers As String
        Dim parentControl As String

        For Each pcPair In oldList
            renamedPair = Nothing
            ' Exact names are replaced outright. Dotted members keep their member part: with
            ' oldName "Pager" and newName "Pg", "Pager.NextPage" becomes "Pg.NextPage". The
            ' consumer test starts again from the original pair.
            If BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) Then
                renamedPair = New ComponentDefinitionTypes.ProducerConsumerPair(newName, pcPair.Consumer)
            ElseIf BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(oldName) + ".") Then
                renamedPair = New ComponentDefinitionTypes.ProducerConsumerPair(pcPair.Producer.Replace(oldName + ".", newName + "."), pcPair.Consumer)
            End If
            If BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) Then
                renamedPair = New ComponentDefinitionTypes.ProducerConsumerPair(pcPair.Producer, newName)
            ElseIf BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(oldName) + ".") Then
                renamedPair = New ComponentDefinitionTypes.ProducerConsumerPair(pcPair.Producer, pcPair.Consumer.Replace(oldName + ".", newName + "."))
            End If

            If renamedPair IsNot Nothing Then
                newList.Add(renamedPair)
            Else
                newList.Add(pcPair)
            End If
        Next

        ' The definition-level list is written before the compositors are visited, and the loop
        ' below covers every group, including the one just renamed.
        component.setEventBindingsInSelf(newList)

        For Each group In component.GetAttributeGroups()
            newList = New ArrayList(10)
            currentCompositor = DirectCast(group.Value, ComponentAttributeGroup)
            oldList = DirectCast(currentCompositor.GetAllEventBindings(), ArrayList)

            For Each pcPair In oldList
                renamedGroupPair = Nothing
                If BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) Then
                    renamedGroupPair = New ComponentDefinitionTypes.ProducerConsumerPair(newName, pcPair.Consumer)
                ElseIf BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Producer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(oldName) + ".") Then
                    renamedGroupPair = New ComponentDefinitionTypes.ProducerConsumerPair(pcPair.Producer.Replace(oldName + ".", newName + "."), pcPair.Consumer)
                End If
                If BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) Then
                    renamedGroupPair = New ComponentDefinitionTypes.ProducerConsumerPair(pcPair.Producer, newName)
                ElseIf BaseClasses.Utils.StringUtils.InvariantUCase(pcPair.Consumer).StartsWith(BaseClasses.Utils.StringUtils.InvariantUCase(oldName) + ".") Then
                    renamedGroupPair = New ComponentDefinitionTypes.ProducerConsumerPair(pcPair.Producer, pcPair.Consumer.Replace(oldName + ".", newName + "."))
                End If

                If renamedGroupPair IsNot Nothing Then
                    newList.Add(renamedGroupPair)
                Else
                    newList.Add(pcPair)
                End If
            Next

            ' Rename the compositor in the consumer list.
            ' The lists are chosen the same way as in DetachComponentBindings: every consumer
            ' list, including suffixed ones.
            For Each consumerProperty In GetConsumerListNames(currentCompositor)
                consumerValue = currentCompositor.GetPropertyString(consumerProperty, False)

                If consumerValue IsNot Nothing AndAlso consumerValue.Trim() <> "" Then
                    renamedConsumers = ""
                    consumerItems = consumerValue.Split(","c)
                    For Each consumer In consumerItems
                        If renamedConsumers.Length > 0 Then
                            renamedConsumers += ","
                        End If
                        If BaseClasses.Utils.StringUtils.InvariantUCase(consumer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) Then
                            renamedConsumers += newName
                        Else
                            renamedConsumers += consumer
                        End If
                    Next
                    currentCompositor.CreateOrUpdatePassthroughAttribute(consumerProperty, renamedConsumers)
                End If
            Next

            ' The rename is handed to the compositor's own query so drivers inside its where
            ' clauses follow it.
            currentCompositor.RenameDriverInQuery(oldName, newName)

            ' Child panels that name the renamed compositor as their parent control are pointed at
            ' the new name, compared case-insensitively.
            If currentCompositor.IsPropertyExists("ParentControlName", False) Then
                parentControl = currentCompositor.GetPropertyString("ParentControlName", False)
                If BaseClasses.Utils.StringUtils.InvariantUCase(parentControl).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(oldName)) Then
                    currentCompositor.CreateOrUpdatePassthroughAttribute("ParentControlName", newName)
                End If
            End If

            ' Creating a new list is better than modifying the attributes.
            currentCompositor.eventBindings = newList
        Next
    End Sub

#End Region

#Region "Compositors"

    Friend Shared Function GetCompositorType(ByVal compositorName As String, ByVal component As ComponentDefinition) As String

        ' Returns the "Type" attribute that EnsureCompositor wrote when the group was created.
        ValidateCompositorName(compositorName, component)

        Return component.GetCompositorAttribute(compositorName, "Type")

    End Function

    Friend Shared Function CompositorExists(ByVal compositorName As String, ByVal component As ComponentDefinition) As Boolean

        ' A blank name throws instead of returning False, so callers such as ApplyFilterList and
        ' RemoveEventBindingsFor must pass a real name.
        ValidateCompositorName(compositorName, component)

        Return component.IsCompositorExisting(compositorName)
    End Function

    Friend Shared Function HasCompositorAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal component As ComponentDefinition) As Boolean

        ' The name and the attribute name are both checked before the lookup;
        ' GetCompositorAttributeValue below applies the same checks.
        ValidateCompositorName(compositorName, component)
        If (attributeName Is Nothing) OrElse (attributeName.Trim() = "") Then
            Throw (New ArgumentException("The attribute name cannot be nothing or empty."))
        End If

        Return component.IsCompositorAttributeExisting(compositorName, attributeName)

    End Function

    Friend Shared Function GetCompositorAttributeValue(ByVal compositorName As String, ByVal attributeName As String, ByVal component As ComponentDefinition) As String
        ValidateCompositorName(compositorName, component)
        If (attributeName Is Nothing) OrElse (attributeName.Trim() = "") Then
            Throw (New ArgumentException("The attribute name cannot be nothing or empty."))
        End If

        Return component.GetCompositorAttribute(compositorName, attributeName)
    End Function

#End Region

#Region "Remove/Rename Compositors"

    Friend Shared Sub RemoveCompositorAndBindings(ByVal oldName As String, ByVal component As ComponentDefinition)

        ' Missing compositors return silently, so removal can be repeated with the same name.
        ValidateCompositorName(oldName, component)

        If Not CompositorExists(oldName, component) Then
            Return
        End If 'if does not exist

        ' The group is removed first, so DetachComponentBindings then walks only the remaining
        ' compositors while it cleans references to the old name.
        component.RemoveCompositor(oldName)

        DetachComponentBindings(oldName, component)

    End Sub

    Friend Shared Sub RenameCompositorAndBindings(ByVal oldName As String, ByVal newName As String, ByVal component As ComponentDefinition)
        ' The old name is checked for blankness; a blank newName throws ArgumentNullException even
        ' though the value is not Nothing.
        ValidateCompositorName(oldName, component)

        If (newName Is Nothing) OrElse (newName.Trim() = "") Then
            Throw (New ArgumentNullException("newNamw"))
        End If

        If Not CompositorExists(oldName, component) Then
            ' If does not exist, just return
            Return
        End If

        ' Order matters. The group is renamed first, then binding pairs, consumer lists and query
        ' drivers, and finally any property, redirect tag, pagination entry or InsideControl that
        ' still holds the old name.
        component.RenameCompositor(oldName, newName)

        RenameBindingReferences(oldName, newName, component)

        ' Update the properties that refer to this compositor,
        ' such as the redirectURL and the pagination attributes.
        RenameDriverReferences(component, oldName, newName)

    End Sub

#End Region

#Region "Resource Renaming"

    ''' <summary>
    ''' Has no body; its parameters match RenameDriverReferences.
    ''' </summary>
    Friend Shared Sub EmptyHook(ByVal cdf As ComponentDefinition, ByVal replaceTable As String, ByVal withTable As String)

    End Sub

    ''' <summary>
    ''' For every compositor, replaces the old name in whole property values, in {name: tags of
    ''' redirect URLs, in pagination list entries and in the InsideControl attribute.
    ''' </summary>
    Friend Shared Sub RenameDriverReferences(ByVal cdf As ComponentDefinition, ByVal replaceTable As String, ByVal withTable As String)
        Dim compositorGroups As ComponentAttributeGroup() = cdf.GetCompositors()

        For Each group As ComponentAttributeGroup In compositorGroups

            Dim groupPropNames As System.Collections.ICollection = group.GetPropertyNames()
            ' A compositor with no properties skips straight to the InsideControl check.
            If IsNothing(groupPropNames) = False AndAlso groupPropNames.Count > 0 Then

                Dim groupPropNameArr As System.Array
                ' The names are copied into an array before the loop because the loop writes
                ' properties, and writing to the collection being enumerated would break the
                ' enumerator.
                groupPropNameArr = System.Array.CreateInstance(GetType(System.String), groupPropNames.Count)

                groupPropNames.CopyTo(groupPropNameArr, 0)

                For Each groupPropName As String In groupPropNameArr
                    ' Check if the attributes value equals the name being replaced
                    If BaseClasses.Utils.StringUtils.InvariantUCase(group.GetPropertyString(groupPropName, False)).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(replaceTable)) Then

                        group.CreateOrUpdatePassthroughAttribute(groupPropName, withTable)
                    End If

                    ' Update the RedirectURL property if changed
                    Dim RedirectURLAttributeName As String = "Button-RedirectURL"
                    ' Applies to both redirect spellings. The button-level name is read first and
                    ' the compositor-level one is the fallback if that read throws; the result is
                    ' written back under the property currently being visited.
                    If groupPropName = "RedirectURL" Or groupPropName = RedirectURLAttributeName Then
                        Dim redirectURL As String
                        Try
                            redirectURL = group.GetPropertyString(RedirectURLAttributeName, False)
                        Catch ex As Exception
                            'If redirect is not found under button property then check directly under compositor 
                            redirectURL = group.GetPropertyString("RedirectURL", False)
                        End Try
                        ' Each tag is replaced only when it names the old name, compared
                        ' case-sensitively. For example, "Show.aspx?Id={Table1:PK}"
                        ' matches "{Table1:", which becomes "{" followed by NameFormatter.ToIdentifier of the
                        ' new name and ":"; "{Table10:" stays.
                        Dim tagRegex As New Regex("\{[^{}:]*:")
                        Dim tagMatch As Match
                        Dim tagMatches As MatchCollection = tagRegex.Matches(redirectURL)
                        Dim renamedURL As String = redirectURL
                        ' Matches are replaced from last to first so each Remove/Insert leaves the
                        ' Index of every earlier match valid, even when the new tag is longer or
                        ' shorter than the old one.
                        For tagIndex As Integer = tagMatches.Count - 1 To 0 Step -1
                            tagMatch = tagMatches(tagIndex)
                            If tagMatch.Value = "{" + replaceTable + ":" Then
                                renamedURL = renamedURL.Remove(tagMatch.Index, tagMatch.Length).Insert(tagMatch.Index, "{" + NameFormatter.ToIdentifier(withTable) + ":")
                            End If
                        Next
                        ' Written back only when a tag actually changed, which avoids rewriting
                        ' unchanged URLs.
                        If renamedURL <> redirectURL Then
                            group.CreateOrUpdatePassthroughAttribute(groupPropName, renamedURL)
                        End If
                    End If

                    ' The four pagination attributes hold comma lists such as
                    ' "Pager-CurrentPage,Other-CurrentPage", built by SetPassThroughAttributeList.
                    ' The old name is therefore replaced in each matching entry, not as the whole value.
                    If BaseClasses.Utils.StringUtils.InvariantUCase(groupPropName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("PaginationCurrentPage")) Then
                        ' Contains is only a quick filter; RenamePaginationEntries then renames
                        ' whole entries only. With "Pager" renamed to "Pg",
                        ' "pager-currentpage,Other-CurrentPage" becomes
                        ' "Pg-CurrentPage,Other-CurrentPage".
                        If BaseClasses.Utils.StringUtils.InvariantUCase(group.GetPropertyString(groupPropName, False)).Contains(BaseClasses.Utils.StringUtils.InvariantUCase(replaceTable)) Then
                            Dim str As String = group.GetPropertyString(groupPropName, False)
                            str = RenamePaginationEntries(str, "CurrentPage", replaceTable, withTable)
                            group.CreateOrUpdatePassthroughAttribute(groupPropName, str)
                        End If
                    End If

                    If BaseClasses.Utils.StringUtils.InvariantUCase(groupPropName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("PaginationTotalItems")) Then
                        If BaseClasses.Utils.StringUtils.InvariantUCase(group.GetPropertyString(groupPropName, False)).Contains(BaseClasses.Utils.StringUtils.InvariantUCase(replaceTable)) Then
                            Dim str As String = group.GetPropertyString(groupPropName, False)
                            str = RenamePaginationEntries(str, "TotalItems", replaceTable, withTable)
                            group.CreateOrUpdatePassthroughAttribute(groupPropName, str)
                        End If
                    End If

                    If BaseClasses.Utils.StringUtils.InvariantUCase(groupPropName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("PaginationTotalPages")) Then
                        If BaseClasses.Utils.StringUtils.InvariantUCase(group.GetPropertyString(groupPropName, False)).Contains(BaseClasses.Utils.StringUtils.InvariantUCase(replaceTable)) Then
                            Dim str As String = group.GetPropertyString(groupPropName, False)
                            str = RenamePaginationEntries(str, "TotalPages", replaceTable, withTable)
                            group.CreateOrUpdatePassthroughAttribute(groupPropName, str)
                        End If
                    End If

                    If BaseClasses.Utils.StringUtils.InvariantUCase(groupPropName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("PaginationPageSize")) Then
                        If BaseClasses.Utils.StringUtils.InvariantUCase(group.GetPropertyString(groupPropName, False)).Contains(BaseClasses.Utils.StringUtils.InvariantUCase(replaceTable)) Then
                            Dim str As String = group.GetPropertyString(groupPropName, False)
                            str = RenamePaginationEntries(str, "PageSize", replaceTable, withTable)
                            group.CreateOrUpdatePassthroughAttribute(groupPropName, str)
                        End If
                    End If

                Next

            End If

            ' Check if there is an InsideControl attribute
            If group.IsAttributePresent("InsideControl") Then

                ' Check if that attributes value equals the renamed compositor
                If BaseClasses.Utils.StringUtils.InvariantUCase(group.GetAttribute("InsideControl")).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(replaceTable)) Then
                    ' Compositors placed inside the renamed one follow it, so placement written by
                    ' CompositorCreateAttribute keeps pointing at an existing control.
                    group.UpdateAttribute("InsideControl", withTable)
                End If
            End If

        Next
    End Sub

#End Region

#Region "Components"

    ''' <summary>
    ''' Creates the compositor if it does not exist yet.
    ''' </summary>
    ''' <param name="compositorName">name of the compositor.</param>
    ''' <param name="compositorType">type of the compositor.</param>
    Friend Shared Sub EnsureCompositor(ByVal compositorName As String, ByVal compositorType As String, ByVal component As ComponentDefinition)

        ' Both checks throw ArgumentException, so a compositor is never added without a name and a
        ' type.
        ValidateCompositorName(compositorName, component)

        If (compositorType Is Nothing) OrElse (compositorType.Trim() = "") Then
            Throw (New ArgumentException("The type cannot be nothing of empty"))
        End If

        ' An existing compositor is left alone even if its type differs. Ensuring "X" as "Html"
        ' when "X" is already a "Text" compositor keeps "Text", and later calls work on that
        ' group.
        If Not CompositorExists(compositorName, component) Then
            Dim compositor As ComponentAttributeGroup = New ComponentAttributeGroup(Nothing)
            ' Name and Type are set before AddCompositor, which registers the group under
            ' compositorName; KeepOnlyCompositors later reads this Name attribute.
            compositor.CreateOrUpdateAttribute("Name", compositorName)
            compositor.CreateOrUpdateAttribute("Type", compositorType)
            component.AddCompositor(compositorName, compositor)
        End If

    End Sub

    Friend Shared Sub SetCompositorAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal attributeValue As String, ByVal component As ComponentDefinition)

        ' Only the compositor and attribute names are checked; Nothing or an empty value is passed
        ' through to the definition as is.
        ValidateCompositorName(compositorName, component)

        If (attributeName Is Nothing) OrElse (attributeName.Trim() = "") Then
            Throw (New ArgumentException("The attribute name cannot be nothing or empty."))
        End If

        component.CreateOrUpdateCompositorAttribute(compositorName, _
            attributeName, _
            attributeValue)

    End Sub

    ''' <summary>
    ''' Usually, this is same as SetCompositorAttribute, except for a few values such as Target.
    ''' If Target is an empty string, then no attribute is passed - not even an empty target="" attribute is passed.
    ''' Setting on Compositor will result in attributes to be passed out all the time.
    ''' Hence .. passthrough.
    ''' </summary>
    Friend Shared Sub SetCompositorPassThroughAttribute(ByVal compositorName As String, ByVal attributeName As String, ByVal attributeValue As String, ByVal component As ComponentDefinition)
        ' Same checks as SetCompositorAttribute, but the value is stored as a passthrough
        ' attribute with the default passthrough type.
        ValidateCompositorName(compositorName, component)

        If (attributeName Is Nothing) OrElse (attributeName.Trim() = "") Then
            Throw (New ArgumentException("The attribute name cannot be nothing or empty."))
        End If

        component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, _
            attributeName, _
            attributeValue)

    End Sub

    Friend Shared Sub SetPassThroughAttributeWithType(ByVal compositorName As String, ByVal attributeName As String, ByVal attributeValue As String, ByVal underlyingType As PassThroughValueType, ByVal component As ComponentDefinition)
        ' Same as SetCompositorPassThroughAttribute, with the caller choosing between
        ' PassThroughValue and PassThroughValueAsSpecified.
        ValidateCompositorName(compositorName, component)

        If (attributeName Is Nothing) OrElse (attributeName.Trim() = "") Then
            Throw (New ArgumentException("The attribute name cannot be nothing or empty."))
        End If

        component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, _
            attributeName, _
            attributeValue, underlyingType)

    End Sub

    ''' <summary>
    ''' Keeps only compositors whose upper-case invariant Name is a key in compositorsToKeep, for
    ''' example "GRID1" for "Grid1", and removes the rest with their bindings.
    ''' </summary>
    Friend Shared Sub KeepOnlyCompositors(ByVal compositorsToKeep As Hashtable, ByVal component As ComponentDefinition)

        If compositorsToKeep Is Nothing Then
            Throw (New ArgumentException("The compositors to keep cannot be nothing."))
        End If
        If component Is Nothing Then
            Throw (New ArgumentException("The component cannot be nothing."))
        End If

        Dim attrGroup As ComponentAttributeGroup
        Dim compositor As String
        Dim removeList As New System.Collections.ArrayList(10)
        Dim attributeEntry As DictionaryEntry
        Dim compositorEntries As New ArrayList()
        Dim entryKey As String
        Dim compositorId As String

        Dim cdfEnumerator As IDictionaryEnumerator = component.GetAttributeGroups().GetEnumerator()

        ' Entries with an empty key are dropped by copying the others aside, clearing the table
        ' and re-adding them.
        While (cdfEnumerator.MoveNext())
            attributeEntry = CType(cdfEnumerator.Current, DictionaryEntry)
            entryKey = CStr(attributeEntry.Key)
            If (entryKey <> "") Then
                compositorEntries.Add(attributeEntry)
            End If
        End While

        ' Keep only the entries with a name
        component.GetAttributeGroups().Clear()

        For Each attributeEntry In compositorEntries
            component.GetAttributeGroups().Add(attributeEntry.Key, attributeEntry.Value)
        Next attributeEntry

        For Each attributeEntry In component.GetAttributeGroups()
            attrGroup = DirectCast(attributeEntry.Value, ComponentAttributeGroup)
            compositorId = attrGroup.GetAttribute("Name")
            ' Groups without a Name attribute are kept. Names are only collected here, because
            ' RemoveCompositorAndBindings changes the group table and cannot run while it is being
            ' enumerated.
            If compositorId IsNot Nothing AndAlso Not compositorsToKeep.Contains(compositorId.ToUpper(CultureInfo.InvariantCulture)) Then
                removeList.Add(compositorId)
            End If
        Next

        ' RemoveCompositorAndBindings returns early for a name that is no longer present, so a
        ' name collected twice does no harm.
        For Each compositor In removeList
            'recheck that compositor was not previously removed
            RemoveCompositorAndBindings(compositor, component)
        Next compositor
    End Sub

    Private Shared Sub CreateImageButtonCompositor(ByVal compositorName As String, ByVal consumerName As String, ByVal consumerType As String, ByVal buttonLabel As String, ByVal imageUrl As String, ByVal disabledImageUrl As String, ByVal causesValidation As String, ByVal commandName As String, ByVal coupleProducerAndConsumer As Boolean, ByVal commandArgument As String, ByVal consumers As ArrayList, ByVal redirectUrl As String, ByVal redirectArgument As String, ByVal tooltip As String, ByVal createTooltipAsResource As Boolean, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition, ByVal confirmMessage As String, Optional ByVal mouseOverImageUrl As String = Nothing, Optional ByVal mouseOutImageUrl As String = Nothing)

        ValidateCompositorName(compositorName, component)

        ' An existing compositor returns at once; none of its attributes, bindings or placement
        ' are refreshed.
        Dim compositorExists As Boolean = component.IsCompositorExisting(compositorName)
        If compositorExists Then
            Return
        End If

        EnsureCompositor(compositorName, "ImageButton", component)

        ' Image buttons store plain attribute names such as "ImageURL" and "CommandName", while
        ' plain buttons use "Button-" names. Each value is written only when non-blank.
        If (Not imageUrl Is Nothing) AndAlso (imageUrl.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "ImageURL", imageUrl)
        End If

        If (Not causesValidation Is Nothing) AndAlso (causesValidation.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "CausesValidation", causesValidation)
        End If

        If (Not commandName Is Nothing) AndAlso (commandName.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "CommandName", commandName)

            ' Add the producer only when the commandName is also present
            If coupleProducerAndConsumer AndAlso (Not consumerName Is Nothing) AndAlso (consumerName.Trim() <> "") Then
                CreateProducerConsumerBindings(compositorName, "ImageButton", consumerName, consumerType, False, component)
            End If
        End If

        If (Not commandArgument Is Nothing) AndAlso (commandArgument.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "CommandArgument", commandArgument)
        End If

        Dim consumer As String
        Dim type As PassThroughValueType
        Dim mouseOverScript As String
        Dim mouseOutScript As String

        If (Not consumers Is Nothing) AndAlso consumers.Count > 0 Then
            ' Every listed consumer is bound with producer type "ImageButton". That type falls to
            ' the general case of CreateProducerConsumerBindings, so each name lands in the plain
            ' "Consumers" list.
            For Each consumer In consumers
                CreateProducerConsumerBindings(compositorName, "ImageButton", consumer, consumerType, False, component)
            Next
        End If

        If (Not redirectUrl Is Nothing) AndAlso (redirectUrl.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "RedirectURL", redirectUrl)
        End If
        If (Not redirectArgument Is Nothing) AndAlso (redirectArgument.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "RedirectArgument", redirectArgument)
        End If
        If (Not tooltip Is Nothing) AndAlso (tooltip.Trim() <> "") Then
            type = PassThroughValueType.PassThroughValue
            If (createTooltipAsResource = False) Then
                type = PassThroughValueType.PassThroughValueAsSpecified
            End If
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "ToolTip", tooltip, type)
        End If

        If (Not confirmMessage Is Nothing) AndAlso (confirmMessage.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "ConfirmMessage", confirmMessage)
        End If
        ' Only Nothing is skipped here, unlike the blank checks above. "img/over.png" gives the
        ' script this.src='img/over.png', and an empty string gives this.src=''.
        If (Not mouseOverImageUrl Is Nothing) Then
            mouseOverScript = "this.src='" + mouseOverImageUrl + "'"
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "onmouseover", mouseOverScript)
        End If
        If (Not mouseOutImageUrl Is Nothing) Then
            mouseOutScript = "this.src='" + mouseOutImageUrl + "'"
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, "onmouseout", mouseOutScript)
        End If

        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

    Private Shared Sub CreatePlainButtonCompositor(ByVal compositorName As String, ByVal consumerName As String, ByVal consumerType As String, ByVal buttonLabel As String, ByVal causesValidation As String, ByVal commandName As String, ByVal coupleProducerAndConsumer As Boolean, ByVal commandArgument As String, ByVal consumers As ArrayList, ByVal redirectUrl As String, ByVal _
     redirectArgument As String, ByVal tooltip As String, ByVal createTooltipAsResource As Boolean, ByVal buttonTextText As String, ByVal createButtonTextAsResource As Boolean, ByVal layoutName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)

        ValidateCompositorName(compositorName, component)

        ' Existing buttons are returned unchanged, so ApplyFilterList can call this on every
        ' refresh without duplicating bindings.
        Dim compositorExists As Boolean = component.IsCompositorExisting(compositorName)
        If compositorExists Then
            Return
        End If

        EnsureCompositor(compositorName, "Button", component)

        ' layoutName must not be Nothing; slashes are turned into backslashes as in the menu,
        ' header and footer builders.
        component.CreateOrUpdateCompositorAttribute(compositorName, "Layout", layoutName.Replace("/", "\"))

        Dim type As PassThroughValueType
        If (Not buttonTextText Is Nothing) AndAlso (buttonTextText.Trim() <> "") Then
            type = PassThroughValueType.PassThroughValue
            If (createButtonTextAsResource = False) Then
                type = PassThroughValueType.PassThroughValueAsSpecified
            End If
            ' Every attribute name here is "Button-" plus the plain key, for example "Button-Text"
            ' and "Button-CommandName", matching the Button* constants of the class.
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, String.Format(PairFormatThird, "Button", TextKey), buttonTextText, type)
        End If

        If (Not causesValidation Is Nothing) AndAlso (causesValidation.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, String.Format(PairFormatThird, "Button", CausesValidationKey), causesValidation)
        End If
        If (Not commandName Is Nothing) AndAlso (commandName.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, String.Format(PairFormatThird, "Button", CommandNameKey), commandName)

            ' Add the producer only when the commandName is also present
            If coupleProducerAndConsumer AndAlso (Not consumerName Is Nothing) AndAlso (consumerName.Trim() <> "") Then
                CreateProducerConsumerBindings(compositorName, "Button", consumerName, consumerType, False, component)
            End If
        End If

        If (Not commandArgument Is Nothing) AndAlso (commandArgument.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, String.Format(PairFormatThird, "Button", CommandArgumentKey), commandArgument)
        End If

        Dim consumer As String
        Dim tooltipType As PassThroughValueType

        If (Not consumers Is Nothing) AndAlso consumers.Count > 0 Then
            For Each consumer In consumers
                ' Producer type "Button" sends each consumer to the "Button-Consumers" list, which
                ' GetConsumerNames does not read but the remove and rename methods do.
                CreateProducerConsumerBindings(compositorName, "Button", consumer, consumerType, False, component)
            Next
        End If

        If Not (redirectUrl Is Nothing) AndAlso (redirectUrl.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, String.Format(PairFormatThird, "Button", RedirectUrlKey), redirectUrl)
        End If
        If Not (redirectArgument Is Nothing) AndAlso (redirectArgument.Trim() <> "") Then
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, String.Format(PairFormatThird, "Button", RedirectArgumentKey), redirectArgument)
        End If
        If Not (tooltip Is Nothing) AndAlso (tooltip.Trim() <> "") Then
            tooltipType = PassThroughValueType.PassThroughValue
            If (createTooltipAsResource = False) Then
                tooltipType = PassThroughValueType.PassThroughValueAsSpecified
            End If
            component.CreateOrUpdateCompositorPassthroughAttribute(compositorName, String.Format(PairFormatThird, "Button", ToolTipKey), tooltip, tooltipType)
        End If

        CompositorCreateAttribute(compositorName, insideControl, insideItemTemplate, component)
    End Sub

#End Region

#Region "Field Display Styles"

    Private Shared Function IsInputFieldCompositor(ByVal compositorName As String, ByVal component As ComponentDefinition) As Boolean
        ValidateCompositorName(compositorName, component)

        ' A missing compositor or a missing FieldDisplayStyle gives False; otherwise the style
        ' must match one of six editable names exactly, including case.
        If Not component.IsCompositorExisting(compositorName) Then
            Return False
        End If

        If Not component.IsCompositorAttributeExisting(compositorName, "FieldDisplayStyle") Then
            Return False
        End If

        Dim fieldDisplayStyle As String = component.GetCompositorAttribute(compositorName, "FieldDisplayStyle")
        Select Case fieldDisplayStyle
            Case "TextBox", "DropDownList", "ListBox", "RadioButtonList", "CheckBox", "FileUpload"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Editable fields accept the same six styles as IsInputFieldCompositor; read-only fields
    ''' accept a separate set of six display styles, and any other value gives False.
    ''' </summary>
    Private Shared Function IsSupportedDisplayStyle(ByVal fieldDisplayStyle As String, ByVal isEditable As Boolean) As Boolean
        If isEditable Then
            Select Case fieldDisplayStyle
                Case "TextBox", "DropDownList", "ListBox", "RadioButtonList", "CheckBox", "FileUpload"
                    Return True
            End Select
        Else
            Select Case fieldDisplayStyle
                Case "Literal", "Label", "ImageButton", "LinkButton", "PushButton", "Image"
                    Return True
            End Select
        End If
        Return False
    End Function

    ''' <summary>
    ''' Picks a control style from the data type and edit flag. "Boolean" gives CheckBox when
    ''' editable and Literal otherwise. "Image" always gives Image. "Country" and "USA State" give
    ''' DropDownList when editable. Type names are compared in upper case.
    ''' </summary>
    Friend Shared Function ChooseFieldDisplayStyle(ByVal fieldDataType As String, ByVal createDropDown As Boolean, ByVal possibleDropDownValues As String, ByVal enableUserEdit As Boolean) As String

        Dim fieldDisplayStyle As String = "Literal"
        Dim possibleValues As Boolean

        Select Case BaseClasses.Utils.StringUtils.InvariantUCase(fieldDataType)

            Case BaseClasses.Utils.StringUtils.InvariantUCase("Boolean")
                If enableUserEdit Then
                    fieldDisplayStyle = "CheckBox"
                End If

            Case BaseClasses.Utils.StringUtils.InvariantUCase("Image")
                fieldDisplayStyle = "Image"

            Case BaseClasses.Utils.StringUtils.InvariantUCase("Country"), BaseClasses.Utils.StringUtils.InvariantUCase("USA State")
                If enableUserEdit Then
                    fieldDisplayStyle = "DropDownList"
                End If

            ' Here possibleDropDownValues must not be Nothing, because IndexOf is called on it.
            ' Editable with createDropDown, or with a comma list such as "Red,Green", gives
            ' DropDownList; editable "Red" alone gives TextBox; read-only gives Literal.
            Case Else
                possibleValues = False
                If possibleDropDownValues.IndexOf(",") >= 0 Then
                    possibleValues = True
                End If

                If enableUserEdit AndAlso createDropDown Then
                    ' Enable edit, create dropdown
                    fieldDisplayStyle = "DropDownList"
                ElseIf enableUserEdit AndAlso possibleValues Then
                    ' Enable edit, choose from the possible values
                    fieldDisplayStyle = "DropDownList"
                ElseIf enableUserEdit Then
                    fieldDisplayStyle = "TextBox"
                Else
                    fieldDisplayStyle = "Literal"
                End If
        End Select

        Return fieldDisplayStyle

    End Function

#End Region

#Region "Event Bindings"

    ''' <summary>
    ''' Concatenates the definition's own pairs with each compositor's pairs, in group enumeration
    ''' order, into a new list; the capacity of 100 is only a starting size.
    ''' </summary>
    Private Shared Function GetAllEventBindings(ByVal cdf As ComponentDefinition) As ArrayList
        Dim compositor As ComponentAttributeGroup
        Dim allBindingList As New ArrayList(100)

        allBindingList.AddRange(DirectCast(cdf.GetEventBindingsForSelf(), ArrayList))

        For Each group As DictionaryEntry In cdf.GetAttributeGroups()
            compositor = DirectCast(group.Value, ComponentAttributeGroup)
            allBindingList.AddRange(DirectCast(compositor.GetAllEventBindings(), ArrayList))
        Next
        Return allBindingList

    End Function

    ''' <summary>
    ''' Appends to the target each pair from allBindingList whose producer and consumer, compared
    ''' case-insensitively, do not both match a pair in the source list. Repeats inside
    ''' allBindingList are not collapsed, because they are compared only with the source.
    ''' </summary>
    Private Shared Sub AddMissingGroupEventBindings(ByVal sourceEventBindinglist As ArrayList, ByVal targetEventBindingList As ArrayList, ByVal allBindingList As ArrayList)
        Dim groupEventBinding As ComponentDefinitionTypes.ProducerConsumerPair
        Dim newEventBindinglist As New ArrayList(10)
        ' first step is to check for duplicates
        For Each groupEventBinding In allBindingList
            Dim found As Boolean = False
            For Each barEventBinding As ComponentDefinitionTypes.ProducerConsumerPair In sourceEventBindinglist
                If BaseClasses.Utils.StringUtils.InvariantUCase(groupEventBinding.Consumer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(barEventBinding.Consumer)) Then
                    If BaseClasses.Utils.StringUtils.InvariantUCase(groupEventBinding.Producer).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(barEventBinding.Producer)) Then
                        ' already a duplicate. No need to add it
                        found = True
                        Exit For
                    End If
                End If
            Next
            If Not found Then
                newEventBindinglist.Add(groupEventBinding)
            End If
        Next

        ' Additions are collected first and appended after the loop, so the source is not changed
        ' while it is enumerated, even when the same list is passed as source and target.
        If newEventBindinglist.Count > 0 Then
            ' Add all items to the binding list
            targetEventBindingList.AddRange(newEventBindinglist)
        End If
    End Sub

    ''' <summary>
    ''' Adds one consumer entry to a producer's consumer list. The list is "Consumers", or
    ''' "&lt;suffix&gt;-Consumers" when a suffix is given; the entry is the consumer name, or
    ''' "consumer-prefix" when a prefix is given.
    ''' </summary>
    Private Shared Sub CreateCompositorProducerForEventBehavior(ByVal consumerName As String, ByVal producerName As String, ByVal namePrefix As String, ByVal nameSuffix As String, ByVal updateCompBasedProds As Boolean, ByVal cdf As ComponentDefinition)
        ValidateCompositorName(producerName, cdf)
        If consumerName Is Nothing AndAlso consumerName.Trim() <> "" Then
            Throw New Exception("The consumer name cannot be nothing or empty.")
        End If

        Dim countProperty As String
        ' The producer must already exist, since its properties are read directly from the fetched
        ' group.
        Dim compositor As ComponentAttributeGroup = cdf.GetCompositor(producerName)
        countProperty = "Consumers"
        If nameSuffix IsNot Nothing AndAlso nameSuffix.Trim() <> "" Then
            countProperty = String.Format("{0}-{1}", nameSuffix, "Consumers")
        End If

        Dim producerProperty As String = consumerName
        If namePrefix IsNot Nothing AndAlso namePrefix.Trim() <> "" Then
            producerProperty = String.Format("{0}-{1}", consumerName, namePrefix)
        End If

        Dim values As String
        Dim found As Boolean
        Dim list() As String
        Dim reverseConsumer As String
        Dim reversePrefix As String
        Dim reverseProducer As String
        Dim reverseSuffix As String

        ' The duplicate test compares the bare consumer name with each entry, case-insensitively.
        ' Producer "Pager", consumer "Grid" and suffix "NextPage" turn "NextPage-Consumers" =
        ' "Other" into "Other,Grid", while an existing "grid" leaves it unchanged. A blank or
        ' missing list is set to the single entry.
        If compositor.IsPropertyExists(countProperty, False) Then
            values = compositor.GetPropertyString(countProperty, False)
            If values IsNot Nothing AndAlso values.Trim() <> "" Then
                found = False
                'Split the multiple consumers attached to a producer object
                list = Split(values, ",")
                For i As Integer = 0 To list.Length - 1
                    If BaseClasses.Utils.StringUtils.InvariantUCase(consumerName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(list(i))) Then
                        found = True
                    End If
                Next
                If Not found Then
                    values = values & "," & producerProperty
                    cdf.CreateOrUpdateCompositorPassthroughAttribute(producerName, countProperty, values)
                End If
            Else
                cdf.CreateOrUpdateCompositorPassthroughAttribute(producerName, countProperty, producerProperty)
            End If
        Else
            cdf.CreateOrUpdateCompositorPassthroughAttribute(producerName, countProperty, producerProperty)
        End If

        ' The reverse call swaps producer with consumer and prefix with suffix, then passes False
        ' so the recursion stops after one level.
        If updateCompBasedProds Then
            ' Register the reverse direction as well.
            reverseProducer = consumerName
            reverseSuffix = namePrefix
            reverseConsumer = producerName
            reversePrefix = nameSuffix
            CreateCompositorProducerForEventBehavior(reverseConsumer, reverseProducer, reversePrefix, reverseSuffix, False, cdf)
        End If
    End Sub

#End Region

#Region "Utility Functions"

    ''' <summary>
    ''' The shared guard for almost every method: a blank name throws ArgumentException and a
    ''' missing component throws ArgumentNullException.
    ''' </summary>
    Private Shared Sub ValidateCompositorName(ByVal compositorName As String, ByVal component As ComponentDefinition)

        If (compositorName Is Nothing) OrElse (compositorName.Trim() = "") Then
            Throw (New ArgumentException("The compositor name cannot be nothing or empty"))
        End If

        If (component Is Nothing) Then
            Throw (New ArgumentNullException("component"))
        End If

    End Sub

    Private Shared Sub ValidateCompositorExists(ByVal compositorName As String, ByVal component As ComponentDefinition)

        ' Throws ArgumentException naming the compositor when it is not in the definition.
        If (Not component.IsCompositorExisting(compositorName)) Then
            Throw (New ArgumentException("The compositor " + compositorName + " does not exist."))
        End If

    End Sub

    ''' <summary>
    ''' Placement is write-once. InsideControl is stored only when absent and non-blank.
    ''' InsideItemTemplate is stored as "True" only when absent and requested, so False never writes
    ''' or clears it. The compositor must already exist.
    ''' </summary>
    Friend Shared Sub CompositorCreateAttribute(ByVal compositorName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean, ByVal component As ComponentDefinition)

        If Not component.GetCompositor(compositorName).IsAttributePresent("InsideControl") Then
            If (Not insideControl Is Nothing) AndAlso (insideControl.Trim() <> "") Then
                component.CreateOrUpdateCompositorAttribute(compositorName, "InsideControl", insideControl)
            End If
        End If

        If Not component.GetCompositor(compositorName).IsAttributePresent("InsideItemTemplate") Then
            If (insideItemTemplate) Then
                component.CreateOrUpdateCompositorAttribute(compositorName, "InsideItemTemplate", insideItemTemplate.ToString())
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the names of all consumer lists of the compositor: "Consumers" and every
    ''' "&lt;suffix&gt;-Consumers" list.
    ''' </summary>
    Private Shared Function GetConsumerListNames(ByVal compositor As ComponentAttributeGroup) As ArrayList
        ' Collects the plain "Consumers" list and every list ending in "-Consumers", such as
        ' "NextPage-Consumers" and "Button-Consumers", using an ordinal, case-sensitive test. A
        ' new list is returned so callers can update properties while looping over it.
        Dim listNames As New ArrayList()
        Dim propNames As System.Collections.ICollection = compositor.GetPropertyNames()
        If propNames IsNot Nothing Then
            For Each propName As String In propNames
                If propName = "Consumers" OrElse propName.EndsWith("-Consumers", StringComparison.Ordinal) Then
                    listNames.Add(propName)
                End If
            Next
        End If
        Return listNames
    End Function

    ''' <summary>
    ''' Renames the entries "&lt;replaceTable&gt;-&lt;member&gt;" of a comma list, compared
    ''' case-insensitively. Other entries are kept as they are.
    ''' </summary>
    Private Shared Function RenamePaginationEntries(ByVal entries As String, ByVal member As String, ByVal replaceTable As String, ByVal withTable As String) As String
        ' Split keeps empty entries and Join restores the same commas, so only matching entries
        ' change. With replaceTable "Pager", withTable "Pg" and member "PageSize",
        ' "A-PageSize,PAGER-PageSize" becomes "A-PageSize,Pg-PageSize".
        Dim items() As String = entries.Split(","c)
        For i As Integer = 0 To items.Length - 1
            If BaseClasses.Utils.StringUtils.InvariantUCase(items(i)).Equals(BaseClasses.Utils.StringUtils.InvariantUCase(replaceTable + "-" + member)) Then
                items(i) = withTable + "-" + member
            End If
        Next
        Return String.Join(",", items)
    End Function

#End Region

End Class
