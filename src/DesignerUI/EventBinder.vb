' This pane edits event bindings between producer and consumer components, each routed through a
' connector, in a DataGrid whose three columns are combo boxes. Loading builds a table from the
' container's own bindings, whose connector is the container's Name plus ".html", and from the
' bindings of every attribute group under it. Saving regroups the rows by connector and writes
' them back through setEventBindingsInSelf and setEventBindingsInCompositor. Each combo box lists
' from its own one-column table, which InitializeDataGridStyles creates on Load and the Update
' methods later refill in place. Hiding or leaving the pane saves, showing it reloads, and changes
' raised by other senders reload it.
Imports GalvaVik.DesignerUI.DataGrid
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

Namespace DesignerUI
Partial Public Class EventBinder
    Inherits BaseBinderPane

    ''' <summary>
    ''' Serves as both the event table's name and the grid table style's MappingName, which DataGrid
    ''' matches by name, so the styles only apply while the two agree.
    ''' </summary>
    Private Const TABLE_NAME As String = "EventBindings"
    Private Const EDIT_COLUMN_NAME As String = "EditColumn"
    Private Const DELETE_COLUMN_NAME As String = "DeleteColumn"
    ''' <summary>
    ''' These column names are also the column styles' MappingName and HeaderText, and they are
    ''' inserted unquoted into the DataTable.Select filter and sort expressions.
    ''' </summary>
    Private Const PRODUCER_COLUMN_NAME As String = "Producer"
    Private Const CONSUMER_COLUMN_NAME As String = "Consumer"
    Private Const CONNECTEDVIA_COLUMN_NAME As String = "Connector"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "DataGrid"
    ''' <summary>
    ''' Columns are added without a type, so they default to String; the table comes back already
    ''' filled and LoadBindings assigns it straight to the grid.
    ''' </summary>
    Private Function CreateEventTable() As DataTable
        Dim dt As New DataTable(TABLE_NAME)
        dt.Columns.Add(New DataColumn(PRODUCER_COLUMN_NAME))
        dt.Columns.Add(New DataColumn(CONSUMER_COLUMN_NAME))
        dt.Columns.Add(New DataColumn(CONNECTEDVIA_COLUMN_NAME))
        PopulateEventsTable(dt)
        Return dt
    End Function

    ''' <summary>
    ''' When Bindings is Nothing the table stays empty, so the grid shows no rows and SaveBindings
    ''' returns before reading it.
    ''' </summary>
    Private Sub PopulateEventsTable(ByVal dt As DataTable)
        If IsNothing(Bindings) Then Return

        Dim cag As ComponentAttributeGroup
        Dim connectorName, defaultConnectorName As String
        Dim eventBinding As ProducerConsumerPair
        Dim eventBindings As ArrayList
        Dim name As String

        'fetch event bindings specific to the container
        name = Bindings.GetSelfAttribute("Name")
        ' A container named "Home" gives "Home.html". The consumer list, connector list, save and
        ' column styles derive the same string, and self rows are only found on save while all of
        ' them agree.
        defaultConnectorName = String.Concat(name, ".html")

        'set default value for connected via column
        dt.Columns(CONNECTEDVIA_COLUMN_NAME).DefaultValue = defaultConnectorName

        'set self level event bindings
        eventBindings = DirectCast(Bindings.GetEventBindingsForSelf(), ArrayList)
        ' DirectCast requires an ArrayList here; another IList type would throw
        ' InvalidCastException rather than convert.
        If eventBindings.Count > 0 Then
            For Each eventBinding In eventBindings
                AddEventRow(dt, eventBinding, defaultConnectorName)
            Next
        End If

        'fetch event bindings for the container's children - the compositors
        For Each cag In Bindings.GetAttributeGroups().Values
            ' Rows from each attribute group are tagged with that group's Name as the connector,
            ' which is the key SaveBindings uses to hand them back to the same compositor.
            eventBindings = DirectCast(cag.GetAllEventBindings(), ArrayList)
            If eventBindings.Count > 0 Then
                connectorName = cag.GetAttribute("Name")
                For Each eventBinding In eventBindings
                    AddEventRow(dt, eventBinding, connectorName)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' The single typed String column is the only column the producer combo box reads.
    ''' </summary>
    Private Function CreateProducerTable() As DataTable
        Dim dt As New DataTable("Producers")
        dt.Columns.Add(New DataColumn("Producer Name", GetType(String)))
        PopulateProducerTable(dt)
        Return dt
    End Function

    Private Sub PopulateProducerTable(ByVal dt As DataTable)
        If IsNothing(Bindings) Then Return

        Dim cag As ComponentAttributeGroup
        Dim cags As IList
        Dim producerName As String
        Dim producers As New ArrayList()
        Dim isProducer As Boolean

        'get event producers of compositor components
        cags = Bindings.SelectCompositors(Nothing)
        ' Only compositors reporting themselves as event producers are listed, so the container
        ' itself never appears as a producer.
        For Each cag In cags
            isProducer = cag.IsEventProducer()
            If isProducer = True Then
                producers.Add(cag.GetAttribute("Name"))
            End If
        Next

        ' ArrayList.Sort uses the default string comparer, giving an alphabetical list; duplicate
        ' names are kept and appear twice.
        producers.Sort()
        For Each producerName In producers
            dt.Rows.Add(New Object() {producerName})
        Next
    End Sub

    Private Function CreateConsumerTable() As DataTable
        Dim dt As New DataTable("Consumers")
        dt.Columns.Add(New DataColumn("Consumer Name", GetType(String)))
        PopulateConsumerTable(dt)
        Return dt
    End Function

    Private Sub PopulateConsumerTable(ByVal dt As DataTable)
        If IsNothing(Bindings) Then Return

        Dim cag As ComponentAttributeGroup
        Dim cags As IList
        Dim consumerName, name As String
        Dim consumers As New ArrayList()
        Dim isConsumer As Boolean

        'cater to self event bindings
        If IsSelectedComponentAPage = True Then
            ' The container's own ".html" name is offered as a consumer only when the selected
            ' component is a page.
            name = Bindings.GetSelfAttribute("Name")
            consumers.Add(String.Concat(name, ".html"))
        End If

        'get event consumers of compositor components
        cags = Bindings.SelectCompositors(Nothing)
        For Each cag In cags
            isConsumer = cag.IsEventConsumer()
            If isConsumer = True Then
                consumers.Add(cag.GetAttribute("Name"))
            End If
        Next

        consumers.Sort()
        For Each consumerName In consumers
            dt.Rows.Add(New Object() {consumerName})
        Next
    End Sub

    Private Function CreateConnectorTable() As DataTable
        Dim dt As New DataTable("Connectors")
        dt.Columns.Add(New DataColumn("Connector Name", GetType(String)))
        PopulateConnectorTable(dt)
        Return dt
    End Function

    Private Sub PopulateConnectorTable(ByVal dt As DataTable)
        If IsNothing(Bindings) Then Return

        Dim cag As ComponentAttributeGroup
        Dim cags As IList
        Dim connectorName, name As String
        Dim connectors As New ArrayList
        Dim isConnector As Boolean

        'cater to self event bindings
        name = Bindings.GetSelfAttribute("Name")
        ' The self connector is always offered, and every compositor name follows it with no
        ' capability check, since isConnector is set to True for each one.
        connectors.Add(String.Concat(name, ".html"))

        'get connectors of compositor components
        cags = Bindings.SelectCompositors(Nothing)
        For Each cag In cags
            isConnector = True
            If isConnector = True Then
                connectors.Add(cag.GetAttribute("Name"))
            End If
        Next

        ' After sorting, the self connector lands among the compositor names alphabetically
        ' instead of first.
        connectors.Sort()
        For Each connectorName In connectors
            dt.Rows.Add(New Object() {connectorName})
        Next
    End Sub

    ''' <summary>
    ''' The row is added to the table before being returned; callers here use it only for that side
    ''' effect.
    ''' </summary>
    Private Function AddEventRow(ByVal dt As DataTable, ByVal eventBinding As ProducerConsumerPair, ByVal connectorName As String) As DataRow
        Dim dr As DataRow
        dr = dt.NewRow()
        dr(PRODUCER_COLUMN_NAME) = eventBinding.Producer
        dr(CONSUMER_COLUMN_NAME) = eventBinding.Consumer
        dr(CONNECTEDVIA_COLUMN_NAME) = connectorName
        dt.Rows.Add(dr)
        Return dr
    End Function

    Private Function GetEventBindings(ByVal dt As DataTable, ByVal connectorName As String) As ProducerConsumerPair()
        Dim consumer, producer As String
        Dim consumerColumn, connectorColumn, producerColumn As DataColumn
        Dim drow As DataRow
        Dim eventBinding As ProducerConsumerPair
        Dim drows() As DataRow
        Dim eventBindings As New ArrayList

        producerColumn = dt.Columns(PRODUCER_COLUMN_NAME)
        consumerColumn = dt.Columns(CONSUMER_COLUMN_NAME)
        connectorColumn = dt.Columns(CONNECTEDVIA_COLUMN_NAME)
        ' Single quotes are doubled for DataTable expression syntax, so a connector O'Neil becomes
        ' the filter Connector = 'O''Neil'. Results are ordered by producer, then consumer.
        ' CurrentRows covers Unchanged, Added and modified rows, so deleted rows are left out.
        drows = dt.Select(String.Format("{0} = '{1}'", connectorColumn.ColumnName, Replace(connectorName, "'", "''")), _
                          String.Format("{0} ASC, {1} ASC", producerColumn.ColumnName, consumerColumn.ColumnName), _
                          DataViewRowState.ModifiedCurrent Or DataViewRowState.CurrentRows)

        For Each drow In drows
            producer = CType(drow.Item(producerColumn), String)
            consumer = CType(drow.Item(consumerColumn), String)
            ' Rows missing a producer or a consumer, such as a blank row that was added and never
            ' filled, are silently dropped instead of being saved as half bindings.
            If Len(producer) > 0 AndAlso Len(consumer) > 0 Then
                eventBinding = New ProducerConsumerPair(producer, consumer)
                eventBindings.Add(eventBinding)
            End If
        Next

        ' With no matching rows this yields a zero-length array, not Nothing, so the target's
        ' bindings are replaced with an empty set.
        Return CType(eventBindings.ToArray(GetType(ProducerConsumerPair)), ProducerConsumerPair())
    End Function
#End Region

#Region "Method Overrides"
    Private Sub BaseBinderPane_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        ' Saving on Leave stores edits when focus moves to another pane while this one stays
        ' visible.
        SaveBindings()
    End Sub

    Private Sub BaseBinderPane_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Hiding saves before the grid can be rebuilt. Showing refreshes the combo lists first, so
        ' the reloaded rows can be matched against current names.
        If Visible = False Then
            SaveBindings()
        Else
            UpdateGridStyles()
            LoadBindings()
        End If
    End Sub

    Private Sub formBinder_BinderExiting(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles formBinder.BinderExiting
        ' Saves only when the pane is both showing and holding focus.
        If Visible = True AndAlso ContainsFocus = True Then SaveBindings()
    End Sub

    Private Sub formBinder_EventsChanged(ByVal sender As Object, ByVal btna As BinderTreeNodeArgs) Handles formBinder.EventsChanged
        ' Notifications this pane raised itself are ignored, so the grid is not rebuilt from its
        ' own change.
        If sender Is Me Then Return

        If Visible = True Then LoadBindings()
    End Sub

    Private Sub formBinder_NodeBound(ByVal sender As Object, ByVal btna As BinderTreeNodeArgs) Handles formBinder.NodeBound
        ' Binding a node can change which components are producers, consumers or connectors, so
        ' only the lists are refreshed and the rows are left alone.
        If Visible = True Then UpdateGridStyles()
    End Sub

    Private Sub formBinder_NodeUnBound(ByVal sender As Object, ByVal btna As BinderTreeNodeArgs) Handles formBinder.NodeUnBound
        If Visible = True Then UpdateGridStyles()
    End Sub

    ''' <summary>
    ''' The order matters: commit any open cell edit, fill empty cells, accept changes, then write
    ''' self bindings and each compositor's bindings, and finally run the dirty check.
    ''' </summary>
    Public Overrides Sub SaveBindings()
        If IsNothing(Bindings) Then Return
        PreSaveDirtyFlagCheck()

        Dim cag As ComponentAttributeGroup
        Dim cags As IList
        Dim connectorColumn, consumerColumn, producerColumn As DataColumn
        Dim connectorName As String
        Dim currencyManager As CurrencyManager
        Dim dt As DataTable
        Dim eventBindings As ProducerConsumerPair()
        Dim parentName As String

        ' EndCurrentEdit pushes a value still being typed into its DataRow; without it the last
        ' edited cell would be missed by the save.
        If IsNothing(dgridEventBindings.CurrentCell) = False Then
            currencyManager = DirectCast(Me.BindingContext(dgridEventBindings.DataSource, dgridEventBindings.DataMember), CurrencyManager)
            If IsNothing(currencyManager) = False Then
                currencyManager.EndCurrentEdit()
            End If
        End If

        ' Assumes LoadBindings has already set a DataTable as the grid's source.
        dt = DirectCast(dgridEventBindings.DataSource, DataTable)
        producerColumn = dt.Columns(PRODUCER_COLUMN_NAME)
        consumerColumn = dt.Columns(CONSUMER_COLUMN_NAME)
        connectorColumn = dt.Columns(CONNECTEDVIA_COLUMN_NAME)

        'sanitize values
        Dim drow As DataRow
        For Each drow In dt.Rows
            Select Case drow.RowState
                ' Deleted and Detached rows are skipped, because reading the fields of a deleted
                ' row throws.
                Case DataRowState.Unchanged, DataRowState.Added, DataRowState.Modified
                    drow.EndEdit()
                    If IsDBNull(drow.Item(producerColumn)) = True Then drow.Item(producerColumn) = ""
                    If IsDBNull(drow.Item(consumerColumn)) = True Then drow.Item(consumerColumn) = ""
                    ' A missing connector falls back to the column default set in
                    ' PopulateEventsTable, which is the container's own ".html" name.
                    If IsDBNull(drow.Item(connectorColumn)) = True Then drow.Item(connectorColumn) = connectorColumn.DefaultValue
            End Select
        Next

        ' AcceptChanges removes deleted rows for good and marks the rest Unchanged, a state that
        ' the CurrentRows filter in GetEventBindings still returns.
        dt.AcceptChanges()

        parentName = Bindings.GetSelfAttribute("Name")
        connectorName = String.Concat(parentName, ".html")
        eventBindings = GetEventBindings(dt, connectorName)
        Bindings.setEventBindingsInSelf(eventBindings)

        'set compositor level event bindings
        cags = Bindings.SelectCompositors(Nothing)
        ' Every compositor gets a fresh array, possibly empty. Rows whose connector matches
        ' neither the container nor any compositor's Name are not written anywhere.
        For Each cag In cags
            connectorName = cag.GetAttribute("Name")
            eventBindings = GetEventBindings(dt, connectorName)
            Bindings.setEventBindingsInCompositor(connectorName, eventBindings)
        Next

        PostSaveDirtyFlagCheck()
    End Sub

    Protected Overrides Sub PostSaveDirtyFlagCheck()
        MyBase.PostSaveDirtyFlagCheck()
        ' When the binder reports CbfIsDirty, a passthrough-attributes change is announced with
        ' empty node arguments. Any exception is swallowed, so a failing listener cannot abort the
        ' save that has already finished.
        If Me.Binder.CbfIsDirty = True Then
            Try
                Dim BTNArgs As New BinderTreeNodeArgs(Nothing)
                Me.Binder.OnComponentPassthroughAttributesChanged(Me, BTNArgs)
            Catch ex As System.Exception
            End Try
        End If
    End Sub

    Public Overrides Sub LoadBindings()
        ' Replaces the grid source with a freshly built table, so any unsaved edits are lost; this
        ' is why hiding the pane saves before showing reloads.
        dgridEventBindings.DataSource = CreateEventTable()
    End Sub

#End Region

#Region "Private Methods"
    Private Sub EventBinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Column styles are built only at run time, not while the control is hosted in a designer.
        If IsNothing(Site) = False AndAlso Site.DesignMode = True Then Return
        InitializeDataGridStyles()
    End Sub

    Private Sub InitializeDataGridStyles()
        If IsNothing(Bindings) Then Return

        Dim connectorColumnStyle As DataGridComboBoxColumnStyle
        Dim consumerColumnStyle As DataGridComboBoxColumnStyle
        Dim dt As DataTable
        Dim producerColumnStyle As DataGridComboBoxColumnStyle
        Dim name As String
        Dim defaultConnectorValue As String
        Dim tableStyle As DataGridTableStyle

        'setup producer combobox
        dt = CreateProducerTable()
        ' Each column style gets its own list table, and MappingName ties it to the matching
        ' event-table column.
        producerColumnStyle = New DataGridComboBoxColumnStyle(dt, 0, 0)
        producerColumnStyle.MappingName = PRODUCER_COLUMN_NAME
        producerColumnStyle.HeaderText = PRODUCER_COLUMN_NAME
        producerColumnStyle.Width = 150

        'setup consumer combobox
        dt = CreateConsumerTable()
        consumerColumnStyle = New DataGridComboBoxColumnStyle(dt, 0, 0)
        consumerColumnStyle.MappingName = CONSUMER_COLUMN_NAME
        consumerColumnStyle.HeaderText = CONSUMER_COLUMN_NAME
        consumerColumnStyle.Width = 150

        'setup connector combobox
        dt = CreateConnectorTable()
        connectorColumnStyle = New DataGridComboBoxColumnStyle(dt, 0, 0)
        connectorColumnStyle.MappingName = CONNECTEDVIA_COLUMN_NAME
        connectorColumnStyle.HeaderText = CONNECTEDVIA_COLUMN_NAME
        connectorColumnStyle.Width = 150

        name = Bindings.GetSelfAttribute("Name")
        defaultConnectorValue = String.Concat(name, ".html")

        'set DisplayNullValue
        connectorColumnStyle.NullText = defaultConnectorValue

        ' An existing style with this name is reused; otherwise one is created and registered so
        ' the grid applies it to the event table.
        tableStyle = dgridEventBindings.TableStyles(TABLE_NAME)
        If IsNothing(tableStyle) Then
            tableStyle = New DataGridTableStyle()
            tableStyle.MappingName = TABLE_NAME
            dgridEventBindings.TableStyles.Add(tableStyle)
        End If

        With tableStyle.GridColumnStyles
            .Add(producerColumnStyle)
            .Add(consumerColumnStyle)
            .Add(connectorColumnStyle)
        End With
    End Sub

    ''' <summary>
    ''' Does nothing until Bindings exists. The three lists are refreshed independently, and each
    ''' one returns early until InitializeDataGridStyles has created its column style.
    ''' </summary>
    Private Sub UpdateGridStyles()
        If IsNothing(Bindings) Then Return
        UpdateProducers()
        UpdateConsumers()
        UpdateConnectors()
    End Sub

    ''' <summary>
    ''' Reloads the combo box associated with the producer column of our grid
    ''' </summary>
    Private Sub UpdateProducers()
        Dim columnStyle As DataGridComboBoxColumnStyle
        Dim dt As DataTable
        Dim tableStyle As DataGridTableStyle
        Dim valueMember, displayMember As String

        tableStyle = dgridEventBindings.TableStyles(TABLE_NAME)
        If IsNothing(tableStyle) Then Return

        columnStyle = DirectCast(tableStyle.GridColumnStyles(PRODUCER_COLUMN_NAME), DataGridComboBoxColumnStyle)
        If IsNothing(columnStyle) Then Return

        ' The same DataTable instance is cleared and refilled so the column style keeps its list
        ' source.
        dt = DirectCast(columnStyle.ComboBox.DataSource, DataTable)
        If IsNothing(dt) Then Return

        displayMember = columnStyle.ComboBox.DisplayMember
        valueMember = columnStyle.ComboBox.ValueMember
        ' The combo box is detached while the table is rebuilt, and its display and value members
        ' are saved first so they can be restored when it is reattached.
        columnStyle.ComboBox.DataSource = Nothing
        Try
            If dt.Rows.Count > 0 Then dt.Clear()
            PopulateProducerTable(dt)
        Catch ex As Exception
            'Bindings for the properties of the selected component might be deleted during processing by other pane(s).
            'Ensure that it is caught here. When reloading bindings for the newly selected component, this error will
            'not get thrown.
            DesignerUtilities.LogCaughtException(ex, "Error updating the Events DataGrid.", "EventBinder.UpdateProducers", EventLogEntryType.Warning)
        End Try
        ' Rebinding happens even after a caught exception, so the combo shows whatever rows were
        ' added before the failure.
        columnStyle.ComboBox.DataSource = dt
        columnStyle.ComboBox.DisplayMember = displayMember
        columnStyle.ComboBox.ValueMember = valueMember
    End Sub

    ''' <summary>
    ''' Reloads the combo box associated with the consumer column of our grid
    ''' </summary>
    Private Sub UpdateConsumers()
        Dim columnStyle As DataGridComboBoxColumnStyle
        Dim dt As DataTable
        Dim tableStyle As DataGridTableStyle
        Dim valueMember, displayMember As String

        tableStyle = dgridEventBindings.TableStyles(TABLE_NAME)
        If IsNothing(tableStyle) Then Return

        columnStyle = DirectCast(tableStyle.GridColumnStyles(CONSUMER_COLUMN_NAME), DataGridComboBoxColumnStyle)
        If IsNothing(columnStyle) Then Return

        ' Follows the same refill pattern as UpdateProducers; the consumer list also carries the
        ' page's own ".html" entry when the selected component is a page.
        dt = DirectCast(columnStyle.ComboBox.DataSource, DataTable)
        If IsNothing(dt) Then Return

        displayMember = columnStyle.ComboBox.DisplayMember
        valueMember = columnStyle.ComboBox.ValueMember
        columnStyle.ComboBox.DataSource = Nothing
        Try
            If dt.Rows.Count > 0 Then dt.Clear()
            PopulateConsumerTable(dt)
        Catch ex As Exception
            'Bindings for the properties of the selected component might be deleted during processing by other pane(s).
            'Ensure that it is caught here. When reloading bindings for the newly selected component, this error will
            'not get thrown.
            DesignerUtilities.LogCaughtException(ex, "Error updating the Events DataGrid.", "EventBinder.UpdateConsumers", EventLogEntryType.Warning)
        End Try
        columnStyle.ComboBox.DataSource = dt
        columnStyle.ComboBox.DisplayMember = displayMember
        columnStyle.ComboBox.ValueMember = valueMember
    End Sub

    ''' <summary>
    ''' Clears and repopulates the combo box associated with the connector column of our grid
    ''' </summary>
    Private Sub UpdateConnectors()
        Dim columnStyle As DataGridComboBoxColumnStyle
        Dim dt As DataTable
        Dim tableStyle As DataGridTableStyle
        Dim valueMember, displayMember As String

        tableStyle = dgridEventBindings.TableStyles(TABLE_NAME)
        If IsNothing(tableStyle) Then Return

        columnStyle = DirectCast(tableStyle.GridColumnStyles(CONNECTEDVIA_COLUMN_NAME), DataGridComboBoxColumnStyle)
        If IsNothing(columnStyle) Then Return

        ' Follows the same refill pattern; the connector list always carries the container's own
        ' ".html" entry plus every compositor name.
        dt = DirectCast(columnStyle.ComboBox.DataSource, DataTable)
        If IsNothing(dt) Then Return

        displayMember = columnStyle.ComboBox.DisplayMember
        valueMember = columnStyle.ComboBox.ValueMember
        columnStyle.ComboBox.DataSource = Nothing
        Try
            If dt.Rows.Count > 0 Then dt.Clear()
            PopulateConnectorTable(dt)
        Catch ex As Exception
            'Bindings for the properties of the selected component might be deleted during processing by other pane(s).
            'Ensure that it is caught here. When reloading bindings for the newly selected component, this error will
            'not get thrown.
            DesignerUtilities.LogCaughtException(ex, "Error updating the Events DataGrid.", "EventBinder.UpdateConnectors", EventLogEntryType.Warning)
        End Try
        columnStyle.ComboBox.DataSource = dt
        columnStyle.ComboBox.DisplayMember = displayMember
        columnStyle.ComboBox.ValueMember = valueMember
    End Sub

#End Region
End Class
End Namespace
