Imports GalvaVik.Designer

Namespace DesignerUI

  Partial Friend Class PanelWizardDialog

#Region "Public data members"

    ''' <summary>
    ''' LoadCompleted reads IsLoaded, not this field; the two flags are independent.
    ''' </summary>
    Friend IsLoadedFlag As Boolean
    ''' <summary>
    ''' LastFinishTime and LastNextTime are Date fields that no property wraps. Until assigned, they
    ''' hold Date's default value, the minimum date (midnight on 1 January of year 1).
    ''' </summary>
    Friend LastFinishTime As Date
    Friend LastNextTime As Date
    ''' <summary>
    ''' WizardKind backs CurrentWizardType. An unassigned Enum field holds 0, so a new dialog
    ''' reports WizardType.Record until another kind is set.
    ''' </summary>
    Friend WizardKind As WizardType
    ''' <summary>
    ''' SelectedItems and the other ArrayList and Hashtable fields start as Nothing. Only
    ''' PendingTabs (in the PendingTabList getter) and TableList (in AddTableOrView) are created
    ''' here on demand; every other collection must be assigned before a caller uses it.
    ''' </summary>
    Friend SelectedItems As ArrayList
    Friend Title As String
    Friend Subtitle As String
    Friend ItemList As ArrayList
    Friend Caption As String
    Friend IsCompleted As Boolean
    Friend ColumnList As ArrayList
    Friend FieldList As ArrayList
    ''' <summary>
    ''' TableList holds the joined schema-and-name strings added by AddTableOrView, with no
    ''' duplicates. The Tables setter can replace it with any list, including Nothing, and
    ''' AddTableOrView then starts a new empty list on the next add.
    ''' </summary>
    Friend TableList As ArrayList
    Friend QueryList As ArrayList
    ''' <summary>
    ''' TableName and ViewName are single names set by callers through SelectedTableName and
    ''' SelectedViewName. They are separate from the entries in TableList and are not updated by
    ''' AddTableOrView.
    ''' </summary>
    Friend TableName As String
    Friend ViewName As String
    Friend SelectedComponentInfo As ComponentInfo
    Friend IsReadOnly As Boolean
    Friend IsSaved As Boolean
    ''' <summary>
    ''' Instance is Shared, so a single reference is held for the whole process and is seen by every
    ''' PanelWizardDialog object, not one per dialog.
    ''' </summary>
    Friend Shared Instance As PanelWizardDialog
    Friend PageName As String
    Friend DataSourceDetails As DatabaseConnectionManager
    Friend Connection As BaseClasses.Configuration.DatabaseConnection
    Friend Query As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
    ''' <summary>
    ''' The Parameters getter returns this same Hashtable object, so entries a caller adds or
    ''' removes through it change the dialog's table directly.
    ''' </summary>
    Friend ParameterTable As Hashtable
    Friend ColumnDefinitions As ColumnInfo()
    Friend Heading As String
    Friend Description As String
    Friend HelpText As String
    Friend Footer As String
    ''' <summary>
    ''' Exposed only through the read-only BackAllowed, so it can be set only through this field.
    ''' </summary>
    Friend CanGoBack As Boolean
    Friend ShowHelp As Boolean
    Friend Component As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
    ''' <summary>
    ''' Configuration, BaseComponent, Page, OriginalPage, SidePanel, Editor and IsDesignMode each
    ''' back a read-only property. Code in this class or assembly therefore changes them by
    ''' assigning the field.
    ''' </summary>
    Friend Configuration As Editing.QueryPanel
    Friend BaseComponent As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
    ''' <summary>
    ''' Page and OriginalPage are two independent fields. Assigning one never changes the other, so
    ''' the value of OriginalPage depends only on what was stored in it.
    ''' </summary>
    Friend Page As PageDefinition
    Friend OriginalPage As PageDefinition
    ''' <summary>
    ''' MainPanel can be replaced through CurrentMainPanel, while its sibling SidePanel is exposed
    ''' only read-only through CurrentSidePanel.
    ''' </summary>
    Friend MainPanel As PanelControl
    Friend SidePanel As PanelControl
    Friend Prefix As String
    ''' <summary>
    ''' This dialog's own ArrayList, separate from the BreadCrumbs table of the wizards.
    ''' </summary>
    Friend Breadcrumbs As ArrayList
    Friend IsNewRecord As Boolean
    Friend History As ArrayList
    Friend Editor As Editing.EditorBase
    ''' <summary>
    ''' Renderer backs the DataCache property and Options backs SelectedTableDefinition. A
    ''' maintainer searching by property name has to follow these field names, because they do not
    ''' match.
    ''' </summary>
    Friend Renderer As GalvaVik.Designer.Schema.ApplicationDataCache
    Friend Options As GalvaVik.Designer.Schema.TableDefinition2
    Friend Mode As String
    Friend IsPageMode As Boolean
    ''' <summary>
    ''' PendingTabs is the only collection field whose getter guards against Nothing; see
    ''' PendingTabList.
    ''' </summary>
    Friend PendingTabs As ArrayList
    Friend Filters As ArrayList
    Friend OwnerName As String
    Friend OwnerKey As String
    Friend IsDirty As Boolean
    Friend Label As String
    Friend IsVisible As Boolean
    Friend Messages As ArrayList
    Friend IsLoaded As Boolean
    Friend IsDesignMode As Boolean
    ''' <summary>
    ''' ActiveWizard is read at each activation of the form. Changing CurrentWizard therefore
    ''' changes which wizard receives ApplyPendingJump on the next visible activation, and Nothing
    ''' makes activation skip the call.
    ''' </summary>
    Friend ActiveWizard As DataWizardBase
    Friend IsStepValid As Boolean
    ''' <summary>
    ''' StepValues is exposed as the same Hashtable through StepValueTable, so callers share one
    ''' table rather than each getting a copy.
    ''' </summary>
    Friend StepValues As Hashtable
    Friend Tooltip As String
    Friend DefaultPageName As String
    Friend Suffix As String
    Friend ShowGrid As Boolean
    Friend AllowSort As Boolean
    Friend AllowFilter As Boolean

    ''' <summary>
    ''' Explicit values fix the integer each kind converts to, so reordering the members does not
    ''' change them.
    ''' </summary>
    Friend Enum WizardType
      ''' <summary>
      ''' Record is 0, the value an unassigned WizardType holds, which makes it the kind of any
      ''' dialog whose CurrentWizardType was never set.
      ''' </summary>
      Record = 0
      Table = 1
      CustomQuery = 2
    End Enum

#End Region

#Region "Properties"

    Friend Property CurrentWizardType() As WizardType
      Get
        Return WizardKind
      End Get
      Set(ByVal Value As WizardType)
        WizardKind = Value
      End Set
    End Property

    Friend Property SelectedItemList() As ArrayList
      Get
        Return SelectedItems
      End Get
      Set(ByVal Value As ArrayList)
        SelectedItems = Value
      End Set
    End Property

    Friend Property WizardTitle() As String
      Get
        Return Title
      End Get
      Set(ByVal Value As String)
        Title = Value
      End Set
    End Property

    Friend Property WizardSubtitle() As String
      Get
        Return Subtitle
      End Get
      Set(ByVal Value As String)
        Subtitle = Value
      End Set
    End Property

    Friend Property Items() As ArrayList
      Get
        Return ItemList
      End Get
      Set(ByVal Value As ArrayList)
        ItemList = Value
      End Set
    End Property

    Friend Property WizardCaption() As String
      Get
        Return Caption
      End Get
      Set(ByVal Value As String)
        Caption = Value
      End Set
    End Property

    ''' <summary>
    ''' Completed is Public while the other properties here are Friend, so only this flag can be
    ''' read and written from outside the assembly.
    ''' </summary>
    Public Property Completed() As Boolean
      Get
        Return IsCompleted
      End Get
      Set(ByVal Value As Boolean)
        IsCompleted = Value
      End Set
    End Property

    Friend Property Columns() As ArrayList
      Get
        Return ColumnList
      End Get
      Set(ByVal Value As ArrayList)
        ColumnList = Value
      End Set
    End Property

    Friend Property Fields() As ArrayList
      Get
        Return FieldList
      End Get
      Set(ByVal Value As ArrayList)
        FieldList = Value
      End Set
    End Property

    Friend Property Tables() As ArrayList
      Get
        Return TableList
      End Get
      Set(ByVal Value As ArrayList)
        TableList = Value
      End Set
    End Property

    Friend Property Queries() As ArrayList
      Get
        Return QueryList
      End Get
      Set(ByVal Value As ArrayList)
        QueryList = Value
      End Set
    End Property

    Friend Property SelectedTableName() As String
      Get
        Return TableName
      End Get
      Set(ByVal Value As String)
        TableName = Value
      End Set
    End Property

    Friend Property SelectedViewName() As String
      Get
        Return ViewName
      End Get
      Set(ByVal Value As String)
        ViewName = Value
      End Set
    End Property

    Friend Property CurrentComponentInfo() As ComponentInfo
      Get
        Return SelectedComponentInfo
      End Get
      Set(ByVal Value As ComponentInfo)
        SelectedComponentInfo = Value
      End Set
    End Property

    Friend Property ReadOnlyMode() As Boolean
      Get
        Return IsReadOnly
      End Get
      Set(ByVal Value As Boolean)
        IsReadOnly = Value
      End Set
    End Property

    Friend Property Saved() As Boolean
      Get
        Return IsSaved
      End Get
      Set(ByVal Value As Boolean)
        IsSaved = Value
      End Set
    End Property

    Friend Property CurrentPageName() As String
      Get
        Return PageName
      End Get
      Set(ByVal Value As String)
        PageName = Value
      End Set
    End Property

    Friend Property ConnectionManager() As DatabaseConnectionManager
      Get
        Return DataSourceDetails
      End Get
      Set(ByVal Value As DatabaseConnectionManager)
        DataSourceDetails = Value
      End Set
    End Property

    Friend Property CurrentConnection() As BaseClasses.Configuration.DatabaseConnection
      Get
        Return Connection
      End Get
      Set(ByVal Value As BaseClasses.Configuration.DatabaseConnection)
        Connection = Value
      End Set
    End Property

    Friend Property CurrentQuery() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
      Get
        Return Query
      End Get
      Set(ByVal Value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition)
        Query = Value
      End Set
    End Property

    Friend Property Parameters() As Hashtable
      Get
        Return ParameterTable
      End Get
      Set(ByVal Value As Hashtable)
        ParameterTable = Value
      End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's array itself, so later changes to that array show through
    ''' ColumnInfos.
    ''' </summary>
    Friend Property ColumnInfos() As ColumnInfo()
      Get
        ' Returns Nothing until an array has been assigned, and no empty-array default is created.
        Return ColumnDefinitions
      End Get
      Set(ByVal Value As ColumnInfo())
        ColumnDefinitions = Value
      End Set
    End Property

    Friend Property WizardHeading() As String
      Get
        Return Heading
      End Get
      Set(ByVal Value As String)
        Heading = Value
      End Set
    End Property

    Friend Property WizardDescription() As String
      Get
        Return Description
      End Get
      Set(ByVal Value As String)
        Description = Value
      End Set
    End Property

    Friend Property WizardHelpText() As String
      Get
        Return HelpText
      End Get
      Set(ByVal Value As String)
        HelpText = Value
      End Set
    End Property

    Friend Property WizardFooter() As String
      Get
        Return Footer
      End Get
      Set(ByVal Value As String)
        Footer = Value
      End Set
    End Property

    ''' <summary>
    ''' Read-only properties here (BackAllowed, PanelConfiguration, CurrentPage, CurrentEditor and
    ''' others) only block setting through the property; their backing fields are Friend and
    ''' writable.
    ''' </summary>
    Friend ReadOnly Property BackAllowed() As Boolean
      Get
        Return CanGoBack
      End Get
    End Property

    Friend Property HelpVisible() As Boolean
      Get
        Return ShowHelp
      End Get
      Set(ByVal Value As Boolean)
        ShowHelp = Value
      End Set
    End Property

    Friend Property CurrentComponent() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
      Get
        Return Component
      End Get
      Set(ByVal Value As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition)
        Component = Value
      End Set
    End Property

    Friend ReadOnly Property PanelConfiguration() As Editing.QueryPanel
      Get
        Return Configuration
      End Get
    End Property

    Friend ReadOnly Property BaseComponentDefinition() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinition
      Get
        Return BaseComponent
      End Get
    End Property

    Friend ReadOnly Property CurrentPage() As PageDefinition
      Get
        Return Page
      End Get
    End Property

    Friend ReadOnly Property OriginalPageDefinition() As PageDefinition
      Get
        Return OriginalPage
      End Get
    End Property

    Friend Property CurrentMainPanel() As PanelControl
      Get
        Return MainPanel
      End Get
      Set(ByVal Value As PanelControl)
        MainPanel = Value
      End Set
    End Property

    Friend ReadOnly Property CurrentSidePanel() As PanelControl
      Get
        Return SidePanel
      End Get
    End Property

    Friend Property NamePrefix() As String
      Get
        Return Prefix
      End Get
      Set(ByVal Value As String)
        Prefix = Value
      End Set
    End Property

    Friend Property BreadcrumbList() As ArrayList
      Get
        Return Breadcrumbs
      End Get
      Set(ByVal Value As ArrayList)
        Breadcrumbs = Value
      End Set
    End Property

    Friend Property NewRecord() As Boolean
      Get
        Return IsNewRecord
      End Get
      Set(ByVal Value As Boolean)
        IsNewRecord = Value
      End Set
    End Property

    Friend Property HistoryList() As ArrayList
      Get
        Return History
      End Get
      Set(ByVal Value As ArrayList)
        History = Value
      End Set
    End Property

    Friend ReadOnly Property CurrentEditor() As Editing.EditorBase
      Get
        Return Editor
      End Get
    End Property

    Friend Property DataCache() As GalvaVik.Designer.Schema.ApplicationDataCache
      Get
        Return Renderer
      End Get
      Set(ByVal Value As GalvaVik.Designer.Schema.ApplicationDataCache)
        Renderer = Value
      End Set
    End Property

    Friend Property SelectedTableDefinition() As GalvaVik.Designer.Schema.TableDefinition2
      Get
        Return Options
      End Get
      Set(ByVal Value As GalvaVik.Designer.Schema.TableDefinition2)
        Options = Value
      End Set
    End Property

    Friend Property WizardMode() As String
      Get
        Return Mode
      End Get
      Set(ByVal Value As String)
        Mode = Value
      End Set
    End Property

    Friend Property PageMode() As Boolean
      Get
        Return IsPageMode
      End Get
      Set(ByVal Value As Boolean)
        IsPageMode = Value
      End Set
    End Property

    Friend Property PendingTabList() As ArrayList
      Get
        ' The getter never returns Nothing: a Nothing list, including one stored through the
        ' setter, is replaced with a new empty list on the next read.
        If PendingTabs Is Nothing Then
          PendingTabs = New ArrayList()
        End If
        Return PendingTabs
      End Get
      Set(ByVal Value As ArrayList)
        PendingTabs = Value
      End Set
    End Property

    Friend Property FilterList() As ArrayList
      Get
        Return Filters
      End Get
      Set(ByVal Value As ArrayList)
        Filters = Value
      End Set
    End Property

    Friend Property CurrentOwnerName() As String
      Get
        Return OwnerName
      End Get
      Set(ByVal Value As String)
        OwnerName = Value
      End Set
    End Property

    Friend Property CurrentOwnerKey() As String
      Get
        Return OwnerKey
      End Get
      Set(ByVal Value As String)
        OwnerKey = Value
      End Set
    End Property

    Friend Property Dirty() As Boolean
      Get
        Return IsDirty
      End Get
      Set(ByVal Value As Boolean)
        IsDirty = Value
      End Set
    End Property

    Friend Property WizardLabel() As String
      Get
        Return Label
      End Get
      Set(ByVal Value As String)
        Label = Value
      End Set
    End Property

    Friend Property PanelVisible() As Boolean
      Get
        Return IsVisible
      End Get
      Set(ByVal Value As Boolean)
        IsVisible = Value
      End Set
    End Property

    Friend Property MessageList() As ArrayList
      Get
        Return Messages
      End Get
      Set(ByVal Value As ArrayList)
        Messages = Value
      End Set
    End Property

    Friend Property LoadCompleted() As Boolean
      Get
        Return IsLoaded
      End Get
      Set(ByVal Value As Boolean)
        IsLoaded = Value
      End Set
    End Property

    Friend ReadOnly Property DesignModeEnabled() As Boolean
      Get
        Return IsDesignMode
      End Get
    End Property

    Friend Property CurrentWizard() As DataWizardBase
      Get
        Return ActiveWizard
      End Get
      Set(ByVal Value As DataWizardBase)
        ActiveWizard = Value
      End Set
    End Property

    Friend Property StepValid() As Boolean
      Get
        Return IsStepValid
      End Get
      Set(ByVal Value As Boolean)
        IsStepValid = Value
      End Set
    End Property

    Friend Property StepValueTable() As Hashtable
      Get
        Return StepValues
      End Get
      Set(ByVal Value As Hashtable)
        StepValues = Value
      End Set
    End Property

    Friend Property TooltipText() As String
      Get
        Return Tooltip
      End Get
      Set(ByVal Value As String)
        Tooltip = Value
      End Set
    End Property

    ''' <summary>
    ''' DefaultPageName is separate from PageName, which backs CurrentPageName.
    ''' </summary>
    Friend Property DefaultPage() As String
      Get
        Return DefaultPageName
      End Get
      Set(ByVal Value As String)
        DefaultPageName = Value
      End Set
    End Property

    Friend Property NameSuffix() As String
      Get
        Return Suffix
      End Get
      Set(ByVal Value As String)
        Suffix = Value
      End Set
    End Property

    Friend Property GridVisible() As Boolean
      Get
        Return ShowGrid
      End Get
      Set(ByVal Value As Boolean)
        ShowGrid = Value
      End Set
    End Property

    Friend Property SortAllowed() As Boolean
      Get
        Return AllowSort
      End Get
      Set(ByVal Value As Boolean)
        AllowSort = Value
      End Set
    End Property

    Friend Property FilterAllowed() As Boolean
      Get
        Return AllowFilter
      End Get
      Set(ByVal Value As Boolean)
        AllowFilter = Value
      End Set
    End Property

#End Region

#Region "Private Member variables"

    ''' <summary>
    ''' Shared caches filled on first use by the Default properties below; one object per process
    ''' serves every dialog.
    ''' </summary>
    Friend Shared ShowRecordPanel As PanelControl
    Friend Shared EditTablePanel As PanelControl
    Friend Shared EditRecordPanel As PanelControl
    Friend Shared ShowTablePanel As PanelControl
    Friend Shared EditRecordPage As PageDefinition

#End Region

#Region "Shared Members"

    ''' <summary>
    ''' Loads panel 1 of the Show Record page definition once and returns that same object on every
    ''' call, so edits made by one caller are seen by all.
    ''' </summary>
    Friend Shared ReadOnly Property DefaultShowRecordPanel() As PanelControl
      Get
        ' The Nothing test is the whole caching rule. After one successful load the same panel is
        ' returned for the life of the process, so edits to the file on disk are not picked up.
        If IsNothing(ShowRecordPanel) Then
          Dim m30view_page_defn As PageDefinition
          ' The path comes from DesignerUtilities.GetPageDefinitionsPath with an empty first
          ' argument and the page definition file's name as the second.
          Dim pagename As String = DesignerUtilities.GetPageDefinitionsPath("", "Show Record - detail table below.xml")

          m30view_page_defn = New PageDefinition()
          ' If loading throws, ShowRecordPanel stays Nothing and the next call tries again.
          m30view_page_defn = PageDefinition.LoadFromFile(New System.IO.FileInfo(pagename))
          ' Only panel 1 is kept. The loaded PageDefinition goes out of scope, and the cached
          ' panel is the sole reference kept here.
          ShowRecordPanel = m30view_page_defn.GetPanelById(1)
          ' Unlike the Show Table and Edit Table panels, this panel's DataSource is overwritten
          ' with "TableOrQuery" after loading.
          ShowRecordPanel.DataSource = "TableOrQuery"
        End If
        ' Every caller receives the identical shared object, so setting a property on it, such as
        ' DataSource, changes it for all later callers.
        Return ShowRecordPanel
      End Get
    End Property

    ''' <summary>
    ''' Same caching as DefaultShowRecordPanel; DataSource keeps the value from the file.
    ''' </summary>
    Friend Shared ReadOnly Property DefaultEditTablePanel() As PanelControl
      Get
        ' Loaded at most once per process after a successful load, like the other Default
        ' properties.
        If IsNothing(EditTablePanel) Then
          Dim m30view_page_defn As PageDefinition
          Dim pagename As String = DesignerUtilities.GetPageDefinitionsPath("", "Edit Table.xml")

          m30view_page_defn = New PageDefinition()
          m30view_page_defn = PageDefinition.LoadFromFile(New System.IO.FileInfo(pagename))
          ' The panel keeps whatever DataSource the Edit Table file gives it; nothing here
          ' overrides it.
          EditTablePanel = m30view_page_defn.GetPanelById(1)

        End If
        Return EditTablePanel
      End Get
    End Property

    ''' <summary>
    ''' Reads the same file as DefaultEditRecordPage but through its own LoadFromFile call, and sets
    ''' DataSource to "TableOrQuery".
    ''' </summary>
    Friend Shared ReadOnly Property DefaultEditRecordPanel() As PanelControl
      Get
        ' The DataSource override below runs only inside this first-load branch. If a caller later
        ' changes DataSource on the shared panel, it is not reset to "TableOrQuery" on subsequent
        ' calls.
        If IsNothing(EditRecordPanel) Then
          Dim m30view_page_defn As PageDefinition
          Dim pagename As String = DesignerUtilities.GetPageDefinitionsPath("", "Edit Record - detail table below.xml")

          m30view_page_defn = New PageDefinition()
          m30view_page_defn = PageDefinition.LoadFromFile(New System.IO.FileInfo(pagename))
          EditRecordPanel = m30view_page_defn.GetPanelById(1)
          ' Applied after GetPanelById so the override replaces the value read from the file.
          EditRecordPanel.DataSource = "TableOrQuery"
        End If
        Return EditRecordPanel
      End Get
    End Property

    ''' <summary>
    ''' Same caching; DataSource is left as loaded.
    ''' </summary>
    Friend Shared ReadOnly Property DefaultShowTablePanel() As PanelControl
      Get
        ' As with Edit Table, no DataSource override is applied, so the panel reflects the file
        ' unchanged.
        If IsNothing(ShowTablePanel) Then
          Dim m30view_page_defn As PageDefinition
          Dim pagename As String = DesignerUtilities.GetPageDefinitionsPath("", "Show Table.xml")

          m30view_page_defn = New PageDefinition()
          m30view_page_defn = PageDefinition.LoadFromFile(New System.IO.FileInfo(pagename))
          ' The returned panel is cached in the Shared ShowTablePanel field and shared by every
          ' dialog.
          ShowTablePanel = m30view_page_defn.GetPanelById(1)
        End If
        Return ShowTablePanel
      End Get
    End Property

    ''' <summary>
    ''' Caches the whole page, not a panel; the "TableOrQuery" DataSource set on
    ''' DefaultEditRecordPanel is not applied here.
    ''' </summary>
    Friend Shared ReadOnly Property DefaultEditRecordPage() As PageDefinition
      Get
        ' The cache is tested separately from EditRecordPanel, so requesting the page never fills
        ' the panel cache and requesting the panel never fills this one.
        If IsNothing(EditRecordPage) Then
          Dim pagename As String = DesignerUtilities.GetPageDefinitionsPath("", "Edit Record - detail table below.xml")

          ' The page object returned by LoadFromFile is stored as-is, with no panel extracted and
          ' no property changed.
          EditRecordPage = PageDefinition.LoadFromFile(New System.IO.FileInfo(pagename))

        End If

        ' Callers get one shared PageDefinition; changes made to it by one caller are visible to
        ' every other.
        Return EditRecordPage
      End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The database part is discarded. The value is added only when both the schema and the table
    ''' or view name are non-empty; otherwise it is ignored without error.
    ''' </summary>
    Friend Sub ParseAndApply(ByVal lTableOrView As String)

      ' The three parts start as empty strings. Any part the split leaves unfilled stays empty,
      ' and an empty schema or name causes the add to be skipped below.
      Dim databaseName As String = ""
      Dim schemaname As String = ""
      Dim tableviewname As String = ""

      ' Only schemaname and tableviewname are used after the split; databaseName is read by
      ' nothing else in this method.
      PanelWizardStep.SplitThreeParts(lTableOrView, databaseName, schemaname, tableviewname)

      ' Both parts must be non-empty. For example, with schemaname "" and tableviewname "Orders",
      ' the condition is False and TableList is unchanged; AndAlso stops at the first empty part.
      If schemaname <> "" AndAlso tableviewname <> "" Then
        AddTableOrView(schemaname, tableviewname)
      End If

    End Sub

    ''' <summary>
    ''' Wraps one name in a one-element list so single adds go through the same AddItems path as
    ''' batches.
    ''' </summary>
    Friend Sub AddItem(ByVal lTableOrView As String)
      ' A new list is built on each call, so the caller's string is never stored in a list shared
      ' with other calls.
      Dim lTableOrViews As New ArrayList
      lTableOrViews.Add(lTableOrView)
      ' Going through AddItems keeps one code path, so single and batch adds follow the same parse
      ' and duplicate rules.
      AddItems(lTableOrViews)
    End Sub

    ''' <summary>Each name goes through ParseAndApply, in list order.</summary>
    Friend Sub AddItems(ByVal lTableOrViews As ArrayList)
      ' lTableOrViews must not be Nothing, or the loop throws. Each element is converted to String
      ' by For Each ... As String, so elements must be strings or convertible to them.
      For Each lTableOrView As String In lTableOrViews
        ' Items are applied one at a time. If a later item throws, earlier ones stay in TableList,
        ' and an empty or malformed name is skipped without stopping the loop.
        ParseAndApply(lTableOrView)
      Next
    End Sub

    ''' <summary>
    ''' Adds the table or view, joined with its schema as PanelWizardStep.JoinTwoParts does, to
    ''' the table list once.
    ''' </summary>
    Friend Sub AddTableOrView(ByVal schemaName As String, ByVal tableOrViewName As String)
      ' TableList is created on demand, so adding works whether the list was never set or was set
      ' to Nothing through Tables.
      If TableList Is Nothing Then TableList = New ArrayList
      ' Note the argument order: the table or view name is passed first and the schema second.
      Dim entry As String = PanelWizardStep.JoinTwoParts(tableOrViewName, schemaName)
      ' ArrayList.Contains compares with String.Equals, which is ordinal and case-sensitive. Two
      ' entries that differ only in letter case are both kept, while an exact repeat is ignored.
      If Not TableList.Contains(entry) Then TableList.Add(entry)
    End Sub

#End Region

#Region "Base Form Functions"

    ''' <summary>
    ''' This handler has no Handles clause, so it responds to the form's Activated event only when
    ''' attached with AddHandler.
    ''' </summary>
    Private Sub PanelBuilderWizardDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
      ' Every exception is swallowed, so a failure while applying the jump is not reported.
      Try
        ' While the form is hidden, only the bold-for-non-default display setting is turned on and
        ' no pending jump is applied.
        If Not Me.Visible Then
          ' This is set on every hidden activation, and nothing in this handler sets it back to
          ' False. The Return inside Try leaves the handler without reaching the wizard call.
          PropertyBag.DisplayBoldForNonDefaultValue = True
          Return
        End If

        ' Forwards to the active wizard's ApplyPendingJump on every activation while the form is
        ' visible.
        If Not IsNothing(ActiveWizard) Then
          ' ApplyPendingJump runs on each visible activation, not just the first. The wizard
          ' receiving it is whatever ActiveWizard holds at that moment.
          ActiveWizard.ApplyPendingJump()
        End If

      Catch ex As Exception
      End Try
    End Sub

#End Region

  End Class

End Namespace
