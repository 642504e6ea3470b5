' Models one data panel of a page: its table or query binding, panel type, layout settings, and
' the collections of field values, labels, filters, searches, buttons, page and grand totals and
' child tables. One family of Create methods mostly names new items through the parent page. The
' other registers items already found on the page, and most of those pass a request for another
' table alias up to the parent record. Each Create method raises _initializing, so nested setters
' show no InitializingCheck warning, and restores it in Finally. Counters hand out Index values,
' and the NeedTo and rebuild properties read pending action types.
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports GalvaVik.Designer.PanelTemplate
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.DesignerUI.PageBuilder.FilterInfo
Imports GalvaVik.DesignerUI.PageBuilder.HTMLEditor

Namespace DesignerUI.PageBuilder

    Public Class RecordInfo
        Inherits BaseDataInfo

        ''' <summary>
        ''' Layout of field values relative to their labels. Unknown is the not-yet-set state: the
        ''' first value FieldValueFormat receives over it becomes the recorded original.
        ''' </summary>
        Public Enum FieldValueOrientationType
            Unknown
            SideBySide
            AboveAndBelowVertical
            AboveAndBelowHorizontal
            SingleCell
        End Enum

        ''' <summary>
        ''' Has the same members as FieldValueOrientationType but is a separate type used for
        ''' filters. FilterFormat treats Unknown as not yet set in the same way.
        ''' </summary>
        Public Enum FilterOrientationType
            Unknown
            SideBySide
            AboveAndBelowVertical
            AboveAndBelowHorizontal
            SingleCell
        End Enum

        ''' <summary>
        ''' One list per kind of child item. Each list holds the matching Info objects whose
        ''' _parentRecord is this record. Each is created empty in the constructor and is searched
        ''' linearly by the Get overloads in list order.
        ''' </summary>
        Private _fieldValues As ArrayList
        Private _fieldLabels As ArrayList
        Private _filters As ArrayList
        Private _searches As ArrayList
        Private _buttons As ArrayList
        Private _pageTotals As ArrayList
        Private _grandTotals As ArrayList
        Private _childTables As ArrayList

        ''' <summary>
        ''' Next Index value to stamp on an item of each kind. Every Create call assigns the current
        ''' value and then adds one, even when it reuses an existing item, so a reused item moves to
        ''' the end of the order. PrepareForWizard resets all of these except the child table
        ''' counter.
        ''' </summary>
        Private _lastFieldValueIndex As Long
        Private _lastFieldLabelIndex As Long
        Private _lastFilterIndex As Long
        Private _lastSearchIndex As Long
        Private _lastButtonIndex As Long
        Private _lastPageTotalsIndex As Long
        Private _lastGrandTotalsIndex As Long
        Private _lastChildTableIndex As Long

        Private _startingID As String
        ''' <summary>
        ''' Neither ID setter marks the record dirty. Both run InitializingCheck, which as defined
        ''' here can only show a warning, so the assignment always goes ahead.
        ''' </summary>
        Public Property StartingID() As String
            Get
                Return _startingID
            End Get
            Set(ByVal Value As String)
                If InitializingCheck("Set StartingID") = False Then
                    Exit Property
                End If
                _startingID = Value
                ' Keeps start at or below end using VB string ordering, not numbers. With start
                ' "B" and end "C", assigning "D" here also moves the end to "D".
                If _endingID < _startingID Then
                    _endingID = _startingID
                End If
            End Set
        End Property

        Private _endingID As String
        Public Property EndingID() As String
            Get
                Return _endingID
            End Get
            Set(ByVal Value As String)
                If InitializingCheck("Set EndingID") = False Then
                    Exit Property
                End If
                _endingID = Value
                ' Mirror of the StartingID rule: lowering the end below the start pulls the start
                ' down. With start "B", assigning "A" here makes both IDs "A".
                If _endingID < _startingID Then
                    _startingID = _endingID
                End If
            End Set
        End Property

        Private _aboveTableFilterButtonName As String
        Public Property AboveTableFilterButtonName() As String
            Get
                Return _aboveTableFilterButtonName
            End Get
            Set(ByVal Value As String)
                If InitializingCheck("Set AboveTableFilterButtonName") = False Then
                    Exit Property
                End If
                _aboveTableFilterButtonName = Value
            End Set
        End Property

        ''' <summary>
        ''' Assigned only by the constructor. Used for name generation, for the master dictionary,
        ''' and for its Initializing flag inside InitializingCheck.
        ''' </summary>
        Private _parentPage As PageInfo
        Public ReadOnly Property ParentPage() As PageInfo
            Get
                Return _parentPage
            End Get
        End Property

        ''' <summary>
        ''' Counts page totals still considered present. With checkSelection, a total counts when it
        ''' has no Item or its Item is not selected, directly or indirectly. Without checkSelection,
        ''' the pending action decides: None, Create and Move count, while Delete and any other
        ''' action do not. So three totals with one marked Delete give 2.
        ''' </summary>
        Public Function HowManyPageTotalsRemain(ByVal checkSelection As Boolean) As Integer
            Dim count As Integer = 0
            Dim pageTotal As PageTotalInfo

            For Each pageTotal In _pageTotals
                If checkSelection Then
                    If IsNothing(pageTotal.Item) OrElse pageTotal.Item.IsSelectedIndirectly = False Then
                        count += 1
                    End If
                Else
                    Select Case pageTotal.GetActionType
                        Case BaseInfo.ActionType.None, BaseInfo.ActionType.Create, BaseInfo.ActionType.Move
                            count += 1
                        Case Else
                    End Select
                End If
            Next
            Return count
        End Function

        ''' <summary>
        ''' Uses the same two counting rules as HowManyPageTotalsRemain, applied to the grand totals
        ''' list instead.
        ''' </summary>
        Public Function HowManyGrandTotalsRemain(ByVal checkSelection As Boolean) As Integer
            Dim count As Integer = 0
            Dim grandTotal As GrandTotalInfo

            For Each grandTotal In _grandTotals
                If checkSelection Then
                    If IsNothing(grandTotal.Item) OrElse grandTotal.Item.IsSelectedIndirectly = False Then
                        count += 1
                    End If
                Else
                    Select Case grandTotal.GetActionType
                        Case BaseInfo.ActionType.None, BaseInfo.ActionType.Create, BaseInfo.ActionType.Move
                            count += 1
                        Case Else
                    End Select
                End If
            Next
            Return count
        End Function

        ''' <summary>
        ''' Overrides the base answer with True for every record.
        ''' </summary>
        Public Overrides Function IsARecord() As Boolean
            Return True
        End Function

        Private _template As PanelTemplate = Nothing
        ''' <summary>
        ''' Built on first read from the current PanelType and PanelPath, with an empty description,
        ''' and then cached. Later changes to either property are therefore not reflected in the
        ''' returned template.
        ''' </summary>
        Public ReadOnly Property Template() As PanelTemplate
            Get
                If IsNothing(_template) Then
                    _template = New PanelTemplate
                    _template.PanelType = PanelType
                    _template.Description = ""
                    _template.FilePath = PanelPath
                End If
                Return _template
            End Get
        End Property

        ''' <summary>
        ''' Shows a modal OK/Cancel warning naming functionName only when the page is not exempt, no
        ''' earlier Cancel has suppressed warnings, and neither this record nor its parent page is
        ''' initializing. Inside every Create method _initializing is True, so no dialog appears
        ''' there. Every path returns True, so the guarded assignment that follows always runs after
        ''' the dialog closes.
        ''' </summary>
        Public Overrides Function InitializingCheck(ByVal functionName As String) As Boolean
            If PageInfo._exempt = False AndAlso _suppressWarning = False AndAlso _
                                _initializing = False AndAlso _
                                    ParentPage.Initializing = False Then
                ' Cancel turns the warning off for this record only, for all later calls. OK
                ' leaves it on, so the next guarded call warns again.
                If MessageBox.Show("You cannot and should not call the " & functionName & " function/property from your area of code.", "Invalid Function Call", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                    _suppressWarning = True
                End If
            End If
            Return True
        End Function

        Private _queryDef As QueryDefinition
        Public Property QueryDef() As QueryDefinition
            Get
                Return _queryDef
            End Get
            Set(ByVal Value As QueryDefinition)
                ' IsNot compares references. Assigning a different but equivalent definition
                ' object therefore still marks the record dirty, while reassigning the same object
                ' does not.
                If _queryDef IsNot Value Then
                    SetIsDirty()
                End If
                _queryDef = Value
            End Set
        End Property

        Private _dataSource As String
        Public Property DataSource() As String
            Get
                Return _dataSource
            End Get
            Set(ByVal Value As String)
                ' VB string inequality treats Nothing and "" as equal. Replacing Nothing with ""
                ' here, or in the other string setters that follow this pattern, does not mark the
                ' record dirty.
                If _dataSource <> Value Then
                    SetIsDirty()
                End If
                _dataSource = Value
            End Set
        End Property

        Private _dataSourceArg As String
        Public Property DataSourceArg() As String
            Get
                Return _dataSourceArg
            End Get
            Set(ByVal Value As String)
                If _dataSourceArg <> Value Then
                    SetIsDirty()
                End If
                _dataSourceArg = Value
            End Set
        End Property

        Private _templateName As String
        Public Property TemplateName() As String
            Get
                Return _templateName
            End Get
            Set(ByVal Value As String)
                If InitializingCheck("Set TemplateName") = False Then
                    Exit Property
                End If
                _templateName = Value
            End Set
        End Property

        ''' <summary>
        ''' Filled from the component definition during construction. Neither this setter nor the
        ''' InsideItemTemplate setter marks the record dirty or runs InitializingCheck.
        ''' </summary>
        Private _insideControl As String
        Public Property InsideControl() As String
            Get
                Return _insideControl
            End Get
            Set(ByVal Value As String)
                _insideControl = Value
            End Set
        End Property

        Private _insideItemTemplate As Boolean
        Public Property InsideItemTemplate() As Boolean
            Get
                Return _insideItemTemplate
            End Get
            Set(ByVal Value As Boolean)
                _insideItemTemplate = Value
            End Set
        End Property

        Private _defaultSortOrder As String
        Public Property DefaultSortOrder() As String
            Get
                Return _defaultSortOrder
            End Get
            Set(ByVal Value As String)
                If _defaultSortOrder <> Value Then
                    SetIsDirty()
                End If
                _defaultSortOrder = Value
            End Set
        End Property

        ''' <summary>
        ''' Set by either conversion method. Only the constructor sets it back to False.
        ''' </summary>
        Private _wasConvertedToOrFromQuery As Boolean = False
        Public ReadOnly Property WasConvertedToOrFromQuery() As Boolean
            Get
                Return _wasConvertedToOrFromQuery
            End Get
        End Property

        ''' <summary>
        ''' Rebinds the panel from table tablename to query queryname. The record and every item
        ''' whose alias equals tablename get the alias replaced, their field names qualified with
        ''' the table name, and ForceBinding set, which NeedToBindFields later reports. Example:
        ''' alias "Orders" with field "Total" becomes alias "OrdersQuery" with field "Orders.Total".
        ''' Child tables are not touched. The function declares no return type and returns nothing.
        ''' </summary>
        Public Function ConvertTableToQuery(ByVal tablename As String, ByVal queryname As String)
            ' Saved so the Finally block restores the caller's state. Raising _initializing keeps
            ' the property setters below from showing the InitializingCheck dialog. An exception
            ' part way through leaves the items already processed rewritten.
            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                _wasConvertedToOrFromQuery = True

                ' The record's own alias switches only when it matched the table. Items are still
                ' checked one by one either way, so items bound to tablename are rebound even if
                ' the record is not.
                If TableAlias = tablename Then
                    TableAlias = queryname
                    ForceBinding = True
                End If

                Dim fieldValue As FieldValueInfo
                For Each fieldValue In _fieldValues
                    If fieldValue.TableAlias = tablename Then
                        If fieldValue.FieldName <> "" Then
                            ' The old alias is read here, before the next step replaces it, so the
                            ' qualifier is the table name. An empty field name stays empty.
                            fieldValue.FieldName = fieldValue.TableAlias & "." & fieldValue.FieldName
                        End If
                        If fieldValue.TableAlias <> "" Then
                            fieldValue.TableAlias = queryname
                        End If
                        fieldValue.ForceBinding = True
                    End If
                Next

                Dim fieldLabel As FieldLabelInfo
                For Each fieldLabel In _fieldLabels
                    If fieldLabel.TableAlias = tablename Then
                        If fieldLabel.FieldName <> "" Then
                            fieldLabel.FieldName = fieldLabel.TableAlias & "." & fieldLabel.FieldName
                        End If
                        If fieldLabel.TableAlias <> "" Then
                            fieldLabel.TableAlias = queryname
                        End If
                        fieldLabel.ForceBinding = True
                    End If
                Next

                Dim filter As FilterInfo
                For Each filter In _filters
                    If filter.TableAlias = tablename Then
                        If filter.FieldName <> "" Then
                            filter.FieldName = filter.TableAlias & "." & filter.FieldName
                        End If
                        If filter.TableAlias <> "" Then
                            filter.TableAlias = queryname
                        End If
                        filter.ForceBinding = True
                    End If
                Next

                ' Buttons carry no field name, so only their alias and binding flag change.
                Dim button As ButtonInfo
                For Each button In _buttons
                    If button.TableAlias = tablename Then
                        If button.TableAlias <> "" Then
                            button.TableAlias = queryname
                        End If
                        button.ForceBinding = True
                    End If
                Next

                Dim search As SearchInfo
                For Each search In _searches
                    If search.TableAlias = tablename Then
                        Dim ii As Integer
                        ' Each non-empty element of Fields gets the table name and a dot in front,
                        ' for example "Name" becomes "Orders.Name". Empty elements are left as
                        ' they are.
                        For ii = 0 To search.Fields.Length - 1
                            If search.Fields(ii) <> "" Then
                                search.Fields(ii) = tablename & "." & search.Fields(ii)
                            End If
                        Next ii
                        If search.TableAlias <> "" Then
                            search.TableAlias = queryname
                        End If
                        search.ForceBinding = True
                    End If
                Next

                Dim pageTotal As PageTotalInfo
                For Each pageTotal In _pageTotals
                    If pageTotal.TableAlias = tablename Then
                        If pageTotal.FieldName <> "" Then
                            pageTotal.FieldName = pageTotal.TableAlias & "." & pageTotal.FieldName
                        End If
                        If pageTotal.TableAlias <> "" Then
                            pageTotal.TableAlias = queryname
                        End If
                        pageTotal.ForceBinding = True
                    End If
                Next

                Dim grandTotal As GrandTotalInfo
                For Each grandTotal In _grandTotals
                    If grandTotal.TableAlias = tablename Then
                        If grandTotal.FieldName <> "" Then
                            grandTotal.FieldName = grandTotal.TableAlias & "." & grandTotal.FieldName
                        End If
                        If grandTotal.TableAlias <> "" Then
                            grandTotal.TableAlias = queryname
                        End If
                        grandTotal.ForceBinding = True
                    End If
                Next
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Reverses ConvertTableToQuery. Only items bound to queryname whose field starts with
        ''' tablename plus a dot move back. "Orders.Total" on "OrdersQuery" becomes "Total" on
        ''' "Orders", while a query-only field such as "Extra" stays on the query. Reverted items
        ''' get ForceBinding set. The record's own alias returns to the table only if it currently
        ''' names the query.
        ''' </summary>
        Public Function ConvertQueryToTable(ByVal tablename As String, ByVal queryname As String)
            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                _wasConvertedToOrFromQuery = True

                If TableAlias = queryname Then
                    TableAlias = tablename
                    ForceBinding = True
                End If

                Dim fieldValue As FieldValueInfo
                For Each fieldValue In _fieldValues
                    If fieldValue.TableAlias = queryname AndAlso _
                                fieldValue.FieldName.StartsWith(tablename & ".") _
                    Then
                        If fieldValue.FieldName <> "" Then
                            ' Substring drops exactly the prefix length. For tablename "Orders"
                            ' the prefix "Orders." has 7 characters, so "Orders.Total" gives
                            ' "Total".
                            fieldValue.FieldName = fieldValue.FieldName.Substring((tablename & ".").Length)
                        End If
                        If fieldValue.TableAlias <> "" Then
                            fieldValue.TableAlias = tablename
                        End If
                        fieldValue.ForceBinding = True
                    End If
                Next

                Dim fieldLabel As FieldLabelInfo
                For Each fieldLabel In _fieldLabels
                    If fieldLabel.TableAlias = queryname AndAlso _
                                fieldLabel.FieldName.StartsWith(tablename & ".") _
                    Then
                        If fieldLabel.FieldName <> "" Then
                            fieldLabel.FieldName = fieldLabel.FieldName.Substring((tablename & ".").Length)
                        End If
                        If fieldLabel.TableAlias <> "" Then
                            fieldLabel.TableAlias = tablename
                        End If
                        fieldLabel.ForceBinding = True
                    End If
                Next

                Dim filter As FilterInfo
                For Each filter In _filters
                    If filter.TableAlias = queryname AndAlso _
                                filter.FieldName.StartsWith(tablename & ".") _
                    Then
                        If filter.FieldName <> "" Then
                            filter.FieldName = filter.FieldName.Substring((tablename & ".").Length)
                        End If
                        If filter.TableAlias <> "" Then
                            filter.TableAlias = tablename
                        End If
                        filter.ForceBinding = True
                    End If
                Next

                Dim button As ButtonInfo
                For Each button In _buttons
                    ' Buttons move back on the alias test alone, since they have no field name to
                    ' check for the prefix.
                    If button.TableAlias = queryname Then
                        If button.TableAlias <> "" Then
                            button.TableAlias = tablename
                        End If
                        button.ForceBinding = True
                    End If
                Next

                Dim search As SearchInfo
                For Each search In _searches
                    ' Every search bound to the query moves to the table. Only fields that carry
                    ' the table prefix are stripped, and any other field keeps its text unchanged.
                    If search.TableAlias = queryname Then
                        Dim ii As Integer
                        For ii = 0 To search.Fields.Length - 1
                            If search.Fields(ii).StartsWith(tablename & ".") Then
                                If search.Fields(ii) <> "" Then
                                    search.Fields(ii) = search.Fields(ii).Substring((tablename & ".").Length)
                                End If
                            End If
                        Next ii
                        If search.TableAlias <> "" Then
                            search.TableAlias = tablename
                        End If
                        search.ForceBinding = True
                    End If
                Next

                Dim pageTotal As PageTotalInfo
                For Each pageTotal In _pageTotals
                    If pageTotal.TableAlias = queryname AndAlso _
                                pageTotal.FieldName.StartsWith(tablename & ".") _
                    Then
                        If pageTotal.FieldName <> "" Then
                            pageTotal.FieldName = pageTotal.FieldName.Substring((tablename & ".").Length)
                        End If
                        If pageTotal.TableAlias <> "" Then
                            pageTotal.TableAlias = tablename
                        End If
                        pageTotal.ForceBinding = True
                    End If
                Next

                Dim grandTotal As GrandTotalInfo
                For Each grandTotal In _grandTotals
                    If grandTotal.TableAlias = queryname AndAlso _
                                grandTotal.FieldName.StartsWith(tablename & ".") _
                    Then
                        If grandTotal.FieldName <> "" Then
                            grandTotal.FieldName = grandTotal.FieldName.Substring((tablename & ".").Length)
                        End If
                        If grandTotal.TableAlias <> "" Then
                            grandTotal.TableAlias = tablename
                        End If
                        grandTotal.ForceBinding = True
                    End If
                Next
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        Private _secondarySortOrder As String
        Public Property SecondarySortOrder() As String
            Get
                Return _secondarySortOrder
            End Get
            Set(ByVal Value As String)
                If _secondarySortOrder <> Value Then
                    SetIsDirty()
                End If
                _secondarySortOrder = Value
            End Set
        End Property

        Private _panelType As String = ""
        Public Property PanelType() As String
            Get
                Return _panelType
            End Get
            Set(ByVal Value As String)
                ' After construction, assignments are mostly one-shot. The current type names and
                ' "" take effect only while the stored type is empty. "Information Display" always
                ' overwrites. Any other text throws ArgumentException. The constructor writes the
                ' field directly and so bypasses these rules.
                Select Case Value
                    ' Legacy type names are stored only into an empty slot, and every assignment
                    ' of one is written to the event log as informational, whether or not it is
                    ' stored.
                    Case "View Multiple Records"

                        'This is the only time this old panel type should be set
                        If _panelType = "" Then
                            _panelType = Value
                        End If

                        DesignerUtilities.WriteEventLog( _
                            "Unexpected panel type " & Value, _
                            "Path:" & PanelPath, _
                            "PageInfo.RecordInfo.PanelType", _
                            Nothing, _
                            EventLogEntryType.Information _
                        )

                    Case "View One Record"

                        'This is the only time this old panel type should be set
                        If _panelType = "" Then
                            _panelType = Value
                        End If

                        DesignerUtilities.WriteEventLog( _
                            "Unexpected panel type " & Value, _
                            "Path:" & PanelPath, _
                            "PageInfo.RecordInfo.PanelType", _
                            Nothing, _
                            EventLogEntryType.Information _
                        )

                    ' Because "" is listed, assigning an empty type never throws. While the stored
                    ' type is empty, it simply stays empty.
                    Case "Add One Record", "Edit One Record", "Show One Record", "Show Multiple Records", "Edit Multiple Records", ""
                        If _panelType = "" Then
                            _panelType = Value
                        End If

                    Case "Information Display"
                        _panelType = Value

                    Case Else
                        Throw New ArgumentException("Invalid Panel Type:" & Value)

                End Select
            End Set
        End Property

        Private _tableNameWasChanged As Boolean = False
        Public ReadOnly Property TableNameWasChanged() As Boolean
            Get
                Return _tableNameWasChanged
            End Get
        End Property

        ''' <summary>
        ''' Rebinds the record to tablename. The change flag is raised only when an earlier
        ''' non-empty alias is replaced. On multi-record panels, buttons bound to the old alias
        ''' follow the record. Fields, filters, totals and searches keep their own alias.
        ''' </summary>
        Public Sub SetTableName(ByVal tablename As String)
            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True
                If tablename <> TableAlias Then
                    If TableAlias <> "" Then
                        _tableNameWasChanged = True

                        If CanHaveMultipleRecords Then
                            Dim ii As Integer = 0
                            Dim button As ButtonInfo
                            ' Walks buttons by index from 0 until GetButton finds none, with 9999
                            ' as the upper bound. Each button is compared against the old alias
                            ' still held in TableAlias.
                            While ii <= 9999
                                button = GetButton(ii)
                                If IsNothing(button) Then
                                    'No higher numbered buttons exist
                                    Exit While
                                End If
                                If button.TableAlias = TableAlias Then
                                    button.TableAlias = tablename
                                End If
                                ii += 1
                            End While
                        End If
                    End If
                    ' Assigned last so the loop above can still compare against the old alias.
                    TableAlias = tablename
                End If
            Finally
                _initializing = oldInitializing
            End Try
        End Sub

        Private _titleItem As BaseItem = Nothing
        Public Property TitleItem() As BaseItem
            Get
                Return _titleItem
            End Get
            Set(ByVal Value As BaseItem)
                ' Write-once: the first non-Nothing value sticks and later assignments are
                ' ignored. Assigning Nothing while it is empty leaves it open for a later value.
                If IsNothing(_titleItem) Then
                    _titleItem = Value
                End If
            End Set
        End Property

        Private _titleName As String = ""
        Public Property TitleName() As String
            Get
                Return _titleName
            End Get
            Set(ByVal Value As String)
                ' Write-once: a value is accepted only while the name is still empty, so the first
                ' non-empty value wins.
                If _titleName = "" Then
                    _titleName = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts as the panel type given to the constructor. CanHaveMultipleRecords changes it
        ''' together with PanelType.
        ''' </summary>
        Private _originalPanelType As String
        Public Property OriginalPanelType() As String
            Get
                Return _originalPanelType
            End Get
            Set(ByVal Value As String)
                If InitializingCheck("Set OriginalPanelType") = False Then
                    Exit Property
                End If
                If _originalPanelType <> Value Then
                    SetIsDirty()
                End If
                _originalPanelType = Value
            End Set
        End Property

        ''' <summary>
        ''' Template also reads this path, but only once, when it builds its cached template.
        ''' </summary>
        Private _panelPath As String = ""
        Public Property PanelPath() As String
            Get
                Return _panelPath
            End Get
            Set(ByVal Value As String)
                If _panelPath <> Value Then
                    SetIsDirty()
                End If
                _panelPath = Value
            End Set
        End Property

        Private _foreignKeyName As String = ""
        Public Property ForeignKeyName() As String
            Get
                Return _foreignKeyName
            End Get
            Set(ByVal Value As String)
                If _foreignKeyName <> Value Then
                    SetIsDirty()
                End If
                _foreignKeyName = Value
            End Set
        End Property

        Private _isPlaceHolder As Boolean = False
        Public Property IsPlaceHolder() As Boolean
            Get
                Return _isPlaceHolder
            End Get
            Set(ByVal Value As Boolean)
                If InitializingCheck("Set IsPlaceHolder") = False Then
                    Exit Property
                End If

                _isPlaceHolder = Value
            End Set
        End Property

        ''' <summary>
        ''' Only the two multi-record types count as table panels, and an empty type counts as not a
        ''' table. "Information Display" and the legacy "View" names, which the PanelType setter can
        ''' store, fall to Case Else and throw.
        ''' </summary>
        Public ReadOnly Property IsTablePanel() As Boolean
            Get
                Select Case _panelType
                Case "Add One Record", "Edit One Record", "Show One Record"
                    Return False

                Case "Show Multiple Records", "Edit Multiple Records"
                    Return True

                Case ""
                    Return False

                Case Else
                    Throw New ArgumentException("Invalid Panel Type:" & _panelType)
                End Select
            End Get
        End Property

        Private _numberOfColumns As Integer
        Public Property NumberOfColumns() As Integer
            Get
                Return _numberOfColumns
            End Get
            Set(ByVal Value As Integer)
                _numberOfColumns = Value
            End Set
        End Property

        Private _fieldReorderingSupported As Boolean = True
        Public Property FieldReorderingSupported() As Boolean
            Get
                Return _fieldReorderingSupported
            End Get
            Set(ByVal Value As Boolean)
                If InitializingCheck("Set FieldReorderingSupported") = False Then
                    Exit Property
                End If

                _fieldReorderingSupported = Value
            End Set
        End Property

        Private _fieldValueFormat As FieldValueOrientationType = FieldValueOrientationType.Unknown
        ''' <summary>
        ''' The first assignment over Unknown becomes the baseline in _originalFieldValueFormat
        ''' without marking dirty. After that, the record is marked dirty when the value moves away
        ''' from the baseline. With baseline SideBySide, setting SingleCell marks it dirty, and
        ''' setting SideBySide again makes no further call. Unlike FilterFormat, this setter runs no
        ''' InitializingCheck.
        ''' </summary>
        Public Property FieldValueFormat() As FieldValueOrientationType
            Get
                Return _fieldValueFormat
            End Get
            Set(ByVal Value As FieldValueOrientationType)
                If _fieldValueFormat = FieldValueOrientationType.Unknown Then
                    _originalFieldValueFormat = Value
                ElseIf _fieldValueFormat = _originalFieldValueFormat Then
                    SetIsDirty()
                End If
                _fieldValueFormat = Value
            End Set
        End Property

        Private _originalFieldValueFormat As FieldValueOrientationType = FieldValueOrientationType.Unknown
        ''' <summary>
        ''' Lets setup code replace the baseline captured by FieldValueFormat. This changes which
        ''' later format change counts as leaving the original and marks the record dirty.
        ''' </summary>
        Public Property OriginalFieldValueFormat() As FieldValueOrientationType
            Get
                Return _originalFieldValueFormat
            End Get
            Set(ByVal Value As FieldValueOrientationType)
                If InitializingCheck("Set OriginalFieldValueFormat") = False Then
                    Exit Property
                End If

                _originalFieldValueFormat = Value
            End Set
        End Property

        Private _filterFormat As FilterOrientationType = FilterOrientationType.Unknown
        Public Property FilterFormat() As FilterOrientationType
            Get
                Return _filterFormat
            End Get
            Set(ByVal Value As FilterOrientationType)
                If InitializingCheck("Set FilterFormat") = False Then
                    Exit Property
                End If

                ' Applies the same baseline rule as FieldValueFormat: the first value over Unknown
                ' becomes the original, and moving away from the original marks the record dirty.
                If _filterFormat = FilterOrientationType.Unknown Then
                    _originalFilterFormat = Value
                ElseIf _filterFormat = _originalFilterFormat Then
                    SetIsDirty()
                End If
                _filterFormat = Value
            End Set
        End Property

        Private _originalFilterFormat As FilterOrientationType = FilterOrientationType.Unknown
        Public Property OriginalFilterFormat() As FilterOrientationType
            Get
                Return _originalFilterFormat
            End Get
            Set(ByVal Value As FilterOrientationType)
                If InitializingCheck("Set OriginalFilterFormat") = False Then
                    Exit Property
                End If

                _originalFilterFormat = Value
            End Set
        End Property

        Private _isNewPanel As Boolean = False
        ''' <summary>
        ''' Passed to ParentPage.AddToMasterDictionary by the Create methods that register names,
        ''' and to the filter name generator.
        ''' </summary>
        Public ReadOnly Property IsNewPanel() As Boolean
            Get
                Return _isNewPanel
            End Get
        End Property

        Private _isFirstPanelOnPage As Boolean = False
        Public ReadOnly Property IsFirstPanelOnPage() As Boolean
            Get
                Return _isFirstPanelOnPage
            End Get
        End Property

        Private _tableDefinition As XmlTableDefinition = Nothing
        Public Property TableDefinition() As XmlTableDefinition
            Get
                Return _tableDefinition
            End Get
            Set(ByVal Value As XmlTableDefinition)
                _tableDefinition = Value
            End Set
        End Property

        ''' <summary>
        ''' Fields are assigned directly, bypassing the property setters. Construction therefore
        ''' marks nothing dirty, runs no InitializingCheck, and accepts any panel type text. The end
        ''' ID starts equal to the start ID, the original panel type equals the given type, and
        ''' every counter starts at 0. InsideControl and InsideItemTemplate are read last from the
        ''' component definition cbf.
        ''' </summary>
        Public Sub New( _
                ByRef parentPage As PageInfo, _
                ByVal recordName As String, _
                ByVal panelType As String, _
                ByVal panelPath As String, _
                ByVal QueryDef As QueryDefinition, _
                ByVal startingID As String, _
                ByRef item As BaseItem, _
                ByVal index As Long, _
                ByVal isNewPanel As Boolean, _
                ByVal isFirstPanelOnPage As Boolean, _
                ByVal cbf As ComponentDefinition, _
                Optional ByVal defaultSortOrder As String = "", _
                Optional ByVal secondarySortOrder As String = "")

            MyBase.New(recordName, item, index)

            _parentPage = parentPage
            _panelType = panelType
            _panelPath = panelPath
            _isNewPanel = isNewPanel
            _isFirstPanelOnPage = isFirstPanelOnPage
            _originalPanelType = panelType
            _queryDef = QueryDef
            _dataSource = ""
            _dataSourceArg = ""

            _fieldValues = New ArrayList
            _fieldLabels = New ArrayList
            _filters = New ArrayList
            _searches = New ArrayList
            _buttons = New ArrayList
            _pageTotals = New ArrayList
            _grandTotals = New ArrayList
            _childTables = New ArrayList

            _lastFieldValueIndex = 0
            _lastFieldLabelIndex = 0
            _lastFilterIndex = 0
            _lastSearchIndex = 0
            _lastButtonIndex = 0
            _lastPageTotalsIndex = 0
            _lastGrandTotalsIndex = 0
            _lastChildTableIndex = 0

            _startingID = startingID
            _endingID = startingID
            _defaultSortOrder = defaultSortOrder
            _secondarySortOrder = secondarySortOrder

            _parentRecord = Nothing

            _foreignKeyName = ""
            _canHaveMultipleRecords = False
            _wasConvertedToOrFromQuery = False
            _templateName = ""
            _aboveTableFilterButtonName = ""

            SetInsideControlAndInsideItemTemplate(recordName, cbf)
        End Sub

        ''' <summary>
        ''' Reads two attributes of the compositor named after the record. Without such a
        ''' compositor, both properties keep their defaults. With one, a missing InsideControl
        ''' becomes "", and InsideItemTemplate is True only when its text equals Boolean.TrueString
        ''' ignoring case.
        ''' </summary>
        Private Sub SetInsideControlAndInsideItemTemplate(ByVal recordName As String, ByVal cbf As ComponentDefinition)
            If cbf.IsCompositorExisting(recordName) Then
                Dim recordCompositor As ComponentAttributeGroup = cbf.GetCompositor(recordName)
                If recordCompositor.IsAttributePresent("InsideControl") Then
                    Me.InsideControl = recordCompositor.GetAttribute("InsideControl")
                Else
                    Me.InsideControl = ""
                End If
                If recordCompositor.IsAttributePresent("InsideItemTemplate") Then
                    Dim insideItemTemplate As String = recordCompositor.GetAttribute("InsideItemTemplate")
                    ' Compares invariant upper-case forms, so "true" or "TRUE" give True, while
                    ' "yes" or "1" give False.
                    If StringUtils.InvariantUCase(insideItemTemplate).Equals( _
                                StringUtils.InvariantUCase(Boolean.TrueString)) Then
                        Me.InsideItemTemplate = True
                    Else
                        Me.InsideItemTemplate = False
                    End If
                Else
                    Me.InsideItemTemplate = False
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds or reuses the field value bound to tableAlias and fieldName, for a panel still to
        ''' be generated. An empty alias or field gives Nothing. A new item gets a page-wide name
        ''' derived from the field name and has no Item. In either case the name is registered with
        ''' the page, the binding is reapplied, the next Index is stamped, and the item is marked
        ''' dirty.
        ''' </summary>
        Public Function CreateFieldValue( _
                    ByVal tableAlias As String, _
                    ByVal fieldName As String _
                ) As FieldValueInfo

            If tableAlias = "" OrElse fieldName = "" Then
                Return Nothing
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                'See if there is already a FieldValue
                Dim fieldValue As FieldValueInfo = GetFieldValue(tableAlias, fieldName)

                If IsNothing(fieldValue) Then
                    'If nothing is found , create a FieldValue item
                    fieldValue = New FieldValueInfo( _
                            ParentPage.GetAutoGeneratedFieldValueName(fieldName), _
                            Nothing, _
                            _lastFieldValueIndex _
                        )
                    fieldValue._parentRecord = Me
                    _fieldValues.Add(fieldValue)
                End If

                ' Called on reuse as well as on creation, so calling twice for the same field
                ' passes the same name to the page twice.
                ParentPage.AddToMasterDictionary( _
                    fieldValue.Name, _
                    IsNewPanel _
                )

                'Set the fieldInfo's properties.
                fieldValue.TableAlias = tableAlias
                fieldValue.FieldName = fieldName
                ' Example: with the counter at 2, a value that earlier received Index 0 is moved
                ' to 2, and the counter becomes 3.
                fieldValue.Index = _lastFieldValueIndex

                ' We want to make the next fieldValue at a different index
                ' to accommodate for the empty cells
                _lastFieldValueIndex += 1
                fieldValue.SetIsDirty()

                Return fieldValue
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Label counterpart of the two-argument CreateFieldValue, looked up by alias and field,
        ''' with the name generated by the page for a new label.
        ''' </summary>
        Public Function CreateFieldLabel( _
                    ByVal tableAlias As String, _
                    ByVal fieldName As String, _
                    Optional ByVal isHyperlink As Boolean = False _
                ) As FieldLabelInfo

            If tableAlias = "" OrElse fieldName = "" Then
                Return Nothing
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                Dim fieldLabel As FieldLabelInfo = GetFieldLabel(tableAlias, fieldName)

                If IsNothing(fieldLabel) Then
                    fieldLabel = New FieldLabelInfo( _
                            ParentPage.GetAutoGeneratedFieldLabelName(fieldName), _
                            Nothing, _
                            _lastFieldLabelIndex, _
                            False _
                        )
                    fieldLabel._parentRecord = Me
                    _fieldLabels.Add(fieldLabel)
                End If

                ParentPage.AddToMasterDictionary(fieldLabel.Name, IsNewPanel)

                ' Runs on every call, so reusing a label with the default False overwrites
                ' whatever Hyperlink value it had.
                fieldLabel.Hyperlink = isHyperlink

                fieldLabel.TableAlias = tableAlias
                fieldLabel.FieldName = fieldName
                fieldLabel.Index = _lastFieldLabelIndex

                _lastFieldLabelIndex += 1
                fieldLabel.SetIsDirty()

                Return fieldLabel
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Adds or reuses a filter keyed by alias, field and format, so one field can carry one
        ''' filter per format. The name generator also receives IsNewPanel.
        ''' </summary>
        Public Function CreateFilter( _
                ByVal tableAlias As String, _
                ByVal fieldName As String, _
                ByVal format As FilterInfo.FilterFormatType _
            ) As FilterInfo

            ' An empty binding is allowed only when this record's own Name contains
            ' "PlaceholderFilter". The test is on Me.Name, not on any filter name.
            If tableAlias = "" OrElse fieldName = "" Then
                'Check if it's the place holder filter
                If Me.Name.IndexOf("PlaceholderFilter") < 0 Then
                    Return Nothing
                End If
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                Dim filter As FilterInfo = GetFilter(tableAlias, fieldName, format)
                If IsNothing(filter) Then
                    filter = New FilterInfo( _
                            ParentPage.GetAutoGeneratedFilterName( _
                                fieldName, IsNewPanel _
                            ), _
                            Nothing, _
                            format, _
                            _lastFilterIndex _
                        )
                    filter._parentRecord = Me
                    _filters.Add(filter)
                End If

                ParentPage.AddToMasterDictionary(filter.Name, IsNewPanel)

                filter.TableAlias = tableAlias
                filter.FieldName = fieldName
                filter.Index = _lastFilterIndex

                _lastFilterIndex += 1
                filter.SetIsDirty()

                Return filter
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Unlike the other generating Create methods, empty arguments are not rejected here.
        ''' FieldName is cleared because the searched fields live in Fields, and operator and case
        ''' sensitivity are overwritten on every call.
        ''' </summary>
        Public Function CreateSearch( _
                ByVal tableAlias As String, _
                ByVal fieldNames As Array, _
                ByVal [operator] As String, _
                ByVal isCaseSensitive As Boolean _
            ) As SearchInfo

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                ' GetSearch() returns the first search if any. This path therefore keeps at most
                ' one search per record and rewrites it on reuse, whatever its alias.
                Dim search As SearchInfo = GetSearch()
                If IsNothing(search) Then
                    search = New SearchInfo( _
                            ParentPage.GetAutoGeneratedSearchName(tableAlias), _
                            Nothing, _
                            fieldNames, _
                            [operator], _
                            isCaseSensitive, _
                            _lastSearchIndex _
                        )
                    search._parentRecord = Me
                    _searches.Add(search)
                End If

                ParentPage.AddToMasterDictionary(search.Name, IsNewPanel)

                search.TableAlias = tableAlias
                search.FieldName = ""
                search.Fields = fieldNames
                search.Operator = [operator]
                search.IsCaseSensitive = isCaseSensitive
                search.Index = _lastSearchIndex

                _lastSearchIndex += 1
                search.SetIsDirty()

                Return search
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Keyed by action type, so this path gives a record at most one button per action.
        ''' buttonName only names a new button, and the final True passed to the constructor stands
        ''' where the five-argument overload passes shown.
        ''' </summary>
        Public Function CreateButton(ByVal buttonName As String, ByVal buttonAction As ButtonActionTypes) As ButtonInfo

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                ' A new button inherits the record's current TableAlias, while a reused one keeps
                ' its own. Either way the button is registered, given the next Index, and marked
                ' dirty.
                Dim button As ButtonInfo = GetButton(buttonAction)

                If IsNothing(button) Then
                    button = New ButtonInfo(buttonName, buttonAction, Nothing, _lastButtonIndex, True)
                    button._parentRecord = Me

                    'Sets the table alias for the button
                    button.TableAlias = TableAlias
                    _buttons.Add(button)
                Else
                    button.SetIsDirty()
                End If

                ParentPage.AddToMasterDictionary(button.Name, IsNewPanel)

                button.Index = _lastButtonIndex
                _lastButtonIndex += 1
                button.SetIsDirty()

                Return button
            Finally
                _initializing = oldInitializing
            End Try

        End Function

        ''' <summary>
        ''' Follows the same add-or-reuse steps as the two-argument CreateFieldValue, for page
        ''' totals. Lookup is by alias and field, and a new total's name is generated from the field
        ''' name.
        ''' </summary>
        Public Function CreatePageTotal( _
                ByVal tableAlias As String, _
                ByVal fieldName As String _
            ) As PageTotalInfo

            If tableAlias = "" OrElse fieldName = "" Then
                Return Nothing
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                Dim pageTotal As PageTotalInfo = GetPageTotal(tableAlias, fieldName)

                If IsNothing(pageTotal) Then
                    pageTotal = New PageTotalInfo( _
                            ParentPage.GetAutoGeneratedPageTotalName(fieldName), _
                            Nothing, _
                            _lastPageTotalsIndex _
                        )
                    pageTotal._parentRecord = Me
                    _pageTotals.Add(pageTotal)
                End If

                ParentPage.AddToMasterDictionary(pageTotal.Name, IsNewPanel)

                pageTotal.TableAlias = tableAlias
                pageTotal.FieldName = fieldName
                pageTotal.Index = _lastPageTotalsIndex

                _lastPageTotalsIndex += 1
                pageTotal.SetIsDirty()

                Return pageTotal
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Follows the same add-or-reuse steps as CreatePageTotal, applied to the grand totals list
        ''' and counter.
        ''' </summary>
        Public Function CreateGrandTotal( _
                ByVal tableAlias As String, _
                ByVal fieldName As String _
            ) As GrandTotalInfo

            If tableAlias = "" OrElse fieldName = "" Then
                Return Nothing
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                Dim grandTotal As GrandTotalInfo = GetGrandTotal(tableAlias, fieldName)

                If IsNothing(grandTotal) Then
                    grandTotal = New GrandTotalInfo( _
                            ParentPage.GetAutoGeneratedGrandTotalName(fieldName), _
                            Nothing, _
                            _lastGrandTotalsIndex _
                        )
                    grandTotal._parentRecord = Me
                    _grandTotals.Add(grandTotal)
                End If

                ParentPage.AddToMasterDictionary(grandTotal.Name, IsNewPanel)

                grandTotal.TableAlias = tableAlias
                grandTotal.FieldName = fieldName
                grandTotal.Index = _lastGrandTotalsIndex

                _lastGrandTotalsIndex += 1
                grandTotal.SetIsDirty()

                Return grandTotal
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Keyed by foreign key name, which is passed as both the name and the key of a new child
        ''' table. Unlike the other generating methods, it does not register with the page's master
        ''' dictionary. FieldName is cleared, since a child table binds by alias and key.
        ''' </summary>
        Public Function CreateChildTable( _
                    ByVal foreignKeyName As String, _
                    ByVal tableAlias As String _
                ) As ChildTableInfo

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                'Doesn't check for invalid tableAlias ...

                Dim childTable As ChildTableInfo = GetChildTable(foreignKeyName)
                If IsNothing(childTable) Then
                    childTable = New ChildTableInfo( _
                            foreignKeyName, _
                            foreignKeyName, _
                            Nothing, _
                            _lastChildTableIndex _
                        )
                    childTable._parentRecord = Me
                    _childTables.Add(childTable)
                End If

                childTable.TableAlias = tableAlias
                childTable.FieldName = ""
                childTable.Index = _lastChildTableIndex

                _lastChildTableIndex += 1
                childTable.SetIsDirty()

                Return childTable
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Returns False as soon as one field value already on the panel, with action None, Delete
        ''' or Move, is bound to both an alias and a field. Otherwise it returns True, including for
        ''' an empty list or when every value is pending Create. Example: one Move value bound to
        ''' Orders.Total gives False.
        ''' </summary>
        Public ReadOnly Property FieldCreationRequiresPanelRebuild() As Boolean
            Get
                Dim baseFieldInfo As BaseDataInfo
                For Each baseFieldInfo In _fieldValues
                    Select Case baseFieldInfo.GetActionType
                        Case BaseInfo.ActionType.None, BaseInfo.ActionType.Delete, BaseInfo.ActionType.Move
                            If baseFieldInfo.TableAlias <> "" AndAlso baseFieldInfo.FieldName <> "" Then
                                Return False
                            End If
                        Case Else
                    End Select
                Next
                Return True
            End Get
        End Property

        ''' <summary>
        ''' True when any button pending Create still has no Item; False when every such button has
        ''' one, or when none is pending Create.
        ''' </summary>
        Public ReadOnly Property ButtonCreationRequiresPanelRebuild() As Boolean
            Get
                Dim button As ButtonInfo
                For Each button In _buttons
                    If button.GetActionType = BaseInfo.ActionType.Create Then
                        If IsNothing(button.Item) Then
                            Return True
                        End If
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Only the first button with the given action decides. Pending Create with no Item gives
        ''' True, while pending Create with an Item, or any other action, gives False. When no
        ''' button has that action, the answer is True.
        ''' </summary>
        Public ReadOnly Property ButtonCreationRequiresPanelRebuild( _
                ByVal buttonAction As ButtonActionTypes _
            ) As Boolean
            Get
                Dim button As ButtonInfo
                For Each button In _buttons
                    If button.ButtonActionType = buttonAction Then
                        If button.GetActionType = BaseInfo.ActionType.Create Then
                            If IsNothing(button.Item) Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    End If
                Next
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Looks for an existing AboveTable filter. Any one not pending Create that is the
        ''' placeholder, or is bound to both alias and field, gives False. Otherwise the answer is
        ''' True, including when every AboveTable filter is new or there are none.
        ''' </summary>
        Public ReadOnly Property FilterCreationRequiresPanelRebuild() As Boolean
            Get
                Dim filter As FilterInfo
                For Each filter In _filters
                    If filter.GetActionType <> BaseInfo.ActionType.Create Then
                        If filter.Format = FilterInfo.FilterFormatType.AboveTable Then
                            'If it's the placeholder Filter, then there's no need 
                            'to create field above an existing table
                            If filter.Name.IndexOf("PlaceholderFilter") >= 0 Then
                                Return False
                            ElseIf filter.TableAlias <> "" AndAlso _
                                filter.FieldName <> "" _
                            Then
                                Return False
                            End If
                        End If
                    End If
                Next
                Return True
            End Get
        End Property

        ''' <summary>
        ''' True when there is no search yet, or when the search at index 0 is still pending Create.
        ''' Any later searches are not consulted.
        ''' </summary>
        Public ReadOnly Property SearchCreationRequiresPanelRebuild() As Boolean
            Get
                If _searches.Count = 0 OrElse _
                        GetSearch(0).GetActionType = BaseInfo.ActionType.Create _
                Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

        ''' <summary>
        ''' Registers a field value found on an existing panel under its given name. Lookup is by
        ''' name, item is required, and unlike the generating overload the value is not marked
        ''' dirty.
        ''' </summary>
        Public Function CreateFieldValue( _
                    ByVal name As String, _
                    ByVal tableAlias As String, _
                    ByVal fieldName As String, _
                    ByRef item As BaseItem _
                ) As FieldValueInfo

            If tableAlias = "" OrElse fieldName = "" Then
                Return Nothing
            End If

            ' Forwarded with the same arguments. The chain stops at a record whose alias matches,
            ' or gives Nothing at a record without a parent.
            If Me.TableAlias <> tableAlias Then
                If IsNothing(ParentRecord) Then
                    Return Nothing
                End If

                Return ParentRecord.CreateFieldValue(name, tableAlias, fieldName, item)
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                If IsNothing(item) Then
                    ' Thrown inside the Try, so the Finally block still restores _initializing.
                    Throw New Exception("Missing Item")
                End If

                Dim fieldValue As FieldValueInfo = GetFieldValue(name)

                If IsNothing(fieldValue) Then
                    fieldValue = New FieldValueInfo( _
                            name, _
                            item, _
                            _lastFieldValueIndex _
                        )
                    fieldValue._parentRecord = Me
                    _fieldValues.Add(fieldValue)
                End If

                ParentPage.AddToMasterDictionary(fieldValue.Name, IsNewPanel)

                fieldValue.TableAlias = tableAlias
                fieldValue.FieldName = fieldName
                fieldValue.Index = _lastFieldValueIndex

                _lastFieldValueIndex += 1

                ' _initializing is still True at this point, so InitializingCheck shows no dialog
                ' and the value is returned.
                If InitializingCheck("CreateFieldValue") = False Then
                    Return Nothing
                Else
                    Return fieldValue
                End If
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Registers a label found on the page, delegating a foreign alias to ParentRecord like the
        ''' field value overload, with item required.
        ''' </summary>
        Public Function CreateFieldLabel( _
                    ByVal name As String, _
                    ByVal tableAlias As String, _
                    ByVal fieldName As String, _
                    ByRef item As BaseItem, _
                    ByVal hyperlink As Boolean _
                ) As FieldLabelInfo

            If tableAlias = "" OrElse fieldName = "" Then
                Return Nothing
            End If

            If Me.TableAlias <> tableAlias Then
                If IsNothing(ParentRecord) Then
                    Return Nothing
                End If

                Return ParentRecord.CreateFieldLabel(name, tableAlias, fieldName, item, hyperlink)
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                If IsNothing(item) Then
                    Throw New Exception("Missing Item")
                End If

                ' Looked up by alias and field rather than by name, then renamed to name. A reused
                ' label therefore takes the name found on the page, and that name is registered.
                Dim fieldLabel As FieldLabelInfo = GetFieldLabel(tableAlias, fieldName)

                If IsNothing(fieldLabel) Then
                    fieldLabel = New FieldLabelInfo( _
                            name, _
                            item, _
                            _lastFieldLabelIndex, _
                            hyperlink _
                        )
                    fieldLabel._parentRecord = Me
                    _fieldLabels.Add(fieldLabel)
                End If

                fieldLabel.Name = name

                'Set the fieldInfo's properties.
                fieldLabel.TableAlias = tableAlias
                fieldLabel.FieldName = fieldName

                ' Only a True value is applied, so this call never resets an earlier True. The
                ' given item then replaces the label's Item.
                If hyperlink Then
                    fieldLabel._hyperlink = hyperlink
                End If

                fieldLabel.Index = _lastFieldLabelIndex
                If IsNothing(item) = False Then
                    fieldLabel.Item = item
                End If
                ParentPage.AddToMasterDictionary(name, IsNewPanel)

                _lastFieldLabelIndex += 1

                If InitializingCheck("CreateFieldLabel") = False Then
                    Return Nothing
                Else
                    Return fieldLabel
                End If
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Registers a filter found on the page. Unlike the other registering overloads, item is
        ''' not required. A filter is reused by alias, field and format and keeps its existing name.
        ''' </summary>
        Public Function CreateFilter( _
                    ByVal name As String, _
                    ByVal tableAlias As String, _
                    ByVal fieldName As String, _
                    ByVal format As FilterInfo.FilterFormatType, _
                    ByRef item As BaseItem _
                ) As FilterInfo

            If tableAlias = "" OrElse fieldName = "" Then
                If name.IndexOf("PlaceholderFilter") < 0 Then
                    Return Nothing
                End If
            End If

            ' Placeholder exceptions: a name containing "PlaceholderFilter" may have an empty
            ' binding above, and a name starting with it stays on this record whatever its alias.
            If name.StartsWith("PlaceholderFilter") = False AndAlso _
                    Me.TableAlias <> tableAlias _
            Then
                If IsNothing(ParentRecord) Then
                    Return Nothing
                End If

                Return ParentRecord.CreateFilter(name, tableAlias, fieldName, format, item)
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                Dim filter As FilterInfo = GetFilter(tableAlias, fieldName, format)

                If IsNothing(filter) Then
                    filter = New FilterInfo( _
                                name, _
                                item, _
                                format, _
                                _lastFilterIndex _
                            )
                    filter._parentRecord = Me
                    _filters.Add(filter)
                End If

                ParentPage.AddToMasterDictionary(filter.Name, IsNewPanel)

                filter.TableAlias = tableAlias
                filter.FieldName = fieldName
                filter.Index = _lastFilterIndex

                ' A placeholder filter marks the record itself as shown.
                If name.StartsWith("PlaceholderFilter") Then
                    _isShown = True
                End If
                'The code is currently assuming that the ID property of
                'the web item will follow a naming convention which is 
                'GlobalFilterField_0-n. However, this can change in which
                'we need to update the actual filterfield name instead
                'of just relying on the ID to be the same. This value
                'is used when we add a new filterfield.
                _lastFilterIndex += 1

                If InitializingCheck("CreateFilter") = False Then
                    Return Nothing
                Else
                    Return filter
                End If
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Delegates to ParentRecord only when a non-empty alias differs from the record's, so an
        ''' empty alias keeps the search on this record. Operator and case sensitivity reach a
        ''' search only when it is newly constructed.
        ''' </summary>
        Public Function CreateSearch( _
                    ByVal name As String, _
                    ByVal tableAlias As String, _
                    ByVal fieldNames As Array, _
                    ByVal [operator] As String, _
                    ByVal isCaseSensitive As Boolean, _
                    ByRef item As BaseItem _
                ) As SearchInfo

            If Me.TableAlias <> tableAlias AndAlso tableAlias <> "" Then
                If IsNothing(ParentRecord) Then
                    Return Nothing
                End If

                Return ParentRecord.CreateSearch( _
                        name, _
                        tableAlias, _
                        fieldNames, _
                        [operator], _
                        isCaseSensitive, _
                        item _
                )
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                If IsNothing(item) Then
                    Throw New Exception("Missing Item")
                End If

                ' GetSearch(name) returns the first search whatever the name. A record therefore
                ' holds one search, and a call whose name differs from the existing search gets
                ' Nothing back.
                Dim search As SearchInfo = GetSearch(name)
                If IsNothing(search) Then
                    search = New SearchInfo( _
                            name, _
                            item, _
                            fieldNames, _
                            [operator], _
                            isCaseSensitive, _
                            _lastSearchIndex _
                        )
                    search._parentRecord = Me
                    _searches.Add(search)
                ElseIf search.Name <> name Then
                    Return Nothing
                End If

                ParentPage.AddToMasterDictionary(search.Name, IsNewPanel)

                search.TableAlias = tableAlias
                search.FieldName = ""
                search.Fields = fieldNames
                ' The same array is stored as both the current and the original fields. Later
                ' conversions alter Fields through its elements, while this assignment keeps the
                ' recorded original.
                search.OriginalFields = fieldNames
                search.Index = _lastSearchIndex

                search.UpdateShown(False)

                _lastSearchIndex += 1

                If InitializingCheck("Set Search") = False Then
                    Return Nothing
                Else
                    Return search
                End If
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Registers a button found on the page, one per action type. A new button takes the
        ''' record's alias and records shown as WasOriginallyShown. An existing button under a
        ''' different name gives Nothing.
        ''' </summary>
        Public Function CreateButton( _
                ByVal buttonName As String, _
                ByVal buttonAction As ButtonActionTypes, _
                ByRef item As BaseItem, _
                ByVal shown As Boolean, Optional ByVal updateReferenceCount As Boolean = True _
            ) As ButtonInfo

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                Dim button As ButtonInfo = GetButton(buttonAction)

                If IsNothing(button) Then
                    button = New ButtonInfo( _
                            buttonName, _
                            buttonAction, _
                            item, _
                            _lastButtonIndex, _
                            shown _
                        )
                    button._parentRecord = Me

                    'Sets the table alias for the button
                    button.TableAlias = TableAlias
                    _buttons.Add(button)

                    'We should never set it as false because
                    'this is used to track whether the button 
                    'was shown at first, if the button was originally
                    'not shown - we still need to make sure it was originally
                    'shown just in case this button is disabled.
                    button.WasOriginallyShown = shown
                Else
                    'Check basically if this button has been created before
                    If button.Name <> buttonName Then
                        Return Nothing
                    ElseIf button.WasOriginallyShown = False Then
                        'If the button was originally not shown and we now want
                        'to show it, then we have to carry out the shown as true
                        button.WasOriginallyShown = shown
                    End If
                End If

                If shown Then
                    button.Name = buttonName
                End If

                button.Index = _lastButtonIndex
                _lastButtonIndex += 1

                ' Row-level actions also go through the two-argument CreateButton, which finds
                ' this same button, stamps it again, registers it and marks it dirty. With the
                ' counter at 3, Index ends at 4 and the counter at 5. Other actions are registered
                ' only when updateReferenceCount is True.
                Select Case buttonAction
                    Case ButtonActionTypes.RowDeleteButton, ButtonActionTypes.RowEditButton, _
                        ButtonActionTypes.RowNewButton, ButtonActionTypes.RowViewButton

                        CreateButton(buttonName, buttonAction)

                    Case Else
                        If updateReferenceCount Then
                            ParentPage.AddToMasterDictionary(button.Name, IsNewPanel)
                        End If

                End Select
                If InitializingCheck("CreateButton") = False Then
                    Return Nothing
                Else
                    Return button
                End If
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Registering counterpart for page totals: a foreign alias is delegated up, lookup is by
        ''' name, item is required, and the total is not marked dirty.
        ''' </summary>
        Public Function CreatePageTotal( _
                    ByVal name As String, _
                    ByVal tableAlias As String, _
                    ByVal fieldName As String, _
                    ByRef item As BaseItem _
                ) As PageTotalInfo

            If tableAlias = "" OrElse fieldName = "" Then
                Return Nothing
            End If

            If Me.TableAlias <> tableAlias Then
                If IsNothing(ParentRecord) Then
                    Return Nothing
                End If

                Return ParentRecord.CreatePageTotal(name, tableAlias, fieldName, item)
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                If IsNothing(item) Then
                    Throw New Exception("Missing Item")
                End If

                Dim pageTotal As PageTotalInfo = GetPageTotal(name)
                If IsNothing(pageTotal) Then
                    pageTotal = New PageTotalInfo( _
                        name, _
                        item, _
                        _lastPageTotalsIndex _
                    )
                    pageTotal._parentRecord = Me
                    _pageTotals.Add(pageTotal)
                End If
                ParentPage.AddToMasterDictionary(pageTotal.Name, IsNewPanel)

                pageTotal.TableAlias = tableAlias
                pageTotal.FieldName = fieldName
                pageTotal.Index = _lastPageTotalsIndex

                _lastPageTotalsIndex += 1

                If InitializingCheck("CreatePageTotal") = False Then
                    Return Nothing
                Else
                    Return pageTotal
                End If
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Registering counterpart for grand totals, with the same rules as the four-argument
        ''' CreatePageTotal.
        ''' </summary>
        Public Function CreateGrandTotal( _
                    ByVal name As String, _
                    ByVal tableAlias As String, _
                    ByVal fieldName As String, _
                    ByRef item As BaseItem _
                ) As GrandTotalInfo

            If tableAlias = "" OrElse fieldName = "" Then
                Return Nothing
            End If

            If Me.TableAlias <> tableAlias Then
                If IsNothing(ParentRecord) Then
                    Return Nothing
                End If

                Return ParentRecord.CreateGrandTotal(name, tableAlias, fieldName, item)
            End If

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                If IsNothing(item) Then
                    Throw New Exception("Missing Item")
                End If

                Dim grandTotal As GrandTotalInfo = GetGrandTotal(name)
                If IsNothing(grandTotal) Then
                    grandTotal = New GrandTotalInfo( _
                            name, _
                            item, _
                            _lastGrandTotalsIndex _
                        )
                    grandTotal._parentRecord = Me
                    _grandTotals.Add(grandTotal)
                End If
                ParentPage.AddToMasterDictionary(grandTotal.Name, IsNewPanel)

                grandTotal.TableAlias = tableAlias
                grandTotal.FieldName = fieldName
                grandTotal.Index = _lastGrandTotalsIndex

                _lastGrandTotalsIndex += 1

                If InitializingCheck("CreateGrandTotal") = False Then
                    Return Nothing
                Else
                    Return grandTotal
                End If
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        ''' <summary>
        ''' Registering counterpart keyed by foreign key. A new child table gets a temporary
        ''' generated name from the page and is registered. The request is never delegated to the
        ''' parent record, and item may be Nothing.
        ''' </summary>
        Public Function CreateChildTable( _
                    ByVal foreignKeyName As String, _
                    ByVal tableAlias As String, _
                    ByRef item As BaseItem _
                ) As ChildTableInfo

            Dim oldInitializing As Boolean = _initializing

            Try
                _initializing = True

                Dim childTable As ChildTableInfo = GetChildTable(foreignKeyName)
                If IsNothing(childTable) Then
                    childTable = New ChildTableInfo( _
                            ParentPage.GetTemporaryAutoGeneratedName(foreignKeyName), _
                            foreignKeyName, _
                            item, _
                            _lastChildTableIndex _
                        )
                    childTable._parentRecord = Me
                    _childTables.Add(childTable)
                End If
                ParentPage.AddToMasterDictionary(childTable.Name, IsNewPanel)

                childTable.TableAlias = tableAlias
                childTable.FieldName = ""
                childTable.Index = _lastChildTableIndex

                _lastChildTableIndex += 1
                If InitializingCheck("CreateChildTable") = False Then
                    Return Nothing
                Else
                    Return childTable
                End If
            Finally
                _initializing = oldInitializing
            End Try
        End Function

        Private _canHaveMultipleRecords As Boolean
        ''' <summary>
        ''' Changing the flag also requests the matching panel type family: single-record types ask
        ''' for "Edit Multiple Records", and multi-record types ask for "Show One Record". The
        ''' request goes through the PanelType setter, whose one-shot rules decide whether the
        ''' stored type changes, and OriginalPanelType is set alongside. SetTableName reads this
        ''' flag.
        ''' </summary>
        Public Property CanHaveMultipleRecords() As Boolean
            Get
                Return _canHaveMultipleRecords
            End Get
            Set(ByVal Value As Boolean)
                If InitializingCheck("Set CanHaveMultipleRecords") = False Then
                    Exit Property
                End If

                _canHaveMultipleRecords = Value

                If CanHaveMultipleRecords Then
                    Select Case PanelType
                    Case "Add One Record", "Edit One Record", "Show One Record"
                        PanelType = "Edit Multiple Records"
                        OriginalPanelType = "Edit Multiple Records"
                    End Select
                Else
                    Select Case PanelType
                    Case "Show Multiple Records", "Edit Multiple Records"
                        PanelType = "Show One Record"
                        OriginalPanelType = "Show One Record"
                    End Select
                End If
            End Set
        End Property

        ''' <summary>
        ''' Restarts Index numbering at 0 for every kind except child tables. Existing items keep
        ''' their Index values, so items created afterwards can share numbers with them.
        ''' </summary>
        Public Sub PrepareForWizard()
            _lastFieldValueIndex = 0
            _lastFieldLabelIndex = 0
            _lastFilterIndex = 0
            _lastSearchIndex = 0
            _lastButtonIndex = 0
            _lastPageTotalsIndex = 0
            _lastGrandTotalsIndex = 0
        End Sub

        ''' <summary>
        ''' Typed wrapper over the shared alias-and-field lookup. The cast holds because
        ''' _fieldValues only ever receives FieldValueInfo objects.
        ''' </summary>
        Public Function GetFieldValue( _
                    ByVal tableAlias As String, _
                    ByVal fieldName As String _
                ) As FieldValueInfo

            Return CType(BaseDataInfo.GetItem(_fieldValues, tableAlias, fieldName), FieldValueInfo)
        End Function

        Public Function GetFieldValue(ByVal name As String) As FieldValueInfo
            Return CType(BaseInfo.GetItem(_fieldValues, name), FieldValueInfo)
        End Function

        Public Function GetFieldValue(ByVal index As Long) As FieldValueInfo
            Return CType(BaseInfo.GetItem(_fieldValues, index), FieldValueInfo)
        End Function

        ''' <summary>
        ''' Position is taken as an offset from the smallest live Index, so a gap left by a deleted
        ''' value yields Nothing. For example, live indices 3, 4 and 6 give the value at 3 for
        ''' position 0, the value at 4 for 1, and Nothing for 2. An empty list also gives Nothing.
        ''' </summary>
        Public Function GetFieldValueByOrder(ByVal index As Long) As FieldValueInfo
            'We need a way to access the fields in order even if the indices do not correspond 
            'This method will navigate through the fieldValues to get the minimum index.
            'Then it will find the next smallest field-1 values that are not yet deleted

            Dim minIndex As Integer = Integer.MaxValue
            Dim fieldValue As FieldValueInfo
            For Each fieldValue In _fieldValues
                If fieldValue.GetActionType() <> BaseInfo.ActionType.Delete AndAlso fieldValue.Index < minIndex Then
                    minIndex = CInt(fieldValue.Index)
                End If
            Next

            ' Deleted values are skipped in both passes, so they neither set the base nor get
            ' returned.
            For Each fieldValue In _fieldValues
                If fieldValue.GetActionType() <> BaseInfo.ActionType.Delete AndAlso fieldValue.Index = minIndex + index Then
                    Return fieldValue
                End If
            Next

            Return Nothing
        End Function


        Public Function GetFieldLabel(ByVal tableAlias As String, ByVal fieldName As String) As FieldLabelInfo
            Return CType(BaseDataInfo.GetItem(_fieldLabels, tableAlias, fieldName), FieldLabelInfo)
        End Function

        Public Function GetFieldLabel(ByVal name As String) As FieldLabelInfo
            Return CType(BaseInfo.GetItem(_fieldLabels, name), FieldLabelInfo)
        End Function

        Public Function GetFieldLabel(ByVal index As Long) As FieldLabelInfo
            Return CType(BaseInfo.GetItem(_fieldLabels, index), FieldLabelInfo)
        End Function

        ''' <summary>
        ''' Name and format must both match, so a filter with the same name in another format is not
        ''' found.
        ''' </summary>
        Public Function GetFilter(ByVal name As String, ByVal format As FilterInfo.FilterFormatType) As FilterInfo
            Dim filter As FilterInfo
            For Each filter In _filters
                If filter.Format = format Then
                    If filter.Name = name Then
                        Return filter
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the first filter in list order that matches format, alias and field.
        ''' </summary>
        Public Function GetFilter(ByVal tableAlias As String, ByVal fieldName As String, ByVal format As FilterInfo.FilterFormatType) As FilterInfo
            Dim filter As FilterInfo
            For Each filter In _filters
                If filter.Format = format Then
                    If filter.TableAlias = tableAlias AndAlso _
                                filter.FieldName = fieldName _
                    Then
                        Return filter
                    End If
                End If
            Next
            Return Nothing
        End Function

        Public Function GetFilter(ByVal index As Long) As FilterInfo
            Return CType(BaseInfo.GetItem(_filters, index), FilterInfo)
        End Function

        ''' <summary>
        ''' Returns 0 for a missing or empty list.
        ''' </summary>
        Public Function GetFilterCount() As Integer
            If IsNothing(_filters) OrElse _filters.Count < 1 Then
                Return 0
            Else
                Return _filters.Count
            End If
        End Function

        ''' <summary>
        ''' Empties the list outright rather than marking searches as deleted. NeedToAddSearches and
        ''' SearchCreationRequiresPanelRebuild then see no search at all.
        ''' </summary>
        Public Sub DeleteSearch()
            If _searches.Count > 0 Then
                _searches.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Returns the live list, not a copy, so changes made by callers alter this record's
        ''' searches.
        ''' </summary>
        Public Function GetSearches() As ArrayList
            Return _searches
        End Function
        ''' <summary>
        ''' Returns the first search, or Nothing when there is none. CreateSearch relies on this to
        ''' keep one search per record.
        ''' </summary>
        Public Function GetSearch() As SearchInfo
            If _searches.Count = 0 Then
                Return Nothing
            Else
                Return CType(_searches.Item(0), SearchInfo)
            End If
        End Function

        ''' <summary>
        ''' A search with an empty alias matches any alias. The field must equal one element of
        ''' Fields exactly, so after ConvertTableToQuery the plain name "Total" no longer matches
        ''' "Orders.Total".
        ''' </summary>
        Public Function GetSearch(ByVal tableAlias As String, ByVal fieldName As String) As SearchInfo
            If _searches.Count = 0 Then
                Return Nothing
            End If

            Dim search As SearchInfo
            For Each search In _searches
                If search.TableAlias = "" OrElse _
                        search.TableAlias = tableAlias _
                Then
                    If Array.IndexOf(search.Fields, fieldName) >= 0 Then
                        Return search
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' The name is not compared. Any call returns the first search or Nothing, the same as
        ''' GetSearch(), and the registering CreateSearch compares names itself afterwards.
        ''' </summary>
        Public Function GetSearch(ByVal name As String) As SearchInfo
            If _searches.Count = 0 Then
                Return Nothing
            Else
                Return CType(_searches.Item(0), SearchInfo)
            End If
        End Function

        Public Function GetSearch(ByVal index As Long) As SearchInfo
            Return CType(BaseInfo.GetItem(_searches, index), SearchInfo)
        End Function


        ''' <summary>
        ''' Returns the first button whose action type matches. Both CreateButton overloads depend
        ''' on this to keep one button per action.
        ''' </summary>
        Public Function GetButton(ByVal buttonActionType As ButtonActionTypes) As ButtonInfo
            Dim baseButton As BaseInfo
            For Each baseButton In _buttons
                Dim button As ButtonInfo = CType(baseButton, ButtonInfo)
                If button.ButtonActionType = buttonActionType Then
                    Return CType(baseButton, ButtonInfo)
                End If
            Next
            Return Nothing
        End Function

        Public Function GetButton(ByVal tableAlias As String, ByVal fieldName As String) As ButtonInfo
            Return CType(BaseDataInfo.GetItem(_buttons, tableAlias, fieldName), ButtonInfo)
        End Function

        Public Function GetButton(ByVal name As String) As ButtonInfo
            Return CType(BaseInfo.GetItem(_buttons, name), ButtonInfo)
        End Function

        Public Function GetButton(ByVal index As Long) As ButtonInfo
            Return CType(BaseInfo.GetItem(_buttons, index), ButtonInfo)
        End Function


        Public Function GetPageTotal(ByVal tableAlias As String, ByVal fieldName As String) As PageTotalInfo
            Return CType(BaseDataInfo.GetItem(_pageTotals, tableAlias, fieldName), PageTotalInfo)
        End Function

        Public Function GetPageTotal(ByVal name As String) As PageTotalInfo
            Return CType(BaseInfo.GetItem(_pageTotals, name), PageTotalInfo)
        End Function

        Public Function GetPageTotal(ByVal index As Long) As PageTotalInfo
            Return CType(BaseInfo.GetItem(_pageTotals, index), PageTotalInfo)
        End Function


        Public Function GetGrandTotal(ByVal tableAlias As String, ByVal fieldName As String) As GrandTotalInfo
            Return CType(BaseDataInfo.GetItem(_grandTotals, tableAlias, fieldName), GrandTotalInfo)
        End Function

        Public Function GetGrandTotal(ByVal name As String) As GrandTotalInfo
            Return CType(BaseInfo.GetItem(_grandTotals, name), GrandTotalInfo)
        End Function

        Public Function GetGrandTotal(ByVal index As Long) As GrandTotalInfo
            Return CType(BaseInfo.GetItem(_grandTotals, index), GrandTotalInfo)
        End Function

        ''' <summary>
        ''' Matched by ForeignKeyName rather than Name. These differ for child tables made by the
        ''' three-argument CreateChildTable.
        ''' </summary>
        Public Function GetChildTable(ByVal foreignKeyName As String) As ChildTableInfo
            Dim childTable As ChildTableInfo
            For Each childTable In _childTables
                If childTable.ForeignKeyName = foreignKeyName Then
                    Return childTable
                End If
            Next
            Return Nothing
        End Function

        Public Function GetChildTable(ByVal index As Long) As ChildTableInfo
            Return CType(BaseInfo.GetItem(_childTables, index), ChildTableInfo)
        End Function

        ''' <summary>
        ''' True while any field value is pending Create.
        ''' </summary>
        Public ReadOnly Property NeedToAddFields() As Boolean
            Get
                Dim baseFieldValue As BaseDataInfo
                For Each baseFieldValue In _fieldValues
                    If baseFieldValue.GetActionType = BaseInfo.ActionType.Create Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' True while any field value has ForceBinding set, which both conversion methods set on
        ''' each item they rebind.
        ''' </summary>
        Public ReadOnly Property NeedToBindFields() As Boolean
            Get
                Dim baseFieldValue As BaseDataInfo
                For Each baseFieldValue In _fieldValues
                    If baseFieldValue.ForceBinding Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property NeedToAddButtons() As Boolean
            Get
                Dim baseButton As BaseInfo
                For Each baseButton In _buttons
                    If baseButton.GetActionType = BaseInfo.ActionType.Create Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Works like NeedToAddButtons but is limited to filters of the given format.
        ''' </summary>
        Public ReadOnly Property NeedToAddFilters(ByVal format As FilterInfo.FilterFormatType) As Boolean
            Get
                Dim filter As FilterInfo
                For Each filter In _filters
                    If filter.GetActionType = BaseInfo.ActionType.Create Then
                        If filter.Format = format Then
                            Return True
                        End If
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property NeedToAddSearches() As Boolean
            Get
                Dim baseSearch As BaseDataInfo
                For Each baseSearch In _searches
                    If baseSearch.GetActionType = BaseInfo.ActionType.Create Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property


        ''' <summary>
        ''' The page totals check here and the grand totals check below apply the same
        ''' pending-Create test.
        ''' </summary>
        Public ReadOnly Property NeedToAddPageTotals() As Boolean
            Get
                Dim basePageTotal As BaseInfo
                For Each basePageTotal In _pageTotals
                    If basePageTotal.GetActionType = BaseInfo.ActionType.Create Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property NeedToAddGrandTotals() As Boolean
            Get
                Dim baseGrandTotals As BaseInfo
                For Each baseGrandTotals In _grandTotals
                    If baseGrandTotals.GetActionType = BaseInfo.ActionType.Create Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

    End Class

End Namespace
