Option Strict Off
Option Explicit On

Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

Namespace DesignerUI.PageBuilder

    ''' <summary>
    ''' The binding operations of the panel binder: each binds one tag of a panel through the
    ''' compositor helper on this binder's component definition (templates are never the target,
    ''' so bindings are always written).
    ''' </summary>
    Partial Public Class PanelBinder

        ''' <summary>
        ''' True when the compositor shows its field in an input control (TextBox, DropDownList,
        ''' ListBox, RadioButtonList, CheckBox or FileUpload).
        ''' </summary>
        Public Function IsDisplayStyleEditable(ByVal name As String) As Boolean
            If Not _cdfComponent.IsCompositorAttributeExisting(name, "FieldDisplayStyle") Then
                Return False
            End If
            Select Case _cdfComponent.GetCompositorAttribute(name, "FieldDisplayStyle")
                Case "TextBox", "DropDownList", "ListBox", "RadioButtonList", "CheckBox", "FileUpload"
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>
        ''' A FieldValue showing column, fed by the panel it sits in. The display style is chosen
        ''' from the column's type; an existing style is kept while it has the editability asked for.
        ''' </summary>
        Public Sub BindFieldValue(ByVal name As String, ByVal column As Designer.Schema.ColumnDefinition, ByVal editable As Boolean, ByVal createDropDown As Boolean, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            Dim keepStyle As Boolean = CompositorExists(name) AndAlso _cdfComponent.IsCompositorAttributeExisting(name, "FieldDisplayStyle") AndAlso IsDisplayStyleEditable(name) = editable
            CompositorHelper.EnsureCompositor(name, "FieldValue", _cdfComponent)
            BindColumn(name, column)
            If Not keepStyle Then
                _cdfComponent.CreateOrUpdateCompositorAttribute(name, "FieldDisplayStyle", CompositorHelper.ChooseFieldDisplayStyle(column.Type, createDropDown, "", editable))
            End If
            BindToPanel(name, "FieldValue", insideControl)
            CompositorHelper.CompositorCreateAttribute(name, insideControl, insideItemTemplate, _cdfComponent)
        End Sub

        ''' <summary>
        ''' The label of column: a sort link (FieldSort) that sorts recordName's table when
        ''' hyperlink is set, else plain text (Literal). labelText, when given, replaces the text; a
        ''' label with no text shows the column's name (the generator's default label token).
        ''' </summary>
        Public Sub BindFieldLabel(ByVal name As String, ByVal recordName As String, ByVal layoutName As String, ByVal hyperlink As Boolean, ByVal labelText As String, ByVal column As Designer.Schema.ColumnDefinition, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            If hyperlink Then
                CompositorHelper.EnsureCompositor(name, "FieldSort", _cdfComponent)
                ' A label made a sort link is one from now on.
                _cdfComponent.CreateOrUpdateCompositorAttribute(name, "Type", "FieldSort")
            Else
                CompositorHelper.EnsureCompositor(name, "Literal", _cdfComponent)
                ' A sort link no longer sorting is a label.
                If CompositorHelper.GetCompositorType(name, _cdfComponent) = "FieldSort" Then _cdfComponent.CreateOrUpdateCompositorAttribute(name, "Type", "Label")
            End If
            BindColumn(name, column)
            SetLayout(name, layoutName)
            If labelText IsNot Nothing Then
                _cdfComponent.CreateOrUpdateCompositorPassthroughAttribute(name, "Text", labelText)
            ElseIf Not _cdfComponent.GetCompositor(name).IsPassthroughAttributePresent("Text") Then
                _cdfComponent.CreateOrUpdateCompositorPassthroughAttribute(name, "Text", Designer.TableDefinition2.DefaultToken & column.TableAliasName & "%" & column.UniqueName)
            End If
            If hyperlink AndAlso recordName IsNot Nothing AndAlso recordName.Trim() <> "" Then
                CompositorHelper.CreateProducerConsumerBindings(name, "FieldLabel", recordName, "Table", False, _cdfComponent)
            End If
            CompositorHelper.CompositorCreateAttribute(name, insideControl, insideItemTemplate, _cdfComponent)
        End Sub

        ''' <summary>
        ''' A FieldFilter on column that filters consumerName's table; a new filter is a drop-down
        ''' list.
        ''' </summary>
        Public Sub BindFieldFilter(ByVal name As String, ByVal consumerName As String, ByVal layoutName As String, ByVal column As Designer.Schema.ColumnDefinition, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            CompositorHelper.EnsureCompositor(name, "FieldFilter", _cdfComponent)
            BindColumn(name, column)
            If Not _cdfComponent.IsCompositorAttributeExisting(name, "FieldDisplayStyle") Then
                _cdfComponent.CreateOrUpdateCompositorAttribute(name, "FieldDisplayStyle", "DropDownList")
            End If
            SetLayout(name, layoutName)
            CompositorHelper.CreateProducerConsumerBindings(name, "FieldFilter", consumerName, "Table", False, _cdfComponent)
            CompositorHelper.CompositorCreateAttribute(name, insideControl, insideItemTemplate, _cdfComponent)
        End Sub

        ''' <summary>
        ''' The search button of a list of filters; an empty list removes the button.
        ''' </summary>
        Public Sub BindFieldFilterButton(ByVal name As String, ByVal buttonType As String, ByVal imageUrl As String, ByVal layoutName As String, ByVal filters As ArrayList, ByVal consumerName As String, ByVal consumerType As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            CompositorHelper.ApplyFilterList(name, buttonType, imageUrl, layoutName, filters, consumerName, consumerType, insideControl, insideItemTemplate, False, _cdfComponent)
        End Sub

        ''' <summary>
        ''' A table panel showing tableName, linked to its parent panel through foreignKeyName.
        ''' </summary>
        Public Sub BindTable(ByVal name As String, ByVal tableName As String, ByVal foreignKeyName As String, ByVal parentControlName As String, ByVal query As QueryDefinition, ByVal dataSource As String, ByVal dataSourceArg As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            CompositorHelper.ConfigureTableCompositor(name, tableName, foreignKeyName, parentControlName, query, dataSource, dataSourceArg, insideControl, insideItemTemplate, False, _cdfComponent)
        End Sub

        ''' <summary>
        ''' A record panel showing tableName. An add-record panel has no record to read, so it gets
        ''' a virtual id instead of a URL.
        ''' </summary>
        Public Sub BindRecord(ByVal name As String, ByVal tableName As String, ByVal foreignKeyName As String, ByVal parentControlName As String, ByVal addRecordPanel As Boolean, ByVal query As QueryDefinition, ByVal dataSource As String, ByVal dataSourceArg As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            CompositorHelper.CreateTableCompositor(name, tableName, foreignKeyName, parentControlName, addRecordPanel, query, dataSource, dataSourceArg, insideControl, insideItemTemplate, False, _cdfComponent)
        End Sub

        ''' <summary>
        ''' The title text of a panel: the table name for a table panel, else the first word of the
        ''' panel type and the table name, e.g. "Edit Orders".
        ''' </summary>
        Public Sub BindDialogTitle(ByVal name As String, ByVal tableName As String, ByVal panelType As String, ByVal isTablePanel As Boolean, ByVal createTextAsResource As Boolean, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            Dim title As String = tableName
            If Not isTablePanel AndAlso panelType IsNot Nothing AndAlso panelType.Trim() <> "" Then
                title = panelType.Trim().Split(" "c)(0) & " " & tableName
            End If
            CompositorHelper.CreateTextCompositor(name, title, createTextAsResource, insideControl, insideItemTemplate, _cdfComponent)
        End Sub

        Public Sub BindOrderBy(ByVal tableControlName As String, ByVal defaultSortOrder As String, ByVal secondarySortOrder As String)
            CompositorHelper.SetDataReaderSortOrder(tableControlName, defaultSortOrder, secondarySortOrder, False, _cdfComponent)
        End Sub

        ''' <summary>
        ''' A SearchFilter over columns that searches consumerName's table, with its label and, when
        ''' named, the button that starts the search.
        ''' </summary>
        Public Sub BindSearchFilter(ByVal name As String, ByVal consumerName As String, ByVal layoutName As String, ByVal labelName As String, ByVal filterOperator As String, ByVal caseSensitive As Boolean, ByVal columns As Designer.SchemaManagement.ColumnDefinition(), ByVal buttonName As String, ByVal buttonType As String, ByVal buttonImageUrl As String, ByVal buttonUrl As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            CompositorHelper.EnsureCompositor(name, "SearchFilter", _cdfComponent)
            Dim fields As New ArrayList(columns.Length)
            For Each column As Designer.SchemaManagement.ColumnDefinition In columns
                fields.Add(column.UniqueName)
            Next
            If columns.Length > 0 Then
                _cdfComponent.CreateOrUpdateCompositorAttribute(name, "Table", columns(0).TableAliasName)
            End If
            _cdfComponent.CreateOrUpdateCompositorPassthroughAttribute(name, "Fields", String.Join(",", CType(fields.ToArray(GetType(String)), String())))
            _cdfComponent.CreateOrUpdateCompositorPassthroughAttribute(name, "FilterOperator", filterOperator)
            _cdfComponent.CreateOrUpdateCompositorPassthroughAttribute(name, "CaseSensitive", caseSensitive.ToString())
            CompositorHelper.CreateProducerConsumerBindings(name, "Search", consumerName, "Table", False, _cdfComponent)
            CompositorHelper.CompositorCreateAttribute(name, insideControl, insideItemTemplate, _cdfComponent)
            If labelName IsNot Nothing AndAlso labelName.Trim() <> "" Then
                CompositorHelper.EnsureCompositor(labelName, "Literal", _cdfComponent)
                CompositorHelper.CompositorCreateAttribute(labelName, insideControl, insideItemTemplate, _cdfComponent)
            End If
            If buttonName IsNot Nothing AndAlso buttonName.Trim() <> "" Then
                Dim consumers As New ArrayList(1)
                consumers.Add(consumerName)
                CompositorHelper.CreateButtonCompositor(buttonName, buttonType, consumerName, "Table", "", buttonImageUrl, "", "False", "Search", False, "", consumers, buttonUrl, "", "", False, "Btn:SearchGoButtonText", True, layoutName, insideControl, insideItemTemplate, _cdfComponent)
            End If
        End Sub

        ''' <summary>
        ''' A button; the arguments are those of the compositor helper's button, in its order.
        ''' </summary>
        Public Sub BindButton(ByVal name As String, ByVal buttonType As String, ByVal consumerName As String, ByVal consumerType As String, ByVal buttonLabel As String, ByVal imageUrl As String, ByVal disabledImageUrl As String, ByVal causesValidation As String, ByVal commandName As String, ByVal coupleProducerAndConsumer As Boolean, ByVal commandArgument As String, ByVal consumers As ArrayList, ByVal redirectUrl As String, ByVal redirectArgument As String, ByVal tooltip As String, ByVal createTooltipAsResource As Boolean, ByVal text As String, ByVal createTextAsResource As Boolean, ByVal layoutName As String, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            CompositorHelper.CreateButtonCompositor(name, buttonType, consumerName, consumerType, buttonLabel, imageUrl, disabledImageUrl, causesValidation, commandName, coupleProducerAndConsumer, commandArgument, consumers, redirectUrl, redirectArgument, tooltip, createTooltipAsResource, text, createTextAsResource, layoutName, insideControl, insideItemTemplate, _cdfComponent)
        End Sub

        ''' <summary>
        ''' A push button showing text, as the Application Wizard's pages have their Save button; an
        ''' existing one is kept as it is.
        ''' </summary>
        Public Sub BindPushButton(ByVal name As String, ByVal text As String)
            If CompositorExists(name) Then Return
            CompositorHelper.EnsureCompositor(name, "PushButton", _cdfComponent)
            _cdfComponent.CreateOrUpdateCompositorPassthroughAttribute(name, "Text", text)
        End Sub

        ''' <summary>The check box in each row of the table panel insideControl that chooses its row.</summary>
        Public Sub BindSelection(ByVal name As String, ByVal insideControl As String)
            CompositorHelper.AddSelectionCompositor(name, insideControl, True, _cdfComponent)
        End Sub

        ''' <summary>Sum of column over the current page of the table panel it sits in.</summary>
        Public Sub BindPageTotal(ByVal name As String, ByVal column As Designer.Schema.ColumnDefinition, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            CompositorHelper.AddPageSumTotal(name, column, insideControl, insideItemTemplate, False, _cdfComponent)
        End Sub

        ''' <summary>Sum of column over all pages of the table panel it sits in.</summary>
        Public Sub BindGrandTotal(ByVal name As String, ByVal column As Designer.Schema.ColumnDefinition, ByVal insideControl As String, ByVal insideItemTemplate As Boolean)
            CompositorHelper.AddAllPagesSumTotal(name, column, insideControl, insideItemTemplate, False, _cdfComponent)
        End Sub

        Private Sub BindColumn(ByVal name As String, ByVal column As Designer.Schema.ColumnDefinition)
            _cdfComponent.CreateOrUpdateCompositorAttribute(name, "Table", column.TableAliasName)
            _cdfComponent.CreateOrUpdateCompositorAttribute(name, "Field", column.UniqueName)
        End Sub

        Private Sub SetLayout(ByVal name As String, ByVal layoutName As String)
            If layoutName IsNot Nothing AndAlso layoutName.Trim() <> "" Then
                _cdfComponent.CreateOrUpdateCompositorAttribute(name, "Layout", layoutName.Replace("/", "\"))
            End If
        End Sub

        ''' <summary>
        ''' The panel (a Record or Table compositor) feeds the control placed in it.
        ''' </summary>
        Private Sub BindToPanel(ByVal name As String, ByVal type As String, ByVal insideControl As String)
            If insideControl Is Nothing OrElse Not CompositorExists(insideControl) Then
                Return
            End If
            CompositorHelper.CreateProducerConsumerBindings(insideControl, CompositorHelper.GetCompositorType(insideControl, _cdfComponent), name, type, False, _cdfComponent)
        End Sub

    End Class

End Namespace
