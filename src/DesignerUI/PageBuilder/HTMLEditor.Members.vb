Option Strict Off
Option Explicit On

Imports System.IO
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI.PageBuilder

    ' Members of the page designer that its other parts call and that work on its own private
    ' fields: opening a page, the render flag, the page information, the code-behind and controls
    ' code, the empty-cell clean-up rule, panel ranges, undo state and the selected item.
    Partial Public Class HTMLEditor
        Inherits HTMLUpdator

        ''' <summary>
        ''' The line break the editor itself puts after a GEN tag in a tabular cell; only breaks
        ''' written in exactly this form are taken out again when the tag moves.
        ''' </summary>
        Public Const SpecialBRTag As String = "<br/>"

        ''' <summary>Opens a page for editing (or only showing) in a preview pane.</summary>
        Public Sub New(ByVal fullFilePath As String, ByRef browser As WebBrowserControl, ByVal editable As Boolean, Optional ByVal selectable As Boolean = True, Optional ByVal highlightMenu As Boolean = True)
            Restart(fullFilePath, browser, editable, selectable, highlightMenu)
        End Sub

        ''' <summary>Shows a page, read-only, in the document of a web browser.</summary>
        Public Sub New(ByVal fullFilePath As String, ByVal browserControl As AxSHDocVw.AxWebBrowser)
            If Not IsNothing(browserControl) AndAlso Not IsNothing(browserControl.Document) Then
                _doc = New mshtml.HtmlDocumentAdapter(browserControl.Document)
            End If
            Restart(fullFilePath, Nothing, False, False, True)
        End Sub

#Region " Rendering "

        ''' <summary>The next Render rewrites the whole page instead of patching changed items.</summary>
        Public Sub ForceSlowRender()
            _doSlowRender = True
        End Sub

        ''' <summary>
        ''' The document the page is rendered into: the one given at construction, else the
        ''' document of the preview pane's browser. Nothing before a page has loaded.
        ''' </summary>
        Public ReadOnly Property IEDocumentObject() As mshtml.IHTMLDocument2
            Get
                If Not IsNothing(_doc) Then
                    Return _doc
                End If
                If IsNothing(_browser) OrElse IsNothing(_browser.Browser.Document) Then
                    Return Nothing
                End If
                Return New mshtml.HtmlDocumentAdapter(_browser.Browser.Document)
            End Get
        End Property

        ''' <summary>
        ''' After a save: a changed file header means the page must be read again for the
        ''' preview to show it.
        ''' </summary>
        Public Sub TriggerRefresh(ByVal isFileHeaderDirty As Boolean)
            If isFileHeaderDirty Then
                Refresh()
            End If
        End Sub

#End Region

#Region " Page information "

        ''' <summary>
        ''' The records (GEN:RECORD and GEN:TABLE panels) of the page, with the field values, labels
        ''' and filters bound to their tables and their buttons, and the names of its GEN tags,
        ''' built from the layout when there is none yet or a rebuild was asked for.
        ''' </summary>
        Public Function GetPageInfo() As PageInfo
            If Not IsNothing(_pageinfo) AndAlso Not _forcePageInfoRebuild Then
                Return _pageinfo
            End If
            _forcePageInfoRebuild = False

            Dim page As New PageInfo(_fullFilePath)
            Dim isFirstPanel As Boolean = True
            Dim openRecords As New Stack
            ' A table panel's field labels stand in its header, before its GEN:TABLE tag; its
            ' record starts at them. Labels that name no field are joined to their fields last.
            Dim headerLabels As New ArrayList
            Dim labels As New ArrayList
            Dim lastRecord As RecordInfo = Nothing

            For Each obj As Object In LookupList()
                Dim item As BaseItem = CType(obj, BaseItem)
                If Not item.IsHTML OrElse Not item.TagName.StartsWith("GEN:") Then
                    Continue For
                End If

                Dim isPanel As Boolean = (item.TagName = "GEN:RECORD" OrElse item.TagName = "GEN:TABLE")
                If Not item.IsStartTag Then
                    ' The end tag of a panel closes the record opened by its start tag.
                    If isPanel AndAlso openRecords.Count > 0 Then
                        CType(openRecords.Pop(), RecordInfo).EndingID = item.ID
                    End If
                    Continue For
                End If

                Dim name As String = CType(item, HTMLItem).Attribute("NAME")
                ' A panel the Add Panel Wizard added holds its rows as a placeholder until the panel
                ' wizard builds them: a GEN:CONTROL of a Table or Record compositor.
                Dim panelKind As String = ""
                If item.TagName = "GEN:CONTROL" AndAlso Not IsNothing(ComponentBinding) AndAlso ComponentBinding.IsCompositorExisting(name) Then panelKind = ComponentBinding.GetCompositor(name).GetAttribute("Type")
                Dim isPlaceHolder As Boolean = (panelKind = "Table" OrElse panelKind = "Record")
                ' A button named for its action (SaveButton, CancelButton ...) is the page's, kept by
                ' its one-record panel, else by the panel it stands after.
                Dim buttonAction As PanelTemplate.ButtonActionTypes
                Dim button As ButtonInfo = Nothing
                If item.TagName = "GEN:PUSHBUTTON" AndAlso [Enum].TryParse(name, buttonAction) Then
                    button = page.CreatePageLevelButton(name, buttonAction, item, True)
                    If IsNothing(button) AndAlso Not IsNothing(lastRecord) Then button = lastRecord.CreateButton(name, buttonAction, item, True)
                End If
                If Not IsNothing(button) Then
                    Continue For
                ElseIf isPanel OrElse isPlaceHolder Then
                    Dim tableName As String = ""
                    Dim defaultSortOrder As String = ""
                    Dim secondarySortOrder As String = ""
                    GetTableName(name, tableName)
                    Dim queryDef As ComponentDefinitionTypes.QueryDefinition = Nothing
                    GetSortOrder(name, defaultSortOrder, secondarySortOrder)
                    GetQueryDef(name, queryDef)
                    Dim record As RecordInfo = page.CreateRecord(name, If(ComponentBinding.IsCompositorExisting(name), ComponentBinding.GetCompositor(name).GetAttribute("PanelType"), ""), _fullFilePath, If(headerLabels.Count > 0, CType(headerLabels(0), BaseItem).ID, item.ID), tableName, item, False, isFirstPanel, queryDef, defaultSortOrder, secondarySortOrder, ComponentBinding)
                    record.CanHaveMultipleRecords = (item.TagName = "GEN:TABLE" OrElse panelKind = "Table")
                    ' A detail panel is a child table of the panel its compositor names as its
                    ' parent (ParentControlName), on the foreign key it names (ParentIdField).
                    Dim master As RecordInfo = If(ComponentBinding.IsCompositorExisting(name), page.GetRecord(ComponentBinding.GetCompositor(name).GetPassthroughAttribute("ParentControlName")), Nothing)
                    If Not IsNothing(master) Then master.CreateChildTable(ComponentBinding.GetCompositor(name).GetPassthroughAttribute("ParentIdField"), tableName, item)
                    record.IsPlaceHolder = isPlaceHolder
                    lastRecord = record
                    For Each label As BaseItem In headerLabels
                        labels.Add(New Object() {record, label})
                    Next
                    headerLabels.Clear()
                    isFirstPanel = False
                    If Not isPlaceHolder Then openRecords.Push(record)
                ElseIf item.TagName = "GEN:FIELDSTATISTIC" AndAlso Not IsNothing(lastRecord) AndAlso ComponentBinding.IsCompositorExisting(name) Then
                    ' A total of a column of the table panel before it, in a row after its rows.
                    Dim tableName As String = ""
                    Dim fieldName As String = ""
                    GetTableName(name, tableName)
                    GetFieldName(name, fieldName)
                    If tableName <> lastRecord.TableAlias Then
                        page.AddToMasterDictionary(name)
                    ElseIf ComponentBinding.GetCompositor(name).GetAttribute("FieldStatisticScope") = "CurrentPage" Then
                        lastRecord.CreatePageTotal(name, tableName, fieldName, item)
                    Else
                        lastRecord.CreateGrandTotal(name, tableName, fieldName, item)
                    End If
                ElseIf openRecords.Count > 0 Then
                    ' Fields, labels and filters belong to the innermost open panel, when they
                    ' are bound to its table (one that names no table is bound to the panel's).
                    Dim record As RecordInfo = CType(openRecords.Peek(), RecordInfo)
                    Dim tableName As String = ""
                    Dim fieldName As String = ""
                    GetTableName(name, tableName)
                    GetFieldName(name, fieldName)
                    If tableName = "" AndAlso fieldName <> "" Then tableName = record.TableAlias
                    Dim created As Object = Nothing
                    If tableName <> "" AndAlso tableName = record.TableAlias Then
                        Select Case item.TagName
                            Case "GEN:FIELDVALUE"
                                created = record.CreateFieldValue(name, tableName, fieldName, item)
                            Case "GEN:FIELDLABEL"
                                created = record.CreateFieldLabel(name, tableName, fieldName, item, False)
                            Case "GEN:FIELDFILTER", "GEN:DATEFILTER", "GEN:CATEGORYFILTER"
                                created = record.CreateFilter(name, tableName, fieldName, FilterInfo.FilterFormatType.Unknown, item)
                        End Select
                    End If
                    If IsNothing(created) Then
                        If item.TagName = "GEN:FIELDLABEL" AndAlso fieldName = "" Then labels.Add(New Object() {record, item})
                        page.AddToMasterDictionary(name)
                    End If
                Else
                    If item.TagName = "GEN:FIELDLABEL" OrElse item.TagName = "GEN:SEARCHFILTER" OrElse item.TagName = "GEN:FIELDFILTER" Then headerLabels.Add(item)
                    page.AddToMasterDictionary(name)
                End If
            Next

            ' Such a label names its field, or is the label of a field value by its name; one of
            ' Type FieldSort sorts the rows. A search or filter above a table panel's rows is its.
            For Each pair As Object() In labels
                Dim record As RecordInfo = CType(pair(0), RecordInfo)
                Dim label As HTMLItem = CType(pair(1), HTMLItem)
                Dim fieldName As String = ""
                GetFieldName(label.Attribute("NAME"), fieldName)
                Dim compositor As ComponentAttributeGroup = ComponentBinding.GetCompositor(label.Attribute("NAME"))
                Dim ofItsTable As Boolean = Not IsNothing(compositor) AndAlso compositor.GetAttribute("Table") = record.TableAlias
                If label.TagName = "GEN:SEARCHFILTER" AndAlso ofItsTable Then record.CreateSearch(label.Attribute("NAME"), compositor.GetAttribute("Table"), compositor.GetPassthroughAttribute("Fields").Split(","c), compositor.GetPassthroughAttribute("FilterOperator"), compositor.GetPassthroughAttribute("CaseSensitive") = "True", label)
                If label.TagName = "GEN:FIELDFILTER" AndAlso ofItsTable Then record.CreateFilter(label.Attribute("NAME"), compositor.GetAttribute("Table"), fieldName, FilterInfo.FilterFormatType.AboveTable, label)
                If label.TagName <> "GEN:FIELDLABEL" Then Continue For
                Dim i As Integer = 0
                Do While fieldName = "" AndAlso Not IsNothing(record.GetFieldValue(i))
                    If String.Compare(PanelBuilder.GetFieldLabelName(record.GetFieldValue(i).Name), label.Attribute("NAME"), True) = 0 Then fieldName = record.GetFieldValue(i).FieldName
                    i += 1
                Loop
                record.CreateFieldLabel(label.Attribute("NAME"), record.TableAlias, fieldName, label, Not IsNothing(compositor) AndAlso compositor.GetAttribute("Type") = "FieldSort")
            Next

            page.Initializing = False
            _pageinfo = page
            Return page
        End Function

#End Region

#Region " Code-behind and controls code "

        ''' <summary>The page's code-behind text, as kept in memory until the page is saved.</summary>
        Public Property SourceCode() As String
            Get
                Return _sourceCode
            End Get
            Set(ByVal value As String)
                _sourceCode = value
            End Set
        End Property

        ''' <summary>The controls code that goes into the page's controls (.designer) file.</summary>
        Public Property ControlsCode() As String
            Get
                Return _controlsCode
            End Get
            Set(ByVal value As String)
                _controlsCode = value
            End Set
        End Property

        Private Sub LoadSourceCodeIntoMemory(ByVal sourceCodeFilePath As String)
            _sourceCode = ReadCodeFile(sourceCodeFilePath)
        End Sub

        Private Sub LoadControlsCodeIntoMemory(ByVal controlsCodeFilePath As String)
            _controlsCode = ReadCodeFile(controlsCodeFilePath)
        End Sub

        ' A page without the file has no code of that kind.
        Private Shared Function ReadCodeFile(ByVal filePath As String) As String
            If filePath = "" OrElse Not File.Exists(filePath) Then
                Return ""
            End If
            Return CommonUtils.ReadTextFile(filePath)
        End Function

#End Region

#Region " Empty rows and columns "

        ''' <summary>What happens to table rows and columns an edit leaves empty.</summary>
        Public Property AutoDelete() As DeleteEmptyStatus
            Get
                Return _autoDelete
            End Get
            Set(ByVal value As DeleteEmptyStatus)
                _autoDelete = value
            End Set
        End Property

        ''' <summary>
        ''' Whether empty rows and columns may be deleted. When the rule is to ask, the user is asked
        ''' once; the answer becomes the rule for the rest of the edit.
        ''' </summary>
        Public ReadOnly Property OkayToDeleteEmptyStuff() As Boolean
            Get
                Select Case _autoDelete
                    Case DeleteEmptyStatus.Delete
                        Return True
                    Case DeleteEmptyStatus.DeleteWithPrompting
                        If MessageBox.Show("Would you like to delete the empty table row(s) or column(s) after the objects are moved?", _
                                           "Confirm Table Cell Cleanup", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                            _autoDelete = DeleteEmptyStatus.Delete
                            Return True
                        End If
                        _autoDelete = DeleteEmptyStatus.DoNotDelete
                        Return False
                End Select
                Return False
            End Get
        End Property

#End Region

#Region " Panels "

        ''' <summary>
        ''' The IDs of the start and end tag of a panel, by the 1-based panel index GetPanelIndex
        ''' gives. A GEN:MENU panel, or one written as a single tag (<GEN:CONTROL ... />), has no
        ''' end tag of its own: both IDs are its tag's. False when
        ''' there is no such panel or its end tag is missing.
        ''' </summary>
        Private Function GetPanelTagIDRange(ByVal goalPanelIndex As Integer, ByRef startPanelTagID As String, ByRef endPanelTagID As String) As Boolean
            startPanelTagID = ""
            endPanelTagID = ""
            If goalPanelIndex < 1 Then
                Return False
            End If

            Dim panelIndex As Integer = 0
            Dim nestingLevel As Integer = 0
            Dim goalNestingLevel As Integer = -1

            For Each obj As Object In Me.LookupList
                Dim item As BaseItem = CType(obj, BaseItem)
                If item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne Then
                    If item.IsStartTag Then
                        nestingLevel += 1
                        panelIndex += 1
                        If panelIndex = goalPanelIndex Then
                            startPanelTagID = item.ID
                            goalNestingLevel = nestingLevel
                        End If
                    End If
                    If Not item.IsStartTag OrElse item.TagName = "GEN:MENU" OrElse IsSelfClosingTag(item) Then
                        If nestingLevel = goalNestingLevel Then
                            endPanelTagID = item.ID
                            Return True
                        End If
                        nestingLevel -= 1
                    End If
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' The start tags of the page's panels in the order GetPanelTagIDRange counts them (its
        ''' panel index less one), as the page configurator lists them.
        ''' </summary>
        Public Function GetPanelTags() As ArrayList
            Dim panels As New ArrayList
            For Each obj As Object In Me.LookupList
                Dim item As BaseItem = CType(obj, BaseItem)
                If item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne AndAlso item.IsStartTag AndAlso item.IsHTML Then
                    panels.Add(item)
                End If
            Next
            Return panels
        End Function

        ' A tag written whole, with no end tag (<GEN:CONTROL NAME="Title" />).
        Private Shared Function IsSelfClosingTag(ByVal item As BaseItem) As Boolean
            Dim tag As HTMLItem = TryCast(item, HTMLItem)
            Return tag IsNot Nothing AndAlso tag.IsStartTag AndAlso tag.TagHTML.TrimEnd().EndsWith("/>")
        End Function

        ' The items of a panel, from its start tag to its end tag, as they stand in the start tag's
        ' container; Nothing when the range cannot be found or does not share one container.
        Private Function GetPanelItems(ByVal panelIndex As Integer) As ArrayList
            Dim startID As String = ""
            Dim endID As String = ""
            If Not GetPanelTagIDRange(panelIndex, startID, endID) Then
                Return Nothing
            End If
            Dim startItem As BaseItem = CType(_lookupTable(startID), BaseItem)
            Dim endItem As BaseItem = CType(_lookupTable(endID), BaseItem)
            If IsNothing(startItem) OrElse IsNothing(endItem) OrElse IsNothing(startItem.ParentItem) _
               OrElse Not startItem.ParentItem Is endItem.ParentItem OrElse Not startItem.ParentItem.IsNested Then
                Return Nothing
            End If
            Dim siblings As ArrayList = CType(startItem.ParentItem, NestedHTMLItem).ItemList
            Dim first As Integer = siblings.IndexOf(startItem)
            Dim last As Integer = siblings.IndexOf(endItem)
            If first < 0 OrElse last < first Then
                Return Nothing
            End If
            Return siblings.GetRange(first, last - first + 1)
        End Function

        ''' <summary>Moves a panel, by its 1-based index, to the end of a table cell.</summary>
        Private Function MovePanelToCell(ByVal panelIndex As Integer, ByVal cell As BaseItem) As Boolean
            Dim items As ArrayList = GetPanelItems(panelIndex)
            If IsNothing(items) OrElse IsNothing(cell) OrElse Not cell.IsNested Then
                Return False
            End If
            For Each item As BaseItem In items
                cell.AddItem(item)
            Next
            ForceSlowRender()
            Return True
        End Function

        ''' <summary>
        ''' Moves a panel next to another one, both by their 1-based index: a panel moved down the
        ''' page goes after the target panel, one moved up goes before it. A panel cannot be moved
        ''' next to itself or into one of its children.
        ''' </summary>
        Private Function MovePanelRelativeToPanel(ByVal panelIndex As Integer, ByVal targetPanelIndex As Integer) As Boolean
            If panelIndex = targetPanelIndex Then
                Return False
            End If
            Dim items As ArrayList = GetPanelItems(panelIndex)
            Dim targetItems As ArrayList = GetPanelItems(targetPanelIndex)
            If IsNothing(items) OrElse IsNothing(targetItems) Then
                Return False
            End If
            Dim targetStart As BaseItem = CType(targetItems(0), BaseItem)
            For Each item As BaseItem In items
                If item Is targetStart OrElse IsItemADescendent(item, targetStart) Then
                    Return False
                End If
            Next

            Dim container As NestedHTMLItem = CType(targetStart.ParentItem, NestedHTMLItem)
            Dim movingDown As Boolean = panelIndex < targetPanelIndex
            Dim anchor As BaseItem = CType(targetItems(targetItems.Count - 1), BaseItem)
            For Each item As BaseItem In items
                item.ParentItem.RemoveItem(item)
                Dim position As Integer
                If movingDown Then
                    position = container.ItemList.IndexOf(anchor) + 1
                    anchor = item
                Else
                    position = container.ItemList.IndexOf(targetStart)
                End If
                container.InsertItem(position, item)
            Next
            ForceSlowRender()
            Return True
        End Function

#End Region

#Region " Selection and undo "

        ''' <summary>Selects the first panel of a newly loaded page, else its first selectable item.</summary>
        Private Sub SetInitialSelection()
            If Not _isSelectable Then
                Return
            End If
            Dim firstSelectable As BaseItem = Nothing
            For Each obj As Object In LookupList()
                Dim item As BaseItem = CType(obj, BaseItem)
                If item.IsSelectable Then
                    If item.IsStartTag AndAlso item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne Then
                        item.Selected = True
                        Return
                    End If
                    If IsNothing(firstSelectable) Then
                        firstSelectable = item
                    End If
                End If
            Next
            If Not IsNothing(firstSelectable) Then
                firstSelectable.Selected = True
            End If
        End Sub

        ''' <summary>
        ''' Records the page as it now stands as the starting frame of the undo buffer, so that
        ''' undo returns to it and a page just loaded has no unsaved changes.
        ''' </summary>
        Private Sub SaveState()
            If Not _isEditable Then
                Return
            End If
            Dim cbf As String = ""
            If Not IsNothing(Me.ComponentBinding) Then
                cbf = Me.ComponentBinding.ToStrXml()
            End If
            _undoBuffer.Push(Me.LayoutHTML(), Me.GetSelectedItems(True), cbf, Me.ScrollLeft, Me.ScrollTop, GetCollapsedGroups(), _sourceCode, _controlsCode)
        End Sub

        ''' <summary>True when the selected item is a GEN tag, which the binding wizard edits.</summary>
        Private Function IsSelectedItemBindable() As Boolean
            Dim item As BaseItem = MostRecentlySelectedItem
            Return Not IsNothing(item) AndAlso item.TagName.StartsWith("GEN:")
        End Function

        ''' <summary>True when the selected item lies inside a record or table panel.</summary>
        Private Function IsSelectedItemInsidePanel() As Boolean
            Dim item As BaseItem = MostRecentlySelectedItem
            Return Not IsNothing(item) AndAlso Not IsNothing(item.RecordPanel)
        End Function

        ''' <summary>True when the selected item is a GEN:CONTROL (a configurable user control).</summary>
        Public Function IsSelectedItemGenControl() As Boolean
            Dim item As BaseItem = MostRecentlySelectedItem
            Return Not IsNothing(item) AndAlso item.TagName = "GEN:CONTROL"
        End Function

        ''' <summary>True when the item is inside a GEN:ITEMTEMPLATE (a repeated table row).</summary>
        Public Function IsSelectedItemInsideItemTemplate(ByVal item As BaseItem) As Boolean
            Dim parent As BaseItem = item
            Do While Not IsNothing(parent)
                If parent.TagName = "GEN:ITEMTEMPLATE" Then
                    Return True
                End If
                parent = parent.ParentItem
            Loop
            Return False
        End Function

#End Region

#Region " Field layout in a panel's table "

        ' The cell of the table that holds the item, directly or through tables nested in it;
        ' Nothing when the item is not inside the table.
        Private Shared Function CellInTable(ByVal item As BaseItem, ByVal table As BaseItem) As BaseItem
            If IsNothing(item) OrElse IsNothing(table) Then
                Return Nothing
            End If
            Dim cell As BaseItem = item.FindNearestCell()
            Do While Not IsNothing(cell)
                If cell.FindNearestTable() Is table Then
                    Return cell
                End If
                If IsNothing(cell.ParentItem) Then
                    Return Nothing
                End If
                cell = cell.ParentItem.FindNearestCell()
            Loop
            Return Nothing
        End Function

        ' The column indices, in the table, of the cells that hold the given items, each once and
        ' in ascending order.
        Private Shared Function ColumnIndicesOf(ByVal items As ArrayList, ByVal table As BaseItem) As ArrayList
            Dim indices As New ArrayList
            For Each item As BaseItem In items
                Dim cell As BaseItem = CellInTable(item, table)
                If Not IsNothing(cell) AndAlso Not indices.Contains(cell.ColumnIndex()) Then
                    indices.Add(cell.ColumnIndex())
                End If
            Next
            indices.Sort()
            Return indices
        End Function

        Private Shared Function FieldValueItems(ByVal record As RecordInfo) As ArrayList
            Dim items As New ArrayList
            Dim i As Integer = 0
            Dim fieldValue As FieldValueInfo = record.GetFieldValue(i)
            Do While Not IsNothing(fieldValue)
                If Not IsNothing(fieldValue.Item) Then items.Add(fieldValue.Item)
                i += 1
                fieldValue = record.GetFieldValue(i)
            Loop
            Return items
        End Function

        Private Shared Function FieldLabelItems(ByVal record As RecordInfo) As ArrayList
            Dim items As New ArrayList
            Dim i As Integer = 0
            Dim fieldLabel As FieldLabelInfo = record.GetFieldLabel(i)
            Do While Not IsNothing(fieldLabel)
                If Not IsNothing(fieldLabel.Item) Then items.Add(fieldLabel.Item)
                i += 1
                fieldLabel = record.GetFieldLabel(i)
            Loop
            Return items
        End Function

        ' The filters of the record and, for each, the label of the same field.
        Private Shared Sub FilterItems(ByVal record As RecordInfo, ByVal filters As ArrayList, ByVal labels As ArrayList)
            Dim i As Integer = 0
            Dim filter As FilterInfo = record.GetFilter(i)
            Do While Not IsNothing(filter)
                If Not IsNothing(filter.Item) Then filters.Add(filter.Item)
                Dim label As FieldLabelInfo = record.GetFieldLabel(filter.TableAlias, filter.FieldName)
                If Not IsNothing(label) AndAlso Not IsNothing(label.Item) Then labels.Add(label.Item)
                i += 1
                filter = record.GetFilter(i)
            Loop
        End Sub

        ''' <summary>The columns of the panel's table that hold field labels.</summary>
        Private Function DetermineFieldLabelColumnIndices(ByVal record As RecordInfo, ByVal table As BaseItem) As ArrayList
            Return ColumnIndicesOf(FieldLabelItems(record), table)
        End Function

        ''' <summary>The columns of the panel's table that hold field values.</summary>
        Private Function DetermineFieldValueColumnIndices(ByVal record As RecordInfo, ByVal table As BaseItem) As ArrayList
            Return ColumnIndicesOf(FieldValueItems(record), table)
        End Function

        ''' <summary>The columns of the filter table that hold the labels of the filtered fields.</summary>
        Private Function DetermineFilterFieldLabelColumnIndices(ByVal record As RecordInfo, ByVal table As BaseItem) As ArrayList
            Dim filters As New ArrayList
            Dim labels As New ArrayList
            FilterItems(record, filters, labels)
            Return ColumnIndicesOf(labels, table)
        End Function

        ''' <summary>The columns of the filter table that hold filters.</summary>
        Private Function DetermineFilterColumnIndices(ByVal record As RecordInfo, ByVal table As BaseItem) As ArrayList
            Dim filters As New ArrayList
            Dim labels As New ArrayList
            FilterItems(record, filters, labels)
            Return ColumnIndicesOf(filters, table)
        End Function

        ''' <summary>How many columns of the panel's table hold field values.</summary>
        Private Function DetermineNumberOfFieldValueColumns(ByVal record As RecordInfo, ByVal table As BaseItem) As Integer
            Return DetermineFieldValueColumnIndices(record, table).Count
        End Function

        ''' <summary>Marks each field value that has a label for the same field.</summary>
        Private Sub MatchupFieldValuesWithFieldLabels(ByVal record As RecordInfo)
            Dim i As Integer = 0
            Dim fieldValue As FieldValueInfo = record.GetFieldValue(i)
            Do While Not IsNothing(fieldValue)
                Dim label As FieldLabelInfo = record.GetFieldLabel(fieldValue.TableAlias, fieldValue.FieldName)
                fieldValue.HasAConnectedFieldLabel = Not IsNothing(label) AndAlso Not IsNothing(label.Item)
                i += 1
                fieldValue = record.GetFieldValue(i)
            Loop
        End Sub

        ''' <summary>
        ''' How field values stand to their labels: in one cell, side by side in a row, or below
        ''' them; below them with the values across one row is the horizontal form. The field value
        ''' in the cell of cursorPoint is looked at when there is one, else the first with a label.
        ''' </summary>
        Private Function DetermineFieldValuesFieldLabelsFormat(ByVal record As RecordInfo, ByVal cursorPoint As BaseItem) As RecordInfo.FieldValueOrientationType
            Dim cursorCell As BaseItem = Nothing
            If Not IsNothing(cursorPoint) Then cursorCell = cursorPoint.FindNearestCell()
            Dim valueCell As BaseItem = Nothing
            Dim labelCell As BaseItem = Nothing
            Dim valueRows As New ArrayList

            Dim i As Integer = 0
            Dim fieldValue As FieldValueInfo = record.GetFieldValue(i)
            Do While Not IsNothing(fieldValue)
                If Not IsNothing(fieldValue.Item) Then
                    Dim cell As BaseItem = fieldValue.Item.FindNearestCell()
                    If Not IsNothing(cell) AndAlso Not valueRows.Contains(cell.RowIndex()) Then valueRows.Add(cell.RowIndex())
                    Dim label As FieldLabelInfo = record.GetFieldLabel(fieldValue.TableAlias, fieldValue.FieldName)
                    If Not IsNothing(cell) AndAlso Not IsNothing(label) AndAlso Not IsNothing(label.Item) Then
                        If IsNothing(valueCell) OrElse cell Is cursorCell Then
                            valueCell = cell
                            labelCell = label.Item.FindNearestCell()
                        End If
                    End If
                End If
                i += 1
                fieldValue = record.GetFieldValue(i)
            Loop

            If IsNothing(valueCell) OrElse IsNothing(labelCell) Then
                Return RecordInfo.FieldValueOrientationType.Unknown
            End If
            If valueCell Is labelCell Then
                Return RecordInfo.FieldValueOrientationType.SingleCell
            End If
            If valueCell.RowIndex() = labelCell.RowIndex() Then
                Return RecordInfo.FieldValueOrientationType.SideBySide
            End If
            If valueRows.Count = 1 Then
                Return RecordInfo.FieldValueOrientationType.AboveAndBelowHorizontal
            End If
            Return RecordInfo.FieldValueOrientationType.AboveAndBelowVertical
        End Function

#End Region

#Region " Binding "

        ''' <summary>
        ''' Opens the binding wizard on the page (its layout as edited and a copy of its bindings),
        ''' with the tag of the selected item chosen in its tree (and opened when
        ''' expandSelectedBinderTreeNode is set). Bindings changed and accepted with OK (which writes
        ''' them to the page's component definition file) become one undoable edit and the page is
        ''' drawn again; Cancel changes nothing. The wizard has one tab and one mode, so
        ''' defaultStart, startTab and bindMode choose nothing more. True when the bindings changed.
        ''' </summary>
        Public Function Bind(ByVal defaultStart As Boolean, ByVal startTab As BindingWizard.StartingTab, ByVal bindMode As BindingWizard.BindingMode, ByVal expandSelectedBinderTreeNode As Boolean) As Boolean
            If Not _isEditable OrElse _fullFilePath = "" Then
                Return False
            End If

            Dim changed As Boolean = False
            Dim wizard As New BindingWizard(_fullFilePath, Me.ComponentBinding, Me.LayoutHTML())
            Try
                Dim selected As BaseItem = MostRecentlySelectedItem
                If Not IsNothing(selected) AndAlso selected.IsHTML Then
                    Dim node As TreeNode = FindBinderNode(wizard.treeBinderMain.Nodes, CType(selected, HTMLItem).Attribute("NAME"))
                    If Not IsNothing(node) Then
                        wizard.treeBinderMain.SelectedNode = node
                        If expandSelectedBinderTreeNode Then node.Expand()
                    End If
                End If

                BeginEdit()
                Try
                    changed = wizard.ShowDialog() = DialogResult.OK AndAlso wizard.CbfIsDirty
                    If changed Then
                        _componentBinding = wizard.ComponentBinding
                        ForceSlowRender()
                    End If
                Finally
                    ' A changed binding is a change of the edit, so EndEdit redraws the page.
                    EndEdit(True)
                End Try
            Finally
                wizard.Dispose()
            End Try

            Return changed
        End Function

        ''' <summary>
        ''' Tools > Properties: the properties (bindings) dialog of the page, on the control
        ''' selected in it. True when the page's bindings changed.
        ''' </summary>
        Public Function OpenProperties() As Boolean
            Return Bind(True, BindingWizard.StartingTab.Styles, BindingWizard.BindingMode.DefaultMode, False)
        End Function

        ' The node of the binding wizard's tree that stands for the named tag.
        Private Shared Function FindBinderNode(ByVal nodes As TreeNodeCollection, ByVal name As String) As TreeNode
            If name = "" Then
                Return Nothing
            End If
            For Each node As TreeNode In nodes
                If String.Compare(node.Text, name, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                    Return node
                End If
                Dim found As TreeNode = FindBinderNode(node.Nodes, name)
                If Not IsNothing(found) Then
                    Return found
                End If
            Next
            Return Nothing
        End Function

#End Region

#Region " Text alignment "

        ''' <summary>The ALIGN of a table cell; Unknown when the cell has none.</summary>
        Private Function GetTextAlignment(ByVal cell As BaseItem) As TextAlignmentType
            If IsNothing(cell) OrElse Not cell.IsHTML Then
                Return TextAlignmentType.Unknown
            End If
            Select Case CType(cell, HTMLItem).Attribute("ALIGN").ToUpperInvariant()
                Case "LEFT"
                    Return TextAlignmentType.Left
                Case "CENTER"
                    Return TextAlignmentType.Center
                Case "JUSTIFY"
                    Return TextAlignmentType.Justify
                Case "RIGHT"
                    Return TextAlignmentType.Right
            End Select
            Return TextAlignmentType.Unknown
        End Function

        ''' <summary>Sets the ALIGN of a table cell; Unknown takes it away.</summary>
        Private Sub SetTextAlignment(ByVal cell As BaseItem, ByVal alignment As TextAlignmentType)
            If IsNothing(cell) OrElse Not cell.IsHTML Then
                Return
            End If
            Dim htmlCell As HTMLItem = CType(cell, HTMLItem)
            If alignment = TextAlignmentType.Unknown Then
                htmlCell.RemoveAttribute("ALIGN")
            Else
                htmlCell.ReplaceAttribute("ALIGN", alignment.ToString().ToLowerInvariant())
            End If
        End Sub

#End Region

        Partial Public MustInherit Class BaseItem

            ''' <summary>
            ''' True for an item with nothing to show: text of spaces, tabs and line breaks only
            ''' (and &amp;nbsp; when treatNbspAsWhitespace is set).
            ''' </summary>
            Default Public ReadOnly Property IsEmptyItem(ByVal treatNbspAsWhitespace As Boolean) As Boolean
                Get
                    Return IsWhiteSpace(treatNbspAsWhitespace)
                End Get
            End Property

            ''' <summary>Text that may be left out of a layout: it holds only whitespace.</summary>
            Public ReadOnly Property IsOptional() As Boolean
                Get
                    Return IsEmptyItem(True)
                End Get
            End Property

        End Class

    End Class

End Namespace
