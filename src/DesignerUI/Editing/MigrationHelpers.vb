' Shared helpers that bring a designer page definition in line with a component definition and
' handle the files touched while migrating. ParsePageDefinition turns the XML page definition held
' by a component definition into a PageDefinition. ApplyComponentAttributes,
' RenameControlReferences, RemoveChildPanels and CollectControlNames read or change the panels of
' such a PageDefinition in place. MakeUniqueName and RegisterName share a caller-owned Hashtable
' keyed by InvariantUCase names, so each name MakeUniqueName hands out must then be passed to
' RegisterName. The file helpers check each copy, move and delete with CheckIfSaveSuccess or its
' confirming variant, and most message builders return a heading and a footer for a dialog to
' place a file list between.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports BaseClasses.Utils
Imports GalvaVik.Designer


Namespace DesignerUI.Editing
Partial Class MigrationHelpers
    Friend Const EmailHeaderName As String = "EmailHeader"
    Friend Const PrintHeaderName As String = "PrintHeader"
    ''' <summary>
    ''' Default number of file names BuildReadOnlyFilesPrompt shows before it cuts the list short
    ''' with an ellipsis.
    ''' </summary>
    Friend Const ListPreviewLimit As Integer = 10

    ''' <summary>
    ''' Returns nodeNm, or str when nodeNm is empty, if its InvariantUCase form is not already a key
    ''' of hshtblNames. Otherwise it recurses with the counter raised by one and str plus that
    ''' counter as the next candidate. With keys GRID and GRID1 and a call of (0, "Grid"), "Grid" is
    ''' taken, "Grid1" is taken, and "Grid2" is returned. Each candidate is built from str, never
    ''' from the previous candidate. The table is only read here, so unless the caller registers the
    ''' result, the same name can be handed out again.
    ''' </summary>
    Friend Shared Function MakeUniqueName(ByVal num As Integer, ByVal str As String, ByRef hshtblNames As Hashtable, Optional ByVal nodeNm As String = "") As String
        If nodeNm = "" Then nodeNm = str
        If hshtblNames.Contains(StringUtils.InvariantUCase(nodeNm)) Then
            num += 1
            nodeNm = MakeUniqueName(num, str, hshtblNames, str & num)
        End If
        Return nodeNm
    End Function

    ''' <summary>
    ''' Stores str under the same InvariantUCase key that MakeUniqueName looks up. MakeUniqueName
    ''' only tests whether the key is present, and registering a name twice just overwrites the
    ''' entry.
    ''' </summary>
    Friend Shared Sub RegisterName(ByVal str As String, ByRef hshtblNames As Hashtable)
        hshtblNames(StringUtils.InvariantUCase(str)) = 1
    End Sub

    ''' <summary>
    ''' Returns whatever OpenProperties reports when it is asked for the Styles tab in the default
    ''' binding mode. The local result starts as False, so that call is the path taken. Any
    ''' exception goes to PreviewHelpers.ReportPreviewException and the function answers False.
    ''' </summary>
    Friend Shared Function IsStandardSkin() As Boolean
        Try
            Dim result As Boolean = False
            If result = False Then
                Return CType(Nothing, TemplateEditor).OpenProperties(True, DesignerStartup.StartingTab.Styles, DesignerStartup.BindingMode.DefaultMode, False)
            End If
            Return result
        Catch e As Exception
            PreviewHelpers.ReportPreviewException(e)
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Collects the named compositor and everything nested inside it, breadth first. On each pass
    ''' the next queued group is added to the result, and the definition is asked for the
    ''' compositors whose InsideControl equals that group's Name. A child of type Record or Table is
    ''' queued so that its own children are searched on a later pass. Any other child is added at
    ''' once and is not searched further. For Grid holding Rec1 (Record) and Btn (Button), the
    ''' result starts Grid, Btn, Rec1, followed by Rec1's children. Returns Nothing when cdf has no
    ''' compositor of that name.
    ''' </summary>
    Friend Shared Function GetNestedCompositors(ByVal compositorName As String, ByVal cdf As ComponentDefinitions.ComponentDefinition) As ArrayList
        If (Not cdf.IsCompositorExisting(compositorName)) Then Return Nothing
        Dim c As ComponentDefinitions.ComponentAttributeGroup = cdf.GetCompositor(compositorName)
        Dim componentAttributeGroupList As ArrayList = New ArrayList()
        Dim workQueue As ArrayList = New ArrayList()
        ' The body runs once before the queue is tested. On that first pass the queue is empty and
        ' c is still the starting compositor, so it is added without being dequeued. Later passes
        ' replace c with the head of the queue.
        Do 'find all child records/tables in case of nested master detail
            If (workQueue.Count > 0) Then
                c = CType(workQueue(0), ComponentDefinitions.ComponentAttributeGroup)
                workQueue.Remove(c)
            End If
            componentAttributeGroupList.Add(c)
            Dim queryList As ArrayList = New ArrayList()
            ' The child lookup is a single name/value condition: the InsideControl attribute must
            ' equal the current group's Name attribute.
            queryList.Add(New ComponentDefinitions.ComponentDefinitionTypes.NameValuePair("InsideControl", c.GetAttribute("Name")))
            Dim inside As IList = cdf.SelectCompositors(queryList)
            Dim cag As ComponentDefinitions.ComponentAttributeGroup
            For Each cag In inside
                ' Groups already in the result are skipped, so a child reached from two parents is
                ' not added twice.
                If (Not componentAttributeGroupList.Contains(cag)) Then
                    Dim cAttrgroupType As String = cag.GetAttribute("Type")
                    If (cAttrgroupType = "Record" OrElse cAttrgroupType = "Table") Then
                        workQueue.Add(cag)
                    Else
                        componentAttributeGroupList.Add(cag)
                    End If
                End If
            Next
        Loop While (workQueue.Count > 0)
        Return componentAttributeGroupList
    End Function

    ''' <summary>
    ''' Brings a page definition and its main panel in line with the component definition. It copies
    ''' page-level attributes, drops panels the definition does not know, and refreshes the main
    ''' panel's data and query settings. It then updates or prunes the panel's sub-controls, and
    ''' finally adds the field values, filters and totals the definition declares but the panel
    ''' lacks. One Try covers every step, so an exception (for example a PageSize that is not a
    ''' number) is reported through ReportPreviewException. The remaining steps are then skipped,
    ''' and the changes already made stay.
    ''' </summary>
    Friend Shared Sub ApplyComponentAttributes(ByVal pageDef As PageDefinition, ByVal mainPanel As PanelControl, _
        ByVal cdf As ComponentDefinitions.ComponentDefinition)
        If (pageDef Is Nothing) Then Return
        If (cdf Is Nothing) Then Return
        Try
            ' Each page-level attribute is copied only when the definition has it, and a missing
            ' attribute leaves the current value as it is. The sort order and data source settings
            ' below behave differently: they are reset to "" when absent.
            If (Not pageDef.Self Is Nothing) Then
                If (cdf.IsSelfAttributeExisting("Description")) Then pageDef.Self.Description = cdf.GetSelfAttribute("Description")
                If (cdf.IsSelfAttributeExisting("DisplayName")) Then pageDef.Self.DisplayName = cdf.GetSelfAttribute("DisplayName")
                If (cdf.IsSelfAttributeExisting("GenerateDirectory")) Then pageDef.Self.GenerateDirectory = cdf.GetSelfAttribute("GenerateDirectory")
                If (cdf.IsSelfAttributeExisting("Layout")) Then pageDef.Self.Layout = cdf.GetSelfAttribute("Layout")
                If (cdf.IsSelfAttributeExisting("Name")) Then pageDef.Self.Name = cdf.GetSelfAttribute("Name")
                If (cdf.IsSelfAttributeExisting("Type")) Then pageDef.Self.Type = cdf.GetSelfAttribute("Type")
            End If

            ' Length is used as a Boolean here, so an empty array counts as False and, like a
            ' Nothing array, ends the method before anything changes. A panel is kept if the
            ' definition has a compositor of the same name, if it is a placeholder, or if
            ' DesignTemplateHelper treats its type as blank. All other panels are dropped, and the
            ' array is rebuilt in the original order.
            If Not pageDef.Panels Is Nothing AndAlso pageDef.Panels.Length Then
                Dim arrayList As ArrayList = New ArrayList()
                Dim panel As PanelControl
                For Each panel In pageDef.Panels
                    If (cdf.IsCompositorExisting(panel.Name)) Then
                        arrayList.Add(panel)
                    ElseIf (panel.IsPlaceHolder) Then
                        arrayList.Add(panel)
                    ElseIf (DesignTemplateHelper.IsBlankPanel(panel.PanelType)) Then
                        arrayList.Add(panel)
                    End If
                Next panel
                pageDef.Panels = CType(arrayList.ToArray(GetType(PanelControl)), PanelControl())
            Else
                Return
            End If

            ' The block that follows needs the main panel to have a compositor of its own. The
            ' sub-control steps after it run either way, because each of them looks up the
            ' sub-control's own compositor.
            If pageDef.Panels.Length = 0 OrElse mainPanel Is Nothing Then Return
            If (cdf.IsCompositorExisting(mainPanel.Name)) Then
                Dim c1 As ComponentDefinitions.ComponentAttributeGroup = cdf.GetCompositor(mainPanel.Name)
                ' PageSize and HideDataUntilSearched are converted from their stored strings. A
                ' value that does not convert throws and, through the outer Catch, stops the rest
                ' of the method. The sort orders, data source and data source argument fall back
                ' to "" when absent, so old values on the panel are not kept.
                If (c1.IsPropertyExists("PageSize", False)) Then mainPanel.PageSize = Convert.ToUInt32(c1.GetPropertyString("PageSize", False))
                If (c1.IsPropertyExists("DataReaderSortBy", False)) Then mainPanel.DefaultSortOrder = c1.GetPropertyString("DataReaderSortBy", False) Else mainPanel.DefaultSortOrder = ""
                If (c1.IsPropertyExists("DataReaderAlwaysSortBy", False)) Then mainPanel.SecondarySortOrder = c1.GetPropertyString("DataReaderAlwaysSortBy", False) Else mainPanel.SecondarySortOrder = ""
                If (c1.IsPropertyExists("HideDataUntilSearched", False)) Then mainPanel.HideDataUntilSearched = Convert.ToBoolean(c1.GetPropertyString("HideDataUntilSearched", False))
                If (c1.IsPropertyExists("InternalUse:DataSource", False)) Then mainPanel.DataSource = c1.GetPropertyString("InternalUse:DataSource", False) Else mainPanel.DataSource = ""
                If (c1.IsPropertyExists("InternalUse:DataSourceArg", False)) Then mainPanel.DataSourceArg = c1.GetPropertyString("InternalUse:DataSourceArg", False) Else mainPanel.DataSourceArg = ""
                ' Queries are cleared and reset before the compositor's list is loaded. HasQueries
                ' and GetFirstQueryPrefix below read the panel's queries after that load.
                mainPanel.ClearQueries()
                mainPanel.ResetQueries()
                mainPanel.LoadQueries(c1.GetQuerys())
                If mainPanel.HasQueries() Then
                    ' When the panel's InsideControl equals its first query prefix, the panels
                    ' location must be SameRow, AltRow or InColumn, and any other value is forced
                    ' to SameRow. Otherwise only OnSide is changed, to Below, and every other
                    ' location is kept. A panel without queries keeps its location.
                    If mainPanel.InsideControl = mainPanel.GetFirstQueryPrefix() Then
                        If mainPanel.PanelsLocation <> Designer.PanelsLocationType.SameRow AndAlso mainPanel.PanelsLocation <> Designer.PanelsLocationType.AltRow AndAlso mainPanel.PanelsLocation <> Designer.PanelsLocationType.InColumn Then mainPanel.PanelsLocation = Designer.PanelsLocationType.SameRow
                    ElseIf mainPanel.PanelsLocation = Designer.PanelsLocationType.OnSide Then
                        mainPanel.PanelsLocation = Designer.PanelsLocationType.Below
                    End If
                End If
                ' get master detail filters
                If c1.HasQueryDefinition() Then
                    Dim query As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition = c1.GetQueryDefinition()
                    Dim whereClauses As ArrayList = New ArrayList
                    Dim tableAliases As ArrayList = New ArrayList
                    ' A new QueryDefinitionType is created only when the query yields at least one
                    ' where clause or table alias. Each array is set only when its list is
                    ' non-empty, with Count used as a Boolean. With two where clauses and no
                    ' aliases, WhereClause gets two entries and TableAliases keeps the new
                    ' object's default. When both lists are empty, HasQueryDefinition and
                    ' QueryDefinition stay as they were.
                    whereClauses = WhereClauseStep.ReadWhereClauses(query)
                    tableAliases = WhereClauseStep.ReadTableAliases(query)
                    If whereClauses.Count > 0 OrElse tableAliases.Count > 0 Then
                        mainPanel.HasQueryDefinition = True
                        mainPanel.QueryDefinition = New Designer.QueryDefinitionType
                        If whereClauses.Count Then mainPanel.QueryDefinition.WhereClause = CType(whereClauses.ToArray(GetType(WhereClauseType)), WhereClauseType())
                        If tableAliases.Count Then mainPanel.QueryDefinition.TableAliases = CType(tableAliases.ToArray(GetType(AliasType)), AliasType())
                    End If
                End If
            End If


            ' A field value is updated only when its compositor sits inside the main panel and has
            ' type FieldValue. Its style, popup display and maximum length are each copied only if
            ' present. Field values with no compositor are left in place here, unlike the labels,
            ' filters and search controls below.
            If (Not mainPanel.FieldValues Is Nothing) Then
                Dim fv As Designer.FieldValueControl
                For Each fv In mainPanel.FieldValues
                    If cdf.IsCompositorExisting(fv.Name) Then
                        Dim cag As ComponentDefinitions.ComponentAttributeGroup = cdf.GetCompositor(fv.Name)

                        If (cag.IsAttributePresent("InsideControl") AndAlso cag.IsAttributePresent("Type") AndAlso _
                            cag.GetAttribute("InsideControl").Equals(mainPanel.Name) AndAlso cag.GetAttribute("Type").Equals("FieldValue")) Then
                            If cag.IsAttributePresent("FieldValueStyle") Then fv.FieldValueStyle = cag.GetAttribute("FieldValueStyle")
                            If (cag.IsAttributePresent("PopupDisplay")) Then fv.PopupDisplay = cag.GetAttribute("PopupDisplay")
                            If (cag.IsAttributePresent("FieldMaxLength")) Then fv.FieldMaxLength = cag.GetAttribute("FieldMaxLength")
                        End If
                    End If
                Next
            End If

            If mainPanel.FieldLabels IsNot Nothing Then
                ' Labels whose compositor sits inside the main panel become hyperlinks for type
                ' FieldSort and plain text for Label or Literal, compared without regard to case.
                ' Any other type leaves Hyperlink as it is. A label with no compositor at all is
                ' removed.
                For Each fieldLabel As FieldLabelControl In mainPanel.FieldLabels
                    If cdf.IsCompositorExisting(fieldLabel.Name) Then
                        Dim cag As ComponentDefinitions.ComponentAttributeGroup
                        cag = cdf.GetCompositor(fieldLabel.Name)
                        If cag.IsAttributePresent("InsideControl") Then
                            ' go through field labels for the panel make sure it is either
                            'set to hyperlink or not depending on the value set in the cdf
                            If (cag.GetAttribute("InsideControl").Equals(mainPanel.Name)) Then
                                If (cag.IsAttributePresent("Type")) Then
                                    Dim cagType As String = cag.GetAttribute("Type")
                                    If (StringUtils.InvariantUCase(cagType).Equals(StringUtils.InvariantUCase("FieldSort"))) Then
                                        fieldLabel.Hyperlink = True
                                    ElseIf (StringUtils.InvariantUCase(cagType).Equals(StringUtils.InvariantUCase("Label")) OrElse _
                                        StringUtils.InvariantUCase(cagType).Equals(StringUtils.InvariantUCase("Literal"))) Then
                                        fieldLabel.Hyperlink = False
                                    End If
                                End If
                            End If
                        End If
                    Else
                        'remove extra fields labels
                        Dim fieldLabels As ArrayList = New ArrayList()
                        ' The removal copies the property's current array, drops the label at its
                        ' index there and assigns a new array. For Each keeps walking the array it
                        ' started with, so every original label is still visited. Earlier removals
                        ' are kept because each copy is taken from the updated property. Removing
                        ' B from A,B,C gives A,C, and a later removal of C finds it at index 1 of
                        ' that new array.
                        Dim i As Integer = Array.IndexOf(mainPanel.FieldLabels, fieldLabel)
                        fieldLabels.AddRange(mainPanel.FieldLabels)
                        fieldLabels.RemoveAt(i)
                        mainPanel.FieldLabels = CType(fieldLabels.ToArray(GetType(FieldLabelControl)), FieldLabelControl())
                    End If
                Next fieldLabel
            End If

            'fixing the search items  in design for the subgrid due to query or custom
            If (Not mainPanel.Filters Is Nothing) Then
                Dim fc As Designer.FilterControl
                For Each fc In mainPanel.Filters
                    ' Range filters are left out of this pass entirely: they are neither updated
                    ' nor removed, even when they have no compositor. Other filters inside the
                    ' main panel take FieldValueStyle as their style and FilterOperator as their
                    ' operator when present. A filter with no compositor is removed by the same
                    ' copy-and-reassign steps as labels.
                    If (fc.IsRangeFilter) Then Continue For
                    If cdf.IsCompositorExisting(fc.Name) Then
                        Dim cag As ComponentDefinitions.ComponentAttributeGroup = cdf.GetCompositor(fc.Name)
                        If (cag.IsAttributePresent("InsideControl")) Then
                            If (cag.GetAttribute("InsideControl").Equals(mainPanel.Name)) Then
                                If (cag.IsAttributePresent("FieldValueStyle")) Then fc.FilterStyle = cag.GetAttribute("FieldValueStyle")
                                If (cag.IsAttributePresent("FilterOperator")) Then fc.Operator = cag.GetAttribute("FilterOperator")
                            End If
                        End If
                    Else
                        'remove filter control
                        Dim FilterControls As ArrayList = New ArrayList()
                        Dim i As Integer = Array.IndexOf(mainPanel.Filters, fc)
                        FilterControls.AddRange(mainPanel.Filters)
                        FilterControls.RemoveAt(i)
                        mainPanel.Filters = CType(FilterControls.ToArray(GetType(FilterControl)), FilterControl())
                    End If

                Next fc
            End If

            If (Not mainPanel.SearchControls Is Nothing) Then
                Dim cdfSearchControl As Designer.PageSearchControl
                For Each cdfSearchControl In mainPanel.SearchControls
                    If (cdf.IsCompositorExisting(cdfSearchControl.Name)) Then
                        Dim cag As ComponentDefinitions.ComponentAttributeGroup = cdf.GetCompositor(cdfSearchControl.Name)
                        If (cag.IsAttributePresent("InsideControl")) Then
                            If (cag.GetAttribute("InsideControl").Equals(mainPanel.Name)) Then
                                If (cag.IsPropertyExists("Fields", False)) Then
                                    'make things consistent with PageSearchControl.Select(String [] selectionFields)
                                    Dim fields As String
                                    Dim selectionFields As String()
                                    fields = cag.GetPropertyString("Fields", False)
                                    ' The comma-separated Fields property is split into the array
                                    ' form PageSearchControl uses, so "A,B" gives {"A","B"}. No
                                    ' trimming is done, which means "A, B" keeps the leading space
                                    ' on the second field.
                                    selectionFields = fields.Split(New Char() {","c})
                                    cdfSearchControl.Fields = selectionFields
                                End If

                                If (cag.IsPropertyExists("FilterOperator", False)) Then cdfSearchControl.Operator = cag.GetPropertyString("FilterOperator", False)
                                ' Convert.ToBoolean accepts only true or false text. Any other
                                ' CaseSensitive value throws and ends the method through the outer
                                ' Catch.
                                If (cag.IsPropertyExists("CaseSensitive", False)) Then cdfSearchControl.IsCaseSensitive = Convert.ToBoolean(cag.GetPropertyString("CaseSensitive", False))
                            End If
                        End If
                    Else
                        'remove search control
                        Dim pageSearchControls As ArrayList = New ArrayList()
                        ' A search control with no compositor is removed from a fresh copy of the
                        ' property's current array, as labels and filters are.
                        Dim i As Integer = Array.IndexOf(mainPanel.SearchControls, cdfSearchControl)
                        pageSearchControls.AddRange(mainPanel.SearchControls)
                        pageSearchControls.RemoveAt(i)
                        mainPanel.SearchControls = CType(pageSearchControls.ToArray(GetType(PageSearchControl)), PageSearchControl())
                    End If
                Next
            End If
            'Making the show property of the buttons same as the cdf
            If (Not mainPanel.Buttons Is Nothing) Then
                Dim btnControl As ButtonControl
                ' Buttons are hidden rather than removed. A button is shown only when its
                ' compositor's InsideControl equals the main panel's name. It is hidden when that
                ' compositor sits elsewhere or does not exist, and left unchanged when the
                ' compositor has no InsideControl attribute.
                For Each btnControl In mainPanel.Buttons
                    If (cdf.IsCompositorExisting(btnControl.Name)) Then
                        Dim cag As ComponentDefinitions.ComponentAttributeGroup = cdf.GetCompositor(btnControl.Name)
                        If (cag.IsAttributePresent("InsideControl")) Then
                            If (cag.GetAttribute("InsideControl").Equals(mainPanel.Name)) Then
                                btnControl.IsShown = True
                            Else
                                btnControl.IsShown = False
                            End If
                        End If
                    Else
                        btnControl.IsShown = False
                    End If
                Next btnControl
            End If

            'getting rid of extra grandtotal controls
            If Not mainPanel.GrandTotals Is Nothing Then
                Dim grandTotalCtrl As GrandTotalControl
                For Each grandTotalCtrl In mainPanel.GrandTotals
                    ' "&nbsp;" marks an empty total slot. Totals are blanked rather than removed,
                    ' so the remaining totals keep their positions. Slots that are already blank
                    ' are skipped.
                    If Not grandTotalCtrl.Name.Equals("&nbsp;") Then
                        ' Totals are scanned in order until the first one whose compositor sits
                        ' inside the main panel, and the Exit For then leaves every later total
                        ' untouched, even ones with no compositor. With totals X (in another
                        ' panel), Y (inside) and Z (no compositor), only X is blanked. A
                        ' compositor without InsideControl leaves its total unchanged and the scan
                        ' goes on.
                        If cdf.IsCompositorExisting(grandTotalCtrl.Name) Then
                            Dim cag As ComponentDefinitions.ComponentAttributeGroup = cdf.GetCompositor(grandTotalCtrl.Name)
                            If (cag.IsAttributePresent("InsideControl")) Then
                                If (Not cag.GetAttribute("InsideControl").Equals(mainPanel.Name)) Then
                                    grandTotalCtrl.Name = "&nbsp;"
                                    grandTotalCtrl.FieldName = ""
                                Else
                                    Exit For 'found it. no more changes
                                End If
                            End If
                        Else
                            'remove grandtotal control
                            grandTotalCtrl.Name = "&nbsp;"
                            grandTotalCtrl.FieldName = ""
                        End If
                    End If
                Next grandTotalCtrl
            End If

            'getting rid of extra pagetotal controls
            If Not mainPanel.PageTotals Is Nothing Then
                Dim pageTotalCtrl As PageTotalControl
                For Each pageTotalCtrl In mainPanel.PageTotals
                    ' Page totals follow the same rule as grand totals: entries that are missing
                    ' or belong to another panel are blanked up to the first one that belongs to
                    ' the main panel, and the scan stops there.
                    If Not pageTotalCtrl.Name.Equals("&nbsp;") Then
                        If cdf.IsCompositorExisting(pageTotalCtrl.Name) Then
                            Dim cag As ComponentDefinitions.ComponentAttributeGroup = cdf.GetCompositor(pageTotalCtrl.Name)
                            If (cag.IsAttributePresent("InsideControl")) Then
                                If (Not cag.GetAttribute("InsideControl").Equals(mainPanel.Name)) Then
                                    pageTotalCtrl.Name = "&nbsp;"
                                    pageTotalCtrl.FieldName = ""
                                Else
                                    Exit For  'found it. no more changes
                                End If

                            End If
                        Else
                            'remove page total control
                            pageTotalCtrl.Name = "&nbsp;"
                            pageTotalCtrl.FieldName = ""
                        End If
                    End If
                Next pageTotalCtrl
            End If
            'adding fill controls if there are some extra
            Dim compo As ComponentDefinitions.ComponentAttributeGroup
            ' This second pass over every compositor adds the sub-controls the panel lacks. A
            ' compositor qualifies when it has Type, InsideControl, Name and a Field attribute or
            ' property, and its InsideControl equals the main panel's name. Each branch below
            ' tests that match again and handles one type, so a compositor adds at most one
            ' control. A compositor without a Name adds nothing.
            For Each compo In cdf.GetCompositors()

                If (compo.IsAttributePresent("Type") AndAlso compo.IsAttributePresent("InsideControl") AndAlso _
                    (compo.IsAttributePresent("Field") OrElse compo.IsPropertyExists("Field", False))) Then
                    If (compo.IsAttributePresent("Name")) Then
                        If compo.GetAttribute("InsideControl").Equals(mainPanel.Name) Then
                            If (compo.GetAttribute("Type").Equals("FieldValue")) Then
                                If Not mainPanel.FieldValues Is Nothing Then
                                    Dim foundFieldValue As Boolean = False
                                    For Each fieldValue As FieldValueControl In mainPanel.FieldValues
                                        ' A field value counts as present when its FieldName
                                        ' equals the Field attribute, or when TableName.FieldName
                                        ' does. For Field "Orders.Total", an existing control with
                                        ' TableName Orders and FieldName Total matches.
                                        ' String.Equals compares ordinally, so case matters.
                                        If (fieldValue.FieldName.Equals(compo.GetAttribute("Field"))) Then
                                            foundFieldValue = True
                                            Exit For
                                        ElseIf (String.Concat(fieldValue.TableName, ".", fieldValue.FieldName).Equals(compo.GetAttribute("Field"))) Then
                                            foundFieldValue = True
                                            Exit For
                                        End If
                                    Next
                                    If (Not foundFieldValue) Then
                                        ' A new field value takes its style from FieldValueStyle,
                                        ' or from FieldDisplayStyle when that is absent, and is
                                        ' appended after the existing field values.
                                        Dim fieldValue As FieldValueControl = New FieldValueControl()
                                        fieldValue.Name = compo.GetAttribute("Name") 'Just setting the name as it gets overwritten at serialize time
                                        fieldValue.FieldName = compo.GetAttribute("Field")
                                        If (compo.IsAttributePresent("Table")) Then fieldValue.TableName = compo.GetAttribute("Table")
                                        If (compo.IsAttributePresent("FieldValueStyle")) Then
                                            fieldValue.FieldValueStyle = compo.GetAttribute("FieldValueStyle")
                                        ElseIf (compo.IsAttributePresent("FieldDisplayStyle")) Then
                                            fieldValue.FieldValueStyle = compo.GetAttribute("FieldDisplayStyle")
                                        End If

                                        If (compo.IsAttributePresent("PopupDisplay")) Then
                                            fieldValue.PopupDisplay = compo.GetAttribute("PopupDisplay")
                                        ElseIf (compo.IsAttributePresent("PopupDisplay")) Then
                                            fieldValue.PopupDisplay = compo.GetAttribute("PopupDisplay")
                                        End If

                                        If (compo.IsAttributePresent("FieldMaxLength")) Then
                                            fieldValue.FieldMaxLength = compo.GetAttribute("FieldMaxLength")
                                        ElseIf (compo.IsAttributePresent("FieldMaxLength")) Then
                                            fieldValue.FieldMaxLength = compo.GetAttribute("FieldMaxLength")
                                        End If


                                        'insert control
                                        Dim temp As FieldValueControl() = New FieldValueControl(mainPanel.FieldValues.Length) {}
                                        ' The array is grown by one. New T(n) {} has upper bound
                                        ' n, so with three existing values temp has four slots:
                                        ' the three are copied to slots 0 to 2, and the new value
                                        ' goes into slot 3.
                                        Array.ConstrainedCopy(mainPanel.FieldValues, 0, temp, 0, mainPanel.FieldValues.Length)
                                        temp(temp.Length - 1) = fieldValue
                                        mainPanel.FieldValues = temp
                                    End If
                                Else
                                    ' When the panel has no field values yet, a one-element array
                                    ' is created holding only the name, field and table. On this
                                    ' path the style, popup and length attributes are not copied.
                                    Dim fieldValue As FieldValueControl = New FieldValueControl()
                                    fieldValue.Name = compo.GetAttribute("Name")
                                    fieldValue.FieldName = compo.GetAttribute("Field")
                                    If (compo.IsAttributePresent("Table")) Then fieldValue.TableName = compo.GetAttribute("Table")
                                    Dim list As FieldValueControl() = New FieldValueControl(0) {}
                                    mainPanel.FieldValues = list
                                    mainPanel.FieldValues(0) = fieldValue
                                End If
                            End If
                        End If

                        If (compo.GetAttribute("InsideControl").Equals(mainPanel.Name)) Then
                            ' FieldFilter and DateFilter compositors are matched by the Field
                            ' property, not by the Field attribute used for field values, and only
                            ' FieldName is compared, not the table. New filters use the AboveTable
                            ' format and take their table from the InternalUse:Table property.
                            If (compo.GetAttribute("Type").Equals("FieldFilter") OrElse (compo.GetAttribute("Type").Equals("DateFilter"))) Then
                                If Not mainPanel.Filters Is Nothing Then
                                    Dim foundFilter As Boolean = False
                                    For Each filter As FilterControl In mainPanel.Filters
                                        If (filter.FieldName.Equals(compo.GetPropertyString("Field", False))) Then
                                            foundFilter = True
                                            Exit For
                                        End If
                                    Next
                                    If (Not foundFilter) Then
                                        Dim newFilter As FilterControl = New FilterControl()
                                        newFilter.Name = compo.GetAttribute("Name") 'Serializer actually overwirtes the name
                                        newFilter.FieldName = compo.GetPropertyString("Field", False)
                                        newFilter.Format = FilterFormatType.AboveTable
                                        If (compo.IsPropertyExists("InternalUse:Table", False)) Then newFilter.TableName = compo.GetPropertyString("InternalUse:Table", False)

                                        'insert control
                                        Dim temp As FilterControl() = New FilterControl(mainPanel.Filters.Length) {}
                                        Array.ConstrainedCopy(mainPanel.Filters, 0, temp, 0, mainPanel.Filters.Length)
                                        temp(temp.Length - 1) = newFilter
                                        mainPanel.Filters = temp
                                    End If
                                Else
                                    Dim newFilter As FilterControl = New FilterControl()
                                    newFilter.Name = compo.GetAttribute("Name")
                                    newFilter.FieldName = compo.GetPropertyString("Field", False)
                                    newFilter.Format = FilterFormatType.AboveTable
                                    If (compo.IsPropertyExists("InternalUse:Table", False)) Then newFilter.TableName = compo.GetPropertyString("InternalUse:Table", False)
                                    Dim list As FilterControl() = New FilterControl(0) {}
                                    mainPanel.Filters = list
                                    mainPanel.Filters(0) = newFilter
                                End If

                            End If
                        End If

                        If (compo.GetAttribute("InsideControl").Equals(mainPanel.Name)) Then
                            ' The FieldStatisticScope attribute picks the list: CurrentPage adds
                            ' to PageTotals and AllPages to GrandTotals. Both match existing
                            ' totals by FieldName against the Field property and take TableName
                            ' from the Table property. A blanked total has an empty FieldName, so
                            ' it never matches and the new total is appended after it.
                            If (compo.GetAttribute("Type").Equals("FieldStatistic") AndAlso compo.GetAttribute("FieldStatisticScope").Equals("CurrentPage")) Then

                                If mainPanel.PageTotals IsNot Nothing Then
                                    Dim foundPageTotal As Boolean = False
                                    For Each pageTotal As PageTotalControl In mainPanel.PageTotals
                                        If pageTotal.FieldName.Equals(compo.GetPropertyString("Field", False)) Then
                                            foundPageTotal = True
                                            Exit For
                                        End If

                                    Next
                                    If Not foundPageTotal Then
                                        Dim newPageTotal As PageTotalControl = New PageTotalControl
                                        newPageTotal.Name = compo.GetAttribute("Name")
                                        newPageTotal.FieldName = compo.GetPropertyString("Field", False)
                                        If compo.IsPropertyExists("Table", False) Then newPageTotal.TableName = compo.GetPropertyString("Table", False)
                                        ' Dim x(n) declares n+1 elements, so this array is one
                                        ' longer than PageTotals and its last slot receives the
                                        ' new total.
                                        Dim extendedPageTotals(mainPanel.PageTotals.Length) As PageTotalControl
                                        Array.ConstrainedCopy(mainPanel.PageTotals, 0, extendedPageTotals, 0, mainPanel.PageTotals.Length)
                                        extendedPageTotals(extendedPageTotals.Length - 1) = newPageTotal
                                        mainPanel.PageTotals = extendedPageTotals
                                    End If
                                Else
                                    Dim newPageTotal As PageTotalControl = New PageTotalControl
                                    newPageTotal.Name = compo.GetAttribute("Name")
                                    newPageTotal.FieldName = compo.GetPropertyString("Field", False)
                                    If compo.IsPropertyExists("Table", False) Then newPageTotal.TableName = compo.GetPropertyString("Table", False)
                                    Dim extendedPageTotals(0) As PageTotalControl
                                    mainPanel.PageTotals = extendedPageTotals
                                    mainPanel.PageTotals(0) = newPageTotal
                                End If

                            End If
                        End If

                        If (compo.GetAttribute("InsideControl").Equals(mainPanel.Name)) Then
                            ' AllPages statistics go through the same match-and-append steps as
                            ' the page totals above, using the GrandTotals array.
                            If (compo.GetAttribute("Type").Equals("FieldStatistic") AndAlso compo.GetAttribute("FieldStatisticScope").Equals("AllPages")) Then

                                If mainPanel.GrandTotals IsNot Nothing Then
                                    Dim foundGrandTotal As Boolean = False
                                    For Each grandTotal As GrandTotalControl In mainPanel.GrandTotals
                                        If grandTotal.FieldName.Equals(compo.GetPropertyString("Field", False)) Then
                                            foundGrandTotal = True
                                            Exit For
                                        End If
                                    Next
                                    If Not foundGrandTotal Then
                                        Dim newGrandTotal As GrandTotalControl = New GrandTotalControl
                                        newGrandTotal.Name = compo.GetAttribute("Name")
                                        newGrandTotal.FieldName = compo.GetPropertyString("Field", False)
                                        If compo.IsPropertyExists("Table", False) Then newGrandTotal.TableName = compo.GetPropertyString("Table", False)
                                        Dim extendedGrandTotals(mainPanel.GrandTotals.Length) As GrandTotalControl
                                        Array.ConstrainedCopy(mainPanel.GrandTotals, 0, extendedGrandTotals, 0, mainPanel.GrandTotals.Length)
                                        extendedGrandTotals(extendedGrandTotals.Length - 1) = newGrandTotal
                                        mainPanel.GrandTotals = extendedGrandTotals
                                    End If
                                Else
                                    Dim newGrandTotal As GrandTotalControl = New GrandTotalControl
                                    newGrandTotal.Name = compo.GetAttribute("Name")
                                    newGrandTotal.FieldName = compo.GetPropertyString("Field", False)
                                    If compo.IsPropertyExists("Table", False) Then newGrandTotal.TableName = compo.GetPropertyString("Table", False)
                                    Dim extendedGrandTotals(0) As GrandTotalControl
                                    mainPanel.GrandTotals = extendedGrandTotals
                                    mainPanel.GrandTotals(0) = newGrandTotal
                                End If

                            End If
                        End If

                    End If
                End If
            Next
        Catch ex As Exception
            ' The steps already applied before an exception are not rolled back. The page
            ' definition may therefore be partly reconciled when this reports.
            PreviewHelpers.ReportPreviewException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Wraps markup in a GEN:UPDATEPANEL element with the fixed name UpdatePanel1, so "abc" becomes
    ''' &lt;GEN:UPDATEPANEL NAME="UpdatePanel1"&gt;abc&lt;/GEN:UPDATEPANEL&gt;. Nothing gives
    ''' Nothing, while an empty string still yields an empty wrapper.
    ''' </summary>
    Friend Shared Function WrapInUpdatePanel(ByVal str As String) As String
        If (str Is Nothing) Then Return Nothing
        Return "<GEN:UPDATEPANEL" & " NAME=""" & "UpdatePanel1" & """>" & str & "</GEN:UPDATEPANEL>"
    End Function

    ''' <summary>
    ''' Deserializes the definition's page XML into a PageDefinition with XmlSerializer. It returns
    ''' Nothing for a missing definition, for empty text and for any read or deserialization error,
    ''' so callers cannot tell these cases apart.
    ''' </summary>
    Friend Shared Function ParsePageDefinition(ByVal cdf As ComponentDefinitions.ComponentDefinition) As PageDefinition
        Try
            If (cdf Is Nothing) Then Return Nothing
            Dim pageDefText As String = cdf.GetPageDefinition()
            If (pageDefText Is Nothing OrElse pageDefText = "") Then Return Nothing
            Dim strReader As IO.StringReader = New IO.StringReader(pageDefText)
            Dim xmlReader As XmlTextReader = New XmlTextReader(strReader)
            ' With XmlResolver set to Nothing, the reader does not fetch external resources such
            ' as DTDs or external entities named in the text.
            xmlReader.XmlResolver = Nothing
            Dim ser As System.Xml.Serialization.XmlSerializer = New XmlSerializer(GetType(PageDefinition))
            Return CType(ser.Deserialize(xmlReader), PageDefinition)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    'Changes the names of the controls in panels from  the PageDefinition and also in the panel controls
    Friend Shared Sub RenameControlReferences(ByRef pageDef As PageDefinition, ByVal oldControlName As String, ByVal newControlName As String, ByVal controlTypeName As String, ByVal mainPanel As PanelControl)
        If mainPanel Is Nothing Then Return
        Try

            ' One parser is reused for every cell: each non-empty cell value is parsed, renamed
            ' and written back from the parser's text. Cells with an empty value are skipped. This
            ' runs before any type filtering, so markup is renamed whatever controlTypeName is.
            Dim htmlParser As Parser.ASPXParser = New Parser.ASPXParser
            'Translate all the id's for the asp.net controls in the asp.net block for the panels
            Dim layoutDef As Designer.LayoutDefinition = mainPanel.LayoutDef
            Dim allCells As ArrayList = layoutDef.GetAllCell()
            Dim column As Designer.ColumnControl
            For Each column In allCells
                If (column.Value <> "") Then
                    htmlParser.Parse(column.Value)
                    htmlParser.Rename(oldControlName, newControlName)
                    column.Value = htmlParser.ToString
                End If
            Next

            'now translate the control ids in the panels
            'go through the main panel
            If (controlTypeName = "" OrElse controlTypeName.Equals("Html", StringComparison.InvariantCultureIgnoreCase)) Then
                ' A matching panel title ends the method. With an empty type name, no other
                ' category is looked at once the title matches.
                If (Not mainPanel.PanelHeader Is Nothing AndAlso mainPanel.PanelHeader.PanelTitle.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                    mainPanel.PanelHeader.PanelTitle = newControlName
                    Return
                End If
            End If

            If (controlTypeName = "" OrElse controlTypeName.Equals("Pagination", StringComparison.InvariantCultureIgnoreCase)) Then
                If (mainPanel.Pagination.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                    mainPanel.Pagination = newControlName
                End If
            End If

            If (controlTypeName = "" OrElse controlTypeName.Equals("Selection", StringComparison.InvariantCultureIgnoreCase)) Then
                If (mainPanel.SelectRowCheckBoxName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                    mainPanel.SelectRowCheckBoxName = newControlName
                ElseIf (mainPanel.ToggleAllName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                    mainPanel.ToggleAllName = newControlName
                End If
            End If

            If (controlTypeName = "" OrElse controlTypeName.Equals("Label", StringComparison.InvariantCultureIgnoreCase)) Then
                If (mainPanel.GrandTotalText.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                    mainPanel.GrandTotalText = newControlName
                ElseIf (mainPanel.PageTotalText.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                    mainPanel.PageTotalText = newControlName
                End If
            End If

            If ((controlTypeName = "" OrElse controlTypeName.Equals("ImageButton", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                Not IsNothing(mainPanel.Buttons)) Then
                Dim controlButton As ButtonControl
                For Each controlButton In mainPanel.Buttons
                    If controlButton.Name.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase) Then
                        controlButton.Name = newControlName
                        Return
                    End If
                Next controlButton
            End If

            ' Several type names reach more than one category. Button reaches this filter button,
            ' the search controls and the filters. Literal reaches the filters and field labels,
            ' and FieldStatistic reaches both grand and page totals.
            If (controlTypeName = "" OrElse controlTypeName.Equals("Button", StringComparison.InvariantCultureIgnoreCase)) Then
                If (mainPanel.AboveTableFilterButtonName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                    mainPanel.AboveTableFilterButtonName = newControlName
                End If
            End If

            If (controlTypeName = "" OrElse (controlTypeName.Equals("SearchFilter", StringComparison.InvariantCultureIgnoreCase) _
                OrElse controlTypeName.Equals("Text", StringComparison.InvariantCultureIgnoreCase) _
                OrElse controlTypeName.Equals("Button", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                    Not IsNothing(mainPanel.SearchControls)) Then
                Dim ctrlSearchControl As PageSearchControl
                ' For each search control the name is checked first, then its search text, then
                ' its button name. Only the first hit across all search controls is renamed.
                For Each ctrlSearchControl In mainPanel.SearchControls
                    If (ctrlSearchControl.Name.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlSearchControl.Name = newControlName
                        Return
                    ElseIf (ctrlSearchControl.SearchForText.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlSearchControl.SearchForText = newControlName
                        Return
                    ElseIf (ctrlSearchControl.SearchButtonName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlSearchControl.SearchButtonName = newControlName
                        Return
                    End If
                Next
            End If

            If ((controlTypeName = "" OrElse controlTypeName.Equals("FieldValue", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                Not IsNothing(mainPanel.FieldValues)) Then
                Dim ctrlFieldValue As FieldValueControl
                For Each ctrlFieldValue In mainPanel.FieldValues
                    If (ctrlFieldValue.Name.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlFieldValue.Name = newControlName
                        Return
                    End If
                Next
            End If

            If (controlTypeName = "" OrElse (controlTypeName.Equals("FieldFilter", StringComparison.InvariantCultureIgnoreCase) OrElse controlTypeName.Equals("DateFilter", StringComparison.InvariantCultureIgnoreCase) _
                OrElse controlTypeName.Equals("Literal", StringComparison.InvariantCultureIgnoreCase) _
                OrElse controlTypeName.Equals("Button", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                    Not IsNothing(mainPanel.Filters)) Then
                Dim ctrlFilter As FilterControl
                ' For each filter the order is name, from-filter, to-filter, label, then
                ' above-column button, and the first hit in any filter ends the method.
                For Each ctrlFilter In mainPanel.Filters
                    If (ctrlFilter.Name.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlFilter.Name = newControlName
                        Return
                    ElseIf (ctrlFilter.FromFilterName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlFilter.FromFilterName = newControlName
                        Return
                    ElseIf (ctrlFilter.ToFilterName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlFilter.ToFilterName = newControlName
                        Return
                    ElseIf (ctrlFilter.FilterLabel.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlFilter.FilterLabel = newControlName
                        Return
                    ElseIf (ctrlFilter.AboveColumnFilterButtonName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlFilter.AboveColumnFilterButtonName = newControlName
                        Return
                    End If
                Next
            End If

            If (controlTypeName = "" OrElse (controlTypeName.Equals("FieldSort", StringComparison.InvariantCultureIgnoreCase) OrElse controlTypeName.Equals("Literal", StringComparison.InvariantCultureIgnoreCase)) AndAlso Not IsNothing(mainPanel.FieldLabels)) Then
                Dim ctrlFieldLabel As FieldLabelControl
                For Each ctrlFieldLabel In mainPanel.FieldLabels
                    If (ctrlFieldLabel.Name.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlFieldLabel.Name = newControlName
                        Return
                    End If
                Next
            End If

            If ((controlTypeName = "" OrElse controlTypeName.Equals("FieldStatistic", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                Not IsNothing(mainPanel.GrandTotals)) Then
                Dim ctrlGrandTotal As GrandTotalControl
                For Each ctrlGrandTotal In mainPanel.GrandTotals
                    If (ctrlGrandTotal.Name.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlGrandTotal.Name = newControlName
                        Return
                    End If
                Next
            End If

            If ((controlTypeName = "" OrElse controlTypeName.Equals("FieldStatistic", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                Not IsNothing(mainPanel.PageTotals)) Then
                Dim ctrlPageTotal As PageTotalControl
                For Each ctrlPageTotal In mainPanel.PageTotals
                    If (ctrlPageTotal.Name.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlPageTotal.Name = newControlName
                        Return
                    End If
                Next
            End If

            If ((controlTypeName = "" OrElse controlTypeName.Equals("TabContainer", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
            Not IsNothing(mainPanel.TabContainersList)) Then
                Dim ctrlTabContainer As TabContainer
                ' Renaming a tab container also repoints every tab panel whose ParentContainerName
                ' held the old name, and the panel's own TabContainerName, so those links follow
                ' the new name.
                For Each ctrlTabContainer In mainPanel.TabContainersList
                    If (ctrlTabContainer.Name.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlTabContainer.Name = newControlName
                        If Not IsNothing(mainPanel.TabPanelsList) Then
                            Dim ctrlTabPanel As TabPanel
                            For Each ctrlTabPanel In mainPanel.TabPanelsList
                                If (ctrlTabPanel.ParentContainerName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                                    ctrlTabPanel.ParentContainerName = newControlName
                                End If
                            Next
                        End If
                        If Not IsNothing(mainPanel.TabContainerName) Then
                            If mainPanel.TabContainerName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase) Then
                                mainPanel.TabContainerName = newControlName
                            End If
                        End If
                        Return
                    End If
                Next
            End If

            If ((controlTypeName = "" OrElse controlTypeName.Equals("TabPanel", StringComparison.InvariantCultureIgnoreCase)) AndAlso _
                Not IsNothing(mainPanel.TabPanelsList)) Then
                Dim ctrlTabPanel As TabPanel
                ' Renaming a tab panel also updates the panel's TabPanelName when it held the old
                ' name.
                For Each ctrlTabPanel In mainPanel.TabPanelsList
                    If (ctrlTabPanel.Name.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase)) Then
                        ctrlTabPanel.Name = newControlName
                        If Not IsNothing(mainPanel.TabPanelName) Then
                            If mainPanel.TabPanelName.Equals(oldControlName, StringComparison.InvariantCultureIgnoreCase) Then
                                mainPanel.TabPanelName = newControlName
                            End If
                        End If
                        Return
                    End If
                Next
            End If

        Catch ex As Exception
            ' Any exception is reported and ends the rename at that point, including one raised by
            ' comparing a reference property that is Nothing. Cell markup and any category already
            ' changed keep the new name.
            PreviewHelpers.ReportPreviewException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Applies a rename described by a compositor to the page definition. A third-party control
    ''' with the old name is renamed directly, and that ends the work. Otherwise the panel whose
    ''' Name equals the compositor's InsideControl becomes the main panel, and
    ''' RenameControlReferences runs with the compositor's Type as the category. Nothing happens
    ''' without an InsideControl attribute, without panels or without a Type. When no panel matches,
    ''' mainPanel stays Nothing and RenameControlReferences returns at once.
    ''' </summary>
    Private Shared Sub MapCdfToPageDef(ByVal compositor As ComponentDefinitions.ComponentAttributeGroup, ByRef pageDef As PageDefinition, ByVal oldName As String, ByVal newName As String)
        'find main panel and the control typename
        If compositor Is Nothing Then Return
        If (Not compositor.IsAttributePresent("InsideControl")) Then Return
        If pageDef Is Nothing Then Return
        If pageDef.Panels Is Nothing Then Return
        If (pageDef.Panels.Length > 0) Then
            Dim mainPanel As PanelControl = Nothing
            'handle third party case here
            If (pageDef.ThirdParties IsNot Nothing) Then
                Dim thirdParty As ThirdPartyControl
                For Each thirdParty In pageDef.ThirdParties
                    If (thirdParty.Name.Equals(oldName, StringComparison.InvariantCultureIgnoreCase)) Then
                        thirdParty.Name = newName
                        Return
                    End If
                Next
            End If

            mainPanel = Nothing
            Dim panel As PanelControl
            For Each panel In pageDef.Panels
                If (panel.Name = compositor.GetAttribute("InsideControl")) Then
                    mainPanel = panel
                    Exit For
                End If

            Next
            Dim controlTypeName As String
            If (compositor.IsAttributePresent("Type")) Then
                controlTypeName = compositor.GetAttribute("Type")
                RenameControlReferences(pageDef, oldName, newName, controlTypeName, mainPanel)
            End If
        End If
    End Sub

    'Checks if the the Name of the control being renamed  is present in the cdf or not
    Private Shared Function IsDesirableAndFound(ByVal compositor As ComponentDefinitions.ComponentAttributeGroup, Optional ByVal ControlTypeName As String = Nothing, Optional ByVal MainPanelName As String = Nothing) As Boolean
        If compositor Is Nothing Then Return False
        If Not compositor.IsAttributePresent("Name") Then Return False
        Dim controlName As String = compositor.GetAttribute("Name")
        If controlName.Trim() = "" Then Return False
        Dim compType As String
        Select Case ControlTypeName
            ' In VB an empty string equals Nothing, so this case also catches a ControlTypeName of
            ' "".
            Case Nothing 'If we pass the controltypeName as null then we only look for the Name
                If Not compositor.IsAttributePresent("Type") Then Return True
                If Not compositor.GetAttribute("Type").Equals("UpdatePanel") Then Return True
                Return False
            Case Else
                If Not compositor.IsAttributePresent("Type") Then Return False
                compType = compositor.GetAttribute("Type")
        End Select

        Select Case ControlTypeName
            Case "Header"
                If compType.Equals("Header") Then Return True
            Case "Menu"
                If compType.Equals("Menu") Then Return True
            Case "PanelControl"
                If MainPanelName Is Nothing Then Return False
                If controlName.Equals(MainPanelName, StringComparison.InvariantCultureIgnoreCase) Then Return True
                If (compositor.IsAttributePresent("InsideControl") AndAlso compositor.GetAttribute("InsideControl").Equals(MainPanelName, StringComparison.InvariantCultureIgnoreCase)) Then
                    ' IndexOf greater than 0 means the text occurs but not at the start.
                    ' "GridToggleIcon" (index 4) is excluded, while "ToggleIconA" (index 0) and
                    ' names without the text are kept.
                    If compositor.IsAttributePresent("Type") AndAlso compositor.GetAttribute("Type").Equals("ImageButton", StringComparison.InvariantCultureIgnoreCase) AndAlso compositor.GetAttribute("Name").IndexOf("ToggleIcon") > 0 Then Return False
                    Return True
                End If
            Case "Footer"
                If compType.Equals("Footer") Then Return True
            Case "ThirdPartyControl"
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Removes every compositor whose InvariantUCase name is not a key of the table from
    ''' GetSkinImageGroupNames(Nothing, True), and returns the same definition object. If anything
    ''' throws, the definition is returned with whatever removals were already made.
    ''' </summary>
    Friend Shared Function RemoveUnregisteredCompositors(ByVal cdf As ComponentDefinitions.ComponentDefinition) As ComponentDefinitions.ComponentDefinition
        Try

            Dim compositor As ComponentDefinitions.ComponentAttributeGroup
            Dim htblCdfNameToolStrip As Hashtable = GetSkinImageGroupNames(Nothing, True)
            Dim compositorName As String
            For Each compositor In cdf.GetCompositors()
                compositorName = compositor.GetAttribute("Name")
                If Not htblCdfNameToolStrip.ContainsKey(StringUtils.InvariantUCase(compositorName)) Then
                    cdf.RemoveCompositor(compositorName)
                End If
            Next
        Catch ex As Exception
            Return cdf
        End Try
        Return cdf

    End Function

    ''' <summary>
    ''' Builds the image list only when the caller's variable is Nothing, so repeated calls reuse
    ''' the first list. Images go in the fixed order edit, view, insert, code, at indices 0 to 3.
    ''' AddGotoMenuItem indexes this list by the numeric value of GotoItemAction, so those enum
    ''' values must keep matching this order.
    ''' </summary>
    Friend Shared Sub LoadGotoImages(ByRef imgLists As ImageList)
        If (IsNothing(imgLists)) Then
            Dim editimg As Image = Main.MainForm.GetImageScaledToScreen("Code_Edit.gif")
            Dim viewImg As Image = Main.MainForm.GetImageScaledToScreen("Code_View.gif")
            Dim insertImg As Image = Main.MainForm.GetImageScaledToScreen("Code_Insert.gif")
            Dim codeImg As Image = Main.MainForm.GetImageScaledToScreen("text_code.gif")
            imgLists = New ImageList()
            imgLists.Images.Add(editimg)
            imgLists.Images.Add(viewImg)
            imgLists.Images.Add(insertImg)
            imgLists.Images.Add(codeImg)
        End If
    End Sub

    ''' <summary>
    ''' Creates a ToolStripMenuItem wired to GotoMenuItem_Click and appends it to list. GotoCode
    ''' items read "&lt;display name&gt; &lt;label&gt;..." and other link types read
    ''' "&lt;label&gt;...". The image is taken from imgList at the action's integer value, so
    ''' imgList must already hold an image at that index. The Tag carries a GotoItemInfo built from
    ''' the remaining arguments for the click handler.
    ''' </summary>
    Friend Shared Sub AddGotoMenuItem(ByRef list As ArrayList, ByVal contextString As String, ByVal controlDisplayName As String, ByVal label As String, ByVal itemType As PageConfiguratorControl.GotoItemType, ByVal action As PageConfiguratorControl.GotoItemAction, ByVal imgList As ImageList, Optional ByVal linkType As PageConfiguratorControl.GotoMenuType = PageConfiguratorControl.GotoMenuType.GotoCode, Optional ByVal extraItem1 As String = "", Optional ByVal extraItem2 As String = "")
        Dim img As Integer = action
        Dim objMenuItem As ToolStripMenuItem = Nothing
        If linkType = PageConfiguratorControl.GotoMenuType.GotoCode Then
            objMenuItem = New ToolStripMenuItem(controlDisplayName & " " & label & "...", imgList.Images(img), AddressOf GotoMenuItem_Click)
        Else
            objMenuItem = New ToolStripMenuItem(label & "...", imgList.Images(img), AddressOf GotoMenuItem_Click)
        End If

        objMenuItem.Tag = New PageConfiguratorControl.GotoItemInfo(itemType, contextString, label, action, extraItem1, extraItem2, linkType)
        list.Add(objMenuItem)
    End Sub

    ''' <summary>
    ''' Removes from the page every panel directly inside CurrentPanel (matched on InsideControl,
    ''' ignoring case) together with the panels nested under those. A child with no queries is
    ''' always removed. A child with queries is removed only when IsPanelInsideNamed cannot trace
    ''' its query-prefix chain back to CurrentPanel. Any exception is swallowed.
    ''' </summary>
    Friend Shared Sub RemoveChildPanels(ByVal CurrentPanel As PanelControl, ByRef pageDef As PageDefinition)
        If CurrentPanel Is Nothing Then Return
        If (pageDef Is Nothing) Then Return
        If (pageDef.Panels Is Nothing) Then Return
        Try
            'first we find all the panels that reside inside the main panel and capture their Names
            'These panels will then later be removed from the panels list of  the pageDefinition. 
            Dim ContainingPanel As ArrayList = New ArrayList
            Dim ContainedPanel As PanelControl
            For Each ContainedPanel In pageDef.Panels
                If (Not ContainedPanel.InsideControl Is Nothing) AndAlso ContainedPanel.InsideControl.Equals(CurrentPanel.Name, StringComparison.InvariantCultureIgnoreCase) Then
                    If Not ContainedPanel.HasQueries() Then
                        ContainingPanel.Add(ContainedPanel.Name)
                    Else
                        If Not IsPanelInsideNamed(ContainedPanel, pageDef, CurrentPanel.Name) Then
                            ContainingPanel.Add(ContainedPanel.Name)
                        End If
                    End If
                End If
            Next
            If ContainingPanel.Count = 0 Then Return
            RemovePanels(ContainingPanel, pageDef)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Follows the chain of first query prefixes upward. It returns True as soon as a panel's
    ''' prefix equals MainPanelName, ignoring case, and False when a prefix names no panel in the
    ''' page. Take C with prefix B, B with prefix A, and MainPanelName A: C's prefix misses, B is
    ''' found, and B's prefix matches, so the result is True. A blank or Nothing name gives False.
    ''' </summary>
    Friend Shared Function IsPanelInsideNamed(ByVal ContainedPanel As PanelControl, ByVal pageDef As PageDefinition, ByVal MainPanelName As String) As Boolean
        If ContainedPanel Is Nothing Then Return False
        If pageDef Is Nothing Then Return False
        If pageDef.Panels Is Nothing Then Return False
        If MainPanelName Is Nothing Then Return False
        If (MainPanelName.Trim() = "") Then Return False
        If (ContainedPanel.GetFirstQueryPrefix().Equals(MainPanelName, StringComparison.InvariantCultureIgnoreCase)) Then Return True
        Dim ParentPanel As PanelControl = pageDef.FindPanelByName(ContainedPanel.GetFirstQueryPrefix())
        If ParentPanel Is Nothing Then Return False
        Return IsPanelInsideNamed(ParentPanel, pageDef, MainPanelName)
    End Function

    ''' <summary>
    ''' Rebuilds the panel list without the named panels. A kept panel whose InsideControl is one of
    ''' the removed names survives this pass but is queued, and the recursive call removes it, so
    ''' nesting is cleared one level per call. To remove B, where C is inside B and D inside C, the
    ''' first call drops B and queues C, the next drops C and queues D, and the last drops D.
    ''' ArrayList.Contains matches names with case. If no panel is kept, Panels becomes Nothing and
    ''' recursion stops.
    ''' </summary>
    Private Shared Sub RemovePanels(ByVal ContainingPanel As ArrayList, ByRef pageDef As PageDefinition)
        If ContainingPanel Is Nothing Then Return
        If (ContainingPanel.Count <= 0) Then Return
        If pageDef Is Nothing Then Return
        If pageDef.Panels Is Nothing Then Return
        Dim NewPanels As ArrayList = New ArrayList
        Dim OldPanels As ArrayList = New ArrayList
        Dim NewPanel As PanelControl
        For Each NewPanel In pageDef.Panels
            If (Not ContainingPanel.Contains(NewPanel.Name)) Then
                NewPanels.Add(NewPanel)
                If (NewPanel.InsideControl IsNot Nothing AndAlso Not NewPanel.InsideControl.Trim = "") Then
                    If (ContainingPanel.Contains(NewPanel.InsideControl)) Then
                        OldPanels.Add(NewPanel.Name)
                    End If
                End If

            End If
        Next
        If NewPanels.Count > 0 Then
            pageDef.Panels = CType(NewPanels.ToArray(GetType(PanelControl)), PanelControl())
        Else
            pageDef.Panels = Nothing
            Return
        End If
        RemovePanels(OldPanels, pageDef)

    End Sub

    ''' <summary>
    ''' Adds the InvariantUCase form of every non-blank sub-control name on each panel to
    ''' htblCheckFields as a key with a Nothing value. That covers panel-level names, the header
    ''' title and header button, search controls, buttons and filter parts. Keys already present are
    ''' skipped, since Hashtable.Add throws on a duplicate key. Any exception is swallowed, so the
    ''' table may hold only the names gathered so far. pageDef itself must not be Nothing, because
    ''' Panels is read before the Try.
    ''' </summary>
    Friend Shared Sub CollectControlNames(ByVal pageDef As PageDefinition, ByVal htblCheckFields As Hashtable)
        If pageDef.Panels Is Nothing OrElse pageDef.Panels.Length = 0 Then Return
        Try
            Dim CurrentPanel As PanelControl
            For Each CurrentPanel In pageDef.Panels
                If Not CurrentPanel.AboveTableFilterButtonName Is Nothing AndAlso CurrentPanel.AboveTableFilterButtonName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.AboveTableFilterButtonName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.AboveTableFilterButtonName), Nothing)
                If Not CurrentPanel.ButtonGroupName Is Nothing AndAlso CurrentPanel.ButtonGroupName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.ButtonGroupName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.ButtonGroupName), Nothing)
                If Not CurrentPanel.FilterGroupName Is Nothing AndAlso CurrentPanel.FilterGroupName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.FilterGroupName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.FilterGroupName), Nothing)
                If Not CurrentPanel.GrandTotalGroup Is Nothing AndAlso CurrentPanel.GrandTotalGroup.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.GrandTotalGroup))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.GrandTotalGroup), Nothing)
                If Not CurrentPanel.GrandTotalText Is Nothing AndAlso CurrentPanel.GrandTotalText.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.GrandTotalText))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.GrandTotalText), Nothing)
                If Not CurrentPanel.HeaderRowName Is Nothing AndAlso CurrentPanel.HeaderRowName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.HeaderRowName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.HeaderRowName), Nothing)
                If Not CurrentPanel.PageTotalGroup Is Nothing AndAlso CurrentPanel.PageTotalGroup.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.PageTotalGroup))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.PageTotalGroup), Nothing)
                If Not CurrentPanel.PageTotalText Is Nothing AndAlso CurrentPanel.PageTotalText.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.PageTotalText))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.PageTotalText), Nothing)
                If Not CurrentPanel.Pagination Is Nothing AndAlso CurrentPanel.Pagination.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.Pagination))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.Pagination), Nothing)
                If Not CurrentPanel.RecordRowName Is Nothing AndAlso CurrentPanel.RecordRowName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.RecordRowName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.RecordRowName), Nothing)
                If Not CurrentPanel.SearchGroupName Is Nothing AndAlso CurrentPanel.SearchGroupName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.SearchGroupName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.SearchGroupName), Nothing)
                If Not CurrentPanel.SelectRowCheckBoxName Is Nothing AndAlso CurrentPanel.SelectRowCheckBoxName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.SelectRowCheckBoxName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.SelectRowCheckBoxName), Nothing)
                If Not CurrentPanel.TabContainerName Is Nothing AndAlso CurrentPanel.TabContainerName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.TabContainerName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.TabContainerName), Nothing)
                If Not CurrentPanel.TabPanelName Is Nothing AndAlso CurrentPanel.TabPanelName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.TabPanelName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.TabPanelName), Nothing)
                If Not CurrentPanel.ToggleAllName Is Nothing AndAlso CurrentPanel.ToggleAllName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.ToggleAllName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.ToggleAllName), Nothing)

                If Not CurrentPanel.PanelHeader Is Nothing Then
                    If Not CurrentPanel.PanelHeader.PanelTitle Is Nothing AndAlso CurrentPanel.PanelHeader.PanelTitle.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(CurrentPanel.PanelHeader.PanelTitle))) Then htblCheckFields.Add(StringUtils.InvariantUCase(CurrentPanel.PanelHeader.PanelTitle), Nothing)
                    If Not CurrentPanel.PanelHeader.PanelButton Is Nothing Then
                        Dim pButton As ButtonControl = CurrentPanel.PanelHeader.PanelButton
                        If Not pButton.Name Is Nothing AndAlso pButton.Name.Trim() <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(pButton.Name))) Then htblCheckFields.Add(StringUtils.InvariantUCase(pButton.Name), Nothing)
                    End If
                End If
                If Not (CurrentPanel.SearchControls Is Nothing) AndAlso CurrentPanel.SearchControls.Length > 0 Then
                    Dim searchControls As PageSearchControl
                    For Each searchControls In CurrentPanel.SearchControls
                        If Not searchControls.Name Is Nothing AndAlso searchControls.Name.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(searchControls.Name))) Then htblCheckFields.Add(StringUtils.InvariantUCase(searchControls.Name), Nothing)
                        If Not searchControls.SearchButtonName Is Nothing AndAlso searchControls.SearchButtonName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(searchControls.SearchButtonName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(searchControls.SearchButtonName), Nothing)
                        If Not searchControls.SearchForText Is Nothing AndAlso searchControls.SearchForText.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(searchControls.SearchForText))) Then htblCheckFields.Add(StringUtils.InvariantUCase(searchControls.SearchForText), Nothing)

                    Next
                End If
                If Not (CurrentPanel.Buttons Is Nothing) AndAlso CurrentPanel.Buttons.Length > 0 Then
                    Dim buttons As ButtonControl
                    For Each buttons In CurrentPanel.Buttons
                        If Not buttons.Name Is Nothing AndAlso buttons.Name.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(buttons.Name))) Then htblCheckFields.Add(StringUtils.InvariantUCase(buttons.Name), Nothing)
                    Next
                End If
                If Not (CurrentPanel.Filters Is Nothing) AndAlso CurrentPanel.Filters.Length > 0 Then
                    Dim filters As FilterControl
                    For Each filters In CurrentPanel.Filters
                        If Not filters.AboveColumnFilterButtonName Is Nothing AndAlso filters.AboveColumnFilterButtonName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(filters.AboveColumnFilterButtonName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(filters.AboveColumnFilterButtonName), Nothing)
                        If Not filters.FilterLabel Is Nothing AndAlso filters.FilterLabel.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(filters.FilterLabel))) Then htblCheckFields.Add(StringUtils.InvariantUCase(filters.FilterLabel), Nothing)
                        If Not filters.FromFilterName Is Nothing AndAlso filters.FromFilterName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(filters.FromFilterName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(filters.FromFilterName), Nothing)
                        If Not filters.RangeFilterText Is Nothing AndAlso filters.RangeFilterText.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(filters.RangeFilterText))) Then htblCheckFields.Add(StringUtils.InvariantUCase(filters.RangeFilterText), Nothing)
                        If Not filters.ToFilterName Is Nothing AndAlso filters.ToFilterName.Trim <> "" AndAlso (Not htblCheckFields.ContainsKey(StringUtils.InvariantUCase(filters.ToFilterName))) Then htblCheckFields.Add(StringUtils.InvariantUCase(filters.ToFilterName), Nothing)

                    Next
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns name unchanged if CheckIfSaveSuccess accepts it. Otherwise it inserts 1, 2 and so on
    ''' up to 99 before the last dot and returns the first accepted candidate, so "page.aspx" tries
    ''' "page1.aspx", then "page2.aspx". Without a dot, or with the dot at position 0, the number is
    ''' appended, so ".config" tries ".config1". Each try starts from the original name. The
    ''' function returns Nothing after 99 rejected candidates.
    ''' </summary>
    Friend Shared Function GetAvailableFileName(ByVal name As String) As String
        If CheckIfSaveSuccess(name, False, False, "saved") = True Then
            Return name
        End If
        Dim num As Integer = 1
        Dim index As Integer = name.LastIndexOf(".")
        Dim newname As String
        newname = name
        Do While num < 100 ' To catch the infinte loop
            If index > 0 Then
                newname = name.Substring(0, index) + num.ToString() + name.Substring(index)
            Else
                newname = name + num.ToString()
            End If
            If CheckIfSaveSuccess(newname, False, False, "saved") = True Then
                Return newname
            End If
            num = num + 1
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for a missing or empty list. Otherwise the list is sorted and deduplicated
    ''' in place, which changes the caller's list too. Each name then gets its own line between the
    ''' heading and the source-control steps.
    ''' </summary>
    Friend Shared Function BuildReadOnlyFilesMessage(ByVal bar As List(Of String)) As String
        Dim errStr As String
        If bar Is Nothing Then Return Nothing
        If bar.Count = 0 Then Return Nothing
        errStr = "GalvaVik Designer is unable to migrate your application because these read-only files cannot be updated:" & vbCrLf & vbCrLf
        SortAndRemoveDuplicates(bar)
        Dim str As String
        For Each str In bar
            errStr = errStr & str & vbCrLf
        Next
        errStr = errStr & vbCrLf & "If these files are managed by a source code control system:" & vbCrLf
        errStr = errStr & "Step 1:  Check out these files from your source code control system." & vbCrLf
        errStr = errStr & "Step 2:  Open your application in GalvaVik Designer to continue migrating your application." & vbCrLf & vbCrLf
        Return errStr

    End Function

    ''' <summary>
    ''' Returns a heading and a footer as two strings, for a dialog that shows the file list between
    ''' them. The "See" line naming strGridLink appears only when it is non-blank. The footer text
    ''' refers to Cancel and Overwrite buttons.
    ''' </summary>
    Friend Shared Function BuildMigrationReadOnlyMessages(ByVal strGridLink As String) As String()
        Dim errStr As String() = New String() {"", ""}
        errStr(0) = "GalvaVik Designer is unable to migrate your application because these read-only files cannot be" & vbCrLf & " updated, moved or deleted:" & vbCrLf & vbCrLf
        If Not strGridLink Is Nothing AndAlso Not (strGridLink.Trim = "") Then
            errStr(1) &= vbCrLf & "See " & strGridLink & vbCrLf & " for a complete list of files." & vbCrLf
        End If

        errStr(1) &= vbCrLf & "If these files are managed by a source code control system:" & vbCrLf
        errStr(1) &= "Step 1:  Click ‘Cancel’ to suspend migrating your application." & vbCrLf
        errStr(1) &= "Step 2:  Check out these files from your source code control system." & vbCrLf
        errStr(1) &= "Step 3:  Open your application in GalvaVik Designer to continue migrating your application." & vbCrLf & vbCrLf

        errStr(1) &= "To overwrite these read-only files:" & vbCrLf
        errStr(1) &= "Click ‘Overwrite’ to continue migrating your application."

        Return errStr
    End Function

    ''' <summary>
    ''' Same two-part layout as the migration messages, worded for a page-style change, with the
    ''' link line added only when strGridLink is non-blank.
    ''' </summary>
    Friend Shared Function BuildPageStyleReadOnlyMessages(ByVal strGridLink As String) As String()
        Dim errStr As String() = New String() {"", ""}
        errStr(0) = "GalvaVik Designer is unable to change your application's page style because these read-only files cannot be updated:" & vbCrLf & vbCrLf
        If Not strGridLink Is Nothing AndAlso Not (strGridLink.Trim = "") Then
            errStr(1) &= vbCrLf & "See " & strGridLink & " for a complete list of files." & vbCrLf
        End If

        errStr(1) &= vbCrLf & "If these files are managed by a source code control system:" & vbCrLf
        errStr(1) &= "Step 1:  Click ‘Cancel’ to suspend changing your page style." & vbCrLf
        errStr(1) &= "Step 2:  Check out these files from your source code control system." & vbCrLf
        errStr(1) &= "Step 3:  Open the Application Wizard and change your application’s page style." & vbCrLf & vbCrLf

        errStr(1) &= "To overwrite these read-only files:" & vbCrLf
        errStr(1) &= "Click ‘Overwrite’ to change your application’s page style."

        Return errStr
    End Function


    ''' <summary>
    ''' A single message for one write-protected file. action fills "cannot be &lt;action&gt;", so
    ''' "deleted" gives "cannot be deleted because the file is write-protected." The closing
    ''' question asks for a yes or no to overwriting.
    ''' </summary>
    Friend Shared Function BuildWriteProtectedMessage(ByVal fname As String, Optional ByVal action As String = "saved") As String
        Dim errStr As String
        errStr = fname & vbCrLf & "cannot be " & action & " because the file is write-protected." & vbCrLf & vbCrLf
        errStr &= "• If this file is managed by a source code control system, check out this file before saving it." & vbCrLf & vbCrLf
        errStr &= "• If this file is in use by another program, close the other program before saving this file." & vbCrLf & vbCrLf
        errStr &= "Do you want to overwrite this file and save your changes?"
        Return errStr
    End Function


    Friend Shared Function BuildReadOnlyFilesPrompt(ByVal bar As List(Of String), Optional ByVal reopen As String = "Rebuild your application (Build, Rebuild All)", Optional ByVal todo As String = "modify", Optional ByVal numOfEntries As Integer = MigrationHelpers.ListPreviewLimit) As String
        Dim errStr As String
        errStr = "GalvaVik Designer cannot " & todo & " these read-only files:" & vbCrLf & vbCrLf
        SortAndRemoveDuplicates(bar)

        If (numOfEntries > 0 AndAlso bar.Count > numOfEntries) Then 'truncating the list 
            For length As Integer = 0 To numOfEntries - 1 Step 1
                errStr = errStr & bar(length) & vbCrLf
            Next
            errStr = errStr & "..." & vbCrLf
        Else
            Dim str As String

            For Each str In bar
                errStr = errStr & str & vbCrLf
            Next
        End If

        errStr = errStr & vbCrLf & "If these files are managed by a source code control system:"
        errStr &= vbCrLf & "Step 1:  Check out these files from your source code control system."
        errStr &= vbCrLf & "Step 2:  " & reopen & "."

        errStr &= vbCrLf + vbCrLf + "To overwrite these read-only files:"
        errStr = errStr & vbCrLf & "Step 1:  Select Build, Source Control, Overwrite read-only files without asking"
        errStr = errStr & vbCrLf & "Step 2:  " & reopen & "." & vbCrLf
        Return errStr
    End Function

    ''' <summary>
    ''' Heading and footer for a file-lock prompt. fswitch is the verb in the heading, and neither
    ''' string contains the file list.
    ''' </summary>
    Friend Shared Function BuildFileLockMessageLines(Optional ByVal fswitch As String = "modify") As String()
        Dim errStr As String() = New String() {"", ""}
        errStr(0) = "GalvaVik Designer cannot " & fswitch & " these read-only files:" & vbCrLf & vbCrLf

        errStr(1) = errStr(1) & "If these files are managed by a source code control system:" & vbCrLf
        errStr(1) = errStr(1) & "Step 1: Check out these files from your source code control system." & vbCrLf
        errStr(1) = errStr(1) & "Step 2: Retry the operation you were attempting to perform." & vbCrLf & vbCrLf
        errStr(1) = errStr(1) & "If these files are in use by another program, close the other program " & vbCrLf
        errStr(1) = errStr(1) & "and retry the operation you were attempting to perform." & vbCrLf & vbCrLf
        errStr(1) = errStr(1) & "Do you want to overwrite these files and save your changes?"

        Return errStr
    End Function

    ''' <summary>
    ''' Sorts and deduplicates bar in place but leaves it out of the text. CollectReadOnlyFiles
    ''' passes the same list to OverwriteForm separately.
    ''' </summary>
    Friend Shared Function BuildReadOnlyDirectoriesMessageLines(ByVal bar As List(Of String), Optional ByVal fswitch As String = "modify") As String()
        Dim errStr As String() = New String() {"", ""}
        errStr(0) = "GalvaVik Designer cannot " & fswitch & " these directories because they contain read-only files:" & vbCrLf & vbCrLf
        SortAndRemoveDuplicates(bar)

        errStr(1) = errStr(1) & "If these folders are managed by a source code control system:" & vbCrLf
        errStr(1) = errStr(1) & "Step 1: Check out these folders from your source code control system." & vbCrLf
        errStr(1) = errStr(1) & "Step 2: Retry the operation you were attempting to perform." & vbCrLf & vbCrLf
        errStr(1) = errStr(1) & "If these folders are in use by another program, close the other program " & vbCrLf
        errStr(1) = errStr(1) & "and retry the operation you were attempting to perform." & vbCrLf & vbCrLf
        errStr(1) = errStr(1) & "Do you want to overwrite these directories and save your changes?"

        Return errStr
    End Function

    ''' <summary>
    ''' Sorts the list, then walks it from the end and removes each entry equal to its left
    ''' neighbour. Sorting puts duplicates next to each other, and walking backwards means RemoveAt
    ''' never shifts an entry that is still to be visited. ["b","a","b"] sorts to ["a","b","b"] and
    ''' ends as ["a","b"].
    ''' </summary>
    Friend Shared Sub SortAndRemoveDuplicates(ByRef bar As List(Of String))
        If bar Is Nothing Then Return
        If bar.Count = 0 Then Return

        Dim x As Integer
        bar.Sort()
        For x = bar.Count - 1 To 1 Step -1
            If bar(x) = bar(x - 1) Then
                bar.RemoveAt(x)
            End If
        Next x
    End Sub

    ''' <summary>
    ''' Returns directories, not files. dirname is added once when any of its entries fails
    ''' CheckIfSaveSuccess, and subdirectories are scanned the same way when recurse is set. A
    ''' Nothing, blank or missing directory gives an empty list. Recursive calls pass save as False,
    ''' so at most one dialog appears, and only from the top-level call.
    ''' </summary>
    Friend Shared Function CollectReadOnlyFiles(ByVal dirname As String, Optional ByVal recurse As Boolean = True, Optional ByVal skipFilesWithLimits As Boolean = False, Optional ByVal save As Boolean = False, Optional ByVal fswitch As String = "save") As List(Of String)
        Dim retList As New List(Of String)
        If dirname Is Nothing Then Return retList
        If dirname.Trim = "" Then Return retList
        If Not System.IO.Directory.Exists(dirname) Then Return retList

        ' Scanning of this directory stops at the first failing entry, because one failing entry
        ' is enough to list the directory.
        Dim entries As String() = System.IO.Directory.GetFileSystemEntries(dirname)
        Dim entry As String
        For Each entry In entries
            If Not CheckIfSaveSuccess(entry, skipFilesWithLimits, False, "saved") Then
                retList.Add(dirname)
                Exit For
            End If
        Next entry

        If recurse Then
            Dim dirs As String() = System.IO.Directory.GetDirectories(dirname)
            If Not dirs Is Nothing AndAlso dirs.Length > 0 Then
                Dim sdir As String
                For Each sdir In dirs
                    retList.AddRange(CollectReadOnlyFiles(sdir, True, skipFilesWithLimits, False, fswitch)) 'cause it to recurse
                Next
            End If
        End If

        If Not retList Is Nothing AndAlso retList.Count > 0 Then
            ' With save set and something found, OverwriteForm shows the deduplicated directory
            ' list. Cancel, or any result other than Yes, returns the list. On Yes the scan is
            ' repeated with skipFilesWithLimits set to True, its result is discarded, and the
            ' method returns an empty list.
            If save Then
                SortAndRemoveDuplicates(retList)
                Dim btnStr As String() = {"Overwrite", "", "Cancel"}
                Dim btns As New ActivationOptions(btnStr)
                Dim messages As String() = BuildReadOnlyDirectoriesMessageLines(retList, fswitch)
                Dim q As New OverwriteForm(messages(0), messages(1), retList, "Save Changes?", btns)
                Dim dr As DialogResult = q.ShowDialog()
                ' The form is disposed before its result is examined, and only the DialogResult
                ' value is used afterwards.
                q.Dispose()

                Select Case dr
                    Case DialogResult.Cancel
                        Return retList
                    Case DialogResult.Yes
                    Case Else
                        Return retList
                End Select
                CollectReadOnlyFiles(dirname, recurse, True, False, "save")
                retList.Clear()
            End If
        End If

        Return retList

    End Function

    ''' <summary>
    ''' Copies over any existing destination, but only when the source exists and CheckIfSaveSuccess
    ''' accepts the destination. Otherwise it returns False without copying. Exceptions from
    ''' File.Copy itself are not caught here.
    ''' </summary>
    Friend Shared Function TryCopyFile(ByVal srcFileName As String, ByVal destFileName As String, Optional ByVal skipFilesWithLimits As Boolean = False, Optional ByVal doSaveCheck As Boolean = True) As Boolean
        If Not srcFileName Is Nothing AndAlso Not (srcFileName.Trim = "") AndAlso System.IO.File.Exists(srcFileName) Then
            If CheckIfSaveSuccess(destFileName, skipFilesWithLimits, doSaveCheck, "saved") Then
                System.IO.File.Copy(srcFileName, destFileName, True)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Like TryCopyFile, but CheckIfSaveSuccessWithConfirmation may ask the user. Yes copies the
    ''' file, Cancel is passed back, and No or any other answer gives No. When the source is
    ''' Nothing, blank or missing, no Return is reached and the function yields the enum's default
    ''' value, DialogResult.None.
    ''' </summary>
    Friend Shared Function CopyFileWithPrompt(ByVal srcFileName As String, ByVal destFileName As String, Optional ByVal skipFilesWithLimits As Boolean = False, Optional ByVal doSaveCheck As Boolean = True) As DialogResult
        If Not srcFileName Is Nothing AndAlso Not (srcFileName.Trim = "") AndAlso System.IO.File.Exists(srcFileName) Then
            Select Case CheckIfSaveSuccessWithConfirmation(destFileName, skipFilesWithLimits, doSaveCheck, "saved")
                Case DialogResult.Yes
                    System.IO.File.Copy(srcFileName, destFileName, True)
                    Return DialogResult.Yes
                Case DialogResult.No
                    Return DialogResult.No
                Case DialogResult.Cancel
                    Return DialogResult.Cancel
                Case Else
                    Return DialogResult.No
            End Select
        End If
    End Function

    ''' <summary>
    ''' Returns True for a blank or nonexistent file. An existing file is deleted only after
    ''' CheckIfSaveSuccess passes it with the action word "deleted"; otherwise the function returns
    ''' False and the file stays.
    ''' </summary>
    Friend Shared Function TryDeleteFile(ByVal fileName As String, Optional ByVal skipFilesWithLimits As Boolean = False, Optional ByVal doSaveCheck As Boolean = True) As Boolean
        If fileName Is Nothing OrElse fileName.Trim = "" OrElse Not System.IO.File.Exists(fileName) Then
            Return True 'Nothing to remove
        End If
        If (CheckIfSaveSuccess(fileName, skipFilesWithLimits, doSaveCheck, "deleted")) Then
            System.IO.File.Delete(fileName)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both ends must pass: the destination is checked as a file to be saved and the source as a
    ''' file to be deleted, because a move writes one and removes the other. File.Move does not
    ''' overwrite and throws when the destination exists. RenameFileToOldBackup checks for an
    ''' existing name before calling this.
    ''' </summary>
    Friend Shared Function TryMoveFile(ByVal srcFileName As String, ByVal destFileName As String, Optional ByVal skipFilesWithLimits As Boolean = False, Optional ByVal doSaveCheck As Boolean = True) As Boolean
        If Not srcFileName Is Nothing AndAlso Not (srcFileName.Trim = "") AndAlso System.IO.File.Exists(srcFileName) Then
            If CheckIfSaveSuccess(destFileName, skipFilesWithLimits, doSaveCheck, "saved") Then
                If CheckIfSaveSuccess(srcFileName, skipFilesWithLimits, doSaveCheck, "deleted") Then
                    System.IO.File.Move(srcFileName, destFileName)
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Candidate names are tried with x from 0 to 50, which is 51 names, so "site.config" ends the
    ''' search at "site.config50.old". A name that already exists moves on to the next number. A
    ''' free name whose move is refused ends the search with Nothing instead. Exceptions while
    ''' checking or moving are ignored and the next number is tried. Running out of numbers writes
    ''' an error to the event log and returns Nothing.
    ''' </summary>
    Friend Shared Function RenameFileToOldBackup(ByVal fname As String, Optional ByVal skipFilesWithLimits As Boolean = False, Optional ByVal doSaveCheck As Boolean = True) As String 'If fname filename is there rename it to fname.old. Repeated calls use fname1.old, fname2.old etc

        If fname Is Nothing OrElse fname.Trim = "" Or Not System.IO.File.Exists(fname) Then
            Return Nothing
        End If

        Dim x As Integer = 0
        While True
            Dim newname As String
            If x = 0 Then
                newname = fname & ".old"
            Else
                newname = fname & x.ToString() & ".old"
            End If

            Try
                If Not System.IO.File.Exists(newname) Then
                    If TryMoveFile(fname, newname, skipFilesWithLimits, doSaveCheck) Then
                        Return newname
                    End If
                    Return Nothing
                End If
            Catch
            End Try
            x += 1
            If x > 50 Then 'Try only fifty times for not to switch the disc on and off
                DesignerUtilities.WriteEventLog("DeploymentTools.vb:RenameSafeClass: backup count for " & fname & " exceeded; file not renamed", "", "DeploymentTools:RenameFileToOld()", Nothing, EventLogEntryType.Error)
                Return Nothing
            End If
        End While
    End Function

End Class
End Namespace
