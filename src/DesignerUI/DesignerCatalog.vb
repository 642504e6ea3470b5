' Defines the vocabulary of a designer's tree view: a catalog of node kinds, a set of "telescope"
' zoom levels, a tree node that carries a kind, a value string and a payload, and per-layer option
' classes that give each tree its start level and the levels it offers. Shared properties convert
' between level names, levels, display names and description resources. ItemDescription(String)
' passes its string through TelescopeLevelFromString before the lookup. The layer display names
' are constants shared by ItemName and ItemDescription. LayerLevelOptions and both description and
' name lookups consult DesignerContext or EditionManager on every read, so their results can vary
' with the framework or edition in use.
#Region " Option Statements "

Option Strict On
Option Explicit On

#End Region

#Region " Imports Statements "

Imports GalvaVik.Designer

#End Region

Namespace DesignerUI

    ''' <summary>
    ''' Holds no instance state of its own: every member is a constant, a nested type or a Shared
    ''' property, so callers use it without creating an instance.
    ''' </summary>
    Public Class DesignerCatalog

        ''' <summary>
        ''' Display names that ItemName returns for the four Layers_* levels; the two stored
        ''' procedure names are also returned by ItemDescription.
        ''' </summary>
        Friend Const PresentationLayerName As String = "Presentation Layer"
        Friend Const BusinessLayerName As String = "Business Layer"
        Friend Const DataAccessLayerName As String = "Data Access Layer"
        Friend Const StoredProceduresName As String = "Stored Procedures"
        ''' <summary>
        ''' Returned in place of StoredProceduresName whenever EditionManager reports the
        ''' StoredProcedure feature as unavailable.
        ''' </summary>
        Friend Const StoredProceduresEnterpriseName As String = "Stored Procedures (Enterprise only)"

        ''' <summary>
        ''' Kinds of node in the designer tree. No member has an explicit value, so values count
        ''' from Invalid = 0 in declaration order; inserting or moving a member shifts the number of
        ''' every later member, which matters to anything that keeps these kinds as integers. The
        ''' names also act as text through ToString, so renaming a member changes its string form.
        ''' </summary>
        Public Enum NodeTypes
            'Invalid type
            Invalid
            'NODE TYPES THAT ARE USED IN TREE
            '=========================================================================
            '1. GeneratorNodes
            '=========================================================================
            RecordGen               '1a. Record Generated Node
            ''' <summary>
            ''' Values come from position alone: Invalid is 0, RecordGen 1, TableGen 2, SqlTableGen
            ''' 3. The numbered tags in the trailing comments are labels only and do not set any
            ''' value.
            ''' </summary>
            TableGen                '1b. Table Generated Node
            SqlTableGen             '1c. SqlTable Generated Node
            BaseTableControl        '2d. BaseTableControl
            BaseRecordControl       '2e. BaseRecordControl
            BaseApplicationTableControl       '2f. BaseApplicationTableControl
            BaseApplicationRecordControl      '2g. BaseApplicationRecordControl
            BaseTableRecordControl  '2h. BaseTableRecordControl
            '=========================================================================
            '2. ProjectNodes
            '=========================================================================
            ApplicationName         '2a. Project Directory (aka application)
            ''' <summary>
            ''' These layer kinds parallel the Layers_* members of TelescopeLevels, but the two
            ''' enums are numbered separately (PresentationLayer here is not the same number as
            ''' Layers_PresentationLayer), so a value must not be cast from one enum to the other.
            ''' </summary>
            PresentationLayer       '2b. Presentation Layer
            BusinessLayer           '2c. Business Layer
            DataAccessLayer         '2d. Data Access Layer
            StoredProceduresLayer   '2e. Stored Procedure Layer
            Layer                   '2f. Layers
            Folder                  '2g. Folders
            Page                    '3a. Page
            PageClass               '4a. ExtendedPage class
            BasePageClass           '4b. BasePage Class
            ClassGroupings          '5a. Class Groupings
            ControlGroupings        '5b. Control Groupings
            OverridesEventsGroupings '5c. Overrides, Events, Groupings
            GeneralGroupings        '5d. General Groupings
            DirectoryGroupings      '5e. Directory Groupings 
            SystemObject            '6a. System Object
            SystemControl           '6b. System Control
            SystemBaseRecord        '6c. SystemBaseRecord 
            SystemBaseTable         '6dl. SystemBaseTable 
            SystemWebControl             'WebControl
            TemplateControl         '8a. TemplateControl
            UserControl             '8b. UserControl
            UserControlBase         'ASP UserControlBase
            BaseApplicationUserControl 'BaseApplicationUserControl
            BaseRecord             '7a. BaseRecord
            BaseRecordWithPK       '7aa. BaseRecordWithPK
            BaseRecordWithoutPK    '7ab. BaseRecordWith/withoutPK
            BaseVirtualRecordWithoutPK '7ac. BaseVirtualRecordWithoutPK
            PhysicalRecord         '8aa. PhysicalRecord 
            BaseTable               '7b. BaseTable
            BaseTableWithPK         '7ba. BaseTableWithPK
            BaseTableWithoutPK      '7bb. BaseTableWith/withoutPK
            BaseVirtualTableWithoutPK '7bc. BaseVirtualTableWithoutPK
            PhysicalTable           '9a. PhysicalTable
            GenRecord                 '10a. GenRecord 
            StoredProceduresSQLServerAdapter     '11a. StoredProceduresSQLServerAdapter
            MicrosoftDynamicSQLAdapter           '11b. MicrosoftDynamicSQLAdapter
            DynamicSQLServerAdapter              '11c. DynamicSQLServerAdapter
            DATable 'DATable
            DATables 'DATables
            DATableClassWithPK '9a. DATableClassWithPK
            DATableClassWithoutPK '9b. DATableClassWithoutPK
            DARecordClassWithPK '10a. DARecordClassWithPK
            DARecordClassWithoutPK '10b. DARecordClassWithoutPK
            DASqlTableClassWithPK '11a. DASqlTableClassWithPK
            DASqlTableClassWithoutPK '11b. DASqlTableClassWithoutPK
            DATableClassGenWithPK
            DATableClassGenWithoutPK
            DARecordClassGenWithPK
            DARecordClassGenWithoutPK
            DASqlTableClassGenWithPK
            DASqlTableClassGenWithoutPK
            DAViewTableClassWithPK
            DAViewTableClassWithoutPK
            DAViewRecordClassWithPK
            DAViewRecordClassWithoutPK
            DAViewSqlTableClassWithPK
            DAViewSqlTableClassWithoutPK
            DAViewTableClassGenWithPK
            DAViewTableClassGenWithoutPK
            DAViewRecordClassGenWithPK
            DAViewRecordClassGenWithoutPK
            DAViewSqlTableClassGenWithPK
            DAViewSqlTableClassGenWithoutPK
            DAQueryVirtualTable
            DAQueryKeylessVirtualTable
            DAQueryTableClassWithPK '13a. DAQueryTableClassWithPK
            DAQueryTableClassWithoutPK '14a. DAQueryTableClassWithoutPK
            DAQuerySqlTableClassWithPK  '15a. DAQuerySqlTableClassWithPK
            DAQuerySqlTableClassWithoutPK '15a. DAQuerySqlTableClassWithoutPK
            DAQueryTableClassGenWithPK
            DAQueryTableClassGenWithoutPK
            DAQueryVirtualRecord
            DAQueryKeylessVirtualRecord
            DAQueryRecordClassWithPK
            DAQueryRecordClassWithoutPK
            DAQueryRecordClassGenWithPK
            DAQueryRecordClassGenWithoutPK
            DAQuerySqlTableClassGenWithPK
            DAQuerySqlTableClassGenWithoutPK
            GenTable                   '9c. GenTable
            StoredProcedures                      '12. StoredProcedures
            Tables
            Views
            Queries
            MyRecord
            MyTable
            MySqlTable
            RecordControl                 'record control node is only used in tree
            '=========================================================================
            '3. Presentation Layer Event Nodes, 
            '=========================================================================
            OnApplicationEvent 'ApplicationEvent Node
            ModifyRedirectUrl 'ModifyRedirectUrl Node
            SetDataBoundRecordInfo 'SetDataBoundRecordInfo

            'FieldControl Nodes
            UpdateData 'UpdateData
            IsCreateMode 'IsCreateMode
            FieldControlPreSetUIDataEventHandler
            FieldControlPostSetUIDataEventHandler
            FieldControlPreGetUIDataEventHandler
            FieldControlPostGetUIDataEventHandler
            FieldControlPreSetUIData
            FieldControlPostSetUIDataData
            FieldControlPreGetUIData
            FieldControlPostGetUIData
            InitializeFieldControl
            ValidatorInitialized
            ValidateData
            ValidateCheckSum
            GetFieldValue
            GetFieldValueString
            ExportFieldData
            GetFieldListItems
            CreateForeignKeyValueListItems
            CreateFieldValueListItems
            SetFieldValueString
            SetFieldValue
            SetRecordWorkflowState
            GetRecord               'GetRecord
            GetTable                'GetTable
            GetField                'GetField
            GetContainer            'GetContainer

            '=========================================================================
            '4. Presentation Layer Page Class Nodes, subgroups and subsubgroups
            '=========================================================================
            TableViewOrQuery            'Table... subroup
            DotNetPage                  'DotNetPage
            '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
            BasePage                    'BasePage
            CustomBasePage
            '<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
            MyPage                      'MyPage
            MyBasePage
            '>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>
            BaseControl                 'BaseControl
            TableControl                'TableControl
            MyTableControl
            MyHierarchy
            PropertyPage
            PropertyTC
            PropertyRC
            PropertyFieldValue
            PropertyButton
            PropertyCategoryFilter
            PropertySearchFilter
            PropertyLabels
            PropertyLiterals
            PropertyFieldSort
            PropertyHtml
            PropertyMenu
            PropertyRadioButton
            PropertyFieldFilter
            OverridesPage
            OverridesTC                 'TableControl
            OverridesRC                 'RecordControl
            OverridesTableControl                 'TableControl
            OverridesRecordControl                 'RecordControl
            OverridesFieldValue         'ProportyFieldValue
            OverridesButton             'ProportyButton
            OverridesCategoryFilter     'ProportyCategoryFilter
            OverridesSearchFilter       'ProportySearchFilter
            OverridesLabels             'ProportyLabels
            OverridesLiterals           'ProportyLiterals
            OverridesFieldSort          'ProportyFieldSort
            OverridesHtml
            OverridesMenu
            OverridesRadioButton
            OverridesFieldFilter
            EventsPage                  'EventsPage
            EventsTC                    'TableControl
            EventsRC                    'RecordControl
            EventsTableControl                    'TableControl
            EventsRecordControl                    'RecordControl
            EventsFieldValue            'EventsFieldValue
            EventsButton                'EventsButton
            EventsCategoryFilter        'EventsCateoryFilter
            EventsSearchFilter          'EventsSearchFilter
            EventsLabels                'EventsLabels
            EventsLiterals              'EventsLiterals
            EventsFieldSort             'EventsFieldSort
            EventsFieldValueLiteral     'EventsFieldValueLiteral
            EventsHtml
            EventsMenu
            EventsRadioButton
            EventsFieldFilter
            Control                     'RecordControl, TableControl
            OverridableFunctions
            PageLoadingTime
            PageRunningTime
            PageUnloadingTime
            Events
            Functions
            Fields
            DAFields
            OnPreGetUIData
            OnSaveData
            OnPostGetUIData
            Page_Unload_EndTransaction
            CloseWindow
            LabelsAndLiterals
            Labels
            Label
            FieldValueLabel
            LabelDotNet
            Button
            ButtonBase
            ButtonDotNet
            ButtonGalvaVik
            LinkButton
            ListControl
            LinkButtonDotNet
            PushButton
            PushButtonDotNet
            ImageButton
            ImageButtonDotNet 'alterlink
            Image
            Record
            Table
            SqlTable
            SqlView
            View
            Query
            SqlQuery
            FieldValue 'FieldValue
            FieldFilter
            Literals
            FieldValueLiteral
            LiteralDotNet
            LiteralGalvaVik
            LabelGalvaVik
            CheckBoxDotNet
            CheckBox
            BaseCheckBox
            FieldValueCheckBox
            TextBoxDotNet
            TextBox
            BaseTextBox
            FieldValueTextBox
            ListBox
            ListBoxDotNet
            FieldValueListBox
            FieldValueDropDownlist
            DropdownDotNet
            DropDownGalvaVik
            DotNetHTMLControl
            DotNetHTMLInputControl
            GalvavikInputFile
            Dropdown
            FieldSort
            Other                   'Other Controls
            'FieldFilters subsubgroup
            FieldFilters
            CategoryFilter
            SearchFilter
            RangeFilter
            BaseFieldFilter
            BaseFilter
            Html
            RadioButton
            RadioButtonDotNet
            RadioButtonGalvaVik

            'Miscellaneous subgroup
            Pagination
            Text
            Header
            Footer
            Menu
            Images

            '=========================================================================
            '5. Presentation Layer General Nodes
            '=========================================================================
            CommonlyCalledFunctions
            RarelyCalledFunctions
            FormatValue
            ResetInitialValue
            InitialValue
            IsInitialValueCurrentValue
            CurrentValue
            GetSessionNavigationHistory
            IsUpdatesSessionNavigationHistory
            UpdateSessionNavigationHistory
            RemoveCurrentRequestFromSessionNavigationHistory
            RedirectAfterEvent
            SetResponseUncacheable
            Authorize
            EnforceSSL
            RedirectBack
            RedirectToLoginPage
            RedirectToDefaultPage
            RedirectToErrorPage
            RedirectToForbiddenPage
            RedirectToSSLPage
            RegisterClientScript
            RegisterClientFocusScript
            IsReRequest
            ReDataBind
            FindControlRecursively
            LogUnhandledException
            BindingHierarchyParent
            Page_Load_DataBindReRequest
            LoadPageStateFromFile
            LoadPageStateFromCache
            LoadPageStateFromString
            LoadDataAccessSettings
            Page_Init_InitSystem
            Page_Load_InitPageSettings
            OnPreSetUIData
            Page_PreRender_DataBindOnPostBack
            OnPostSetUIData
            BasePage_PreRender
            SavePageStateToFile
            SavePageStateToString
            SavePageStateToCache
            PostSetUIData
            PreSetUIData
            GalvaVikPostBackRedirectEvent
            GalvaVikPrePostBackRedirectEvent
            PostGetUIData
            PreGetUIData
            Init
            Load
            DataBinding
            PreRender
            Unload
            Disposed
            OnDataBinding
            GetDataReader
            CreateNewDataReader
            InitializeDataReader
            InitializeDataReaderFilter
            InitializeDataReaderSortBy
            InitializeDataReaderAlwaysSortBy
            ResetFilterControls
            IsRecordControlDeleted
            ClearLoadedRecordData
            SetLoadedRecordData
            GetSelectedRecordComponent
            AddRecord
            DeleteRecordControl
            DataReader_QueryChanged
            Page_Load_EnsureDataReader
            Page_PreRender_EnsureDataCurrent
            Page_Init_HandlePagePreRenderEvent
            ExportData
            DataReaderChanged
            DatReaderCreated
            ApplicationEvent
            PostChangePageIndex
            PreChangePageIndex
            PostChangePageSize
            RecordControlAdded
            RecordControlDeleted
            RecordDataChanged
            Noninsertable
            DatabaseConnection
            DynamicEventPage
            DynamicOverridePage
            DynamicEventTC
            DynamicOverrideTC
            DynamicEventRC
            DynamicOverrideRC
            DynamicNonInsertablePage
            DynamicNonInsertableTC
            DynamicNonInsertableRC
            'Hyperlink control
            HyperLink
        End Enum

        ''' <summary>
        ''' Zoom levels of the tree, from the single NTier view down to per-layer sublevels.
        ''' TelescopeLevelFromString matches each member by its ToString name, so renaming a member
        ''' changes the string it accepts; a new member needs its own Case there, and in ItemName or
        ''' ItemDescription if it should have a name or description.
        ''' </summary>
        Friend Enum TelescopeLevels
            '>>>>>>>>>single level<<<<<<<<
            NTier
            '>>>>>>>>>three tier levels<<<<<<<<<
            'Layers
            Layers_PresentationLayer
            Layers_BusinessLayer
            Layers_DatabaseLayer
            Layers_StoredProcedureLayer
            'PresentationLayer Sublevels
            PresLayer_Pages
            PresLayer_PageAndControls
            PresLayer_OverridesEventsAndProperties
            'DataBaseLayer Sublevels
            DBLayer_TablesAndViews
            DBLayer_Classes
            DBLayer_MethodsAndFields
            'BusinessLayer Sublevels
            BusinessLayer_Classes
            BusinessLayer_MethodsAndFields
            'StoredProcedureLayer Sublevels
            SprocLayer_StoredProcedures
        End Enum

        ''' <summary>
        ''' Tree node that carries a NodeTypes kind, a value string and a payload object beside the
        ''' standard TreeNode text. The Friend fields back both the public read-only properties and
        ''' the Friend read-write ones, so Type and TreeViewNodeType always report the same kind,
        ''' and setting TreeViewNodeType changes what Type returns.
        ''' </summary>
        Public Class DesignerTreeNode
            Inherits System.Windows.Forms.TreeNode

            'Fields
            '############################################################################
            Friend DataValue As Object
            '============================================================================
            Friend KindValue As NodeTypes
            '============================================================================
            Friend LabelText As String
            '============================================================================

            ''' <summary>
            ''' A node with its text (also its title), kind, value (a file path or a table name) and
            ''' payload.
            ''' </summary>
            Public Sub New(ByVal text As String, ByVal type As NodeTypes, ByVal value As String, ByVal data As Object)
                ' TreeNode shows this text in the tree; the same text also starts LabelText, so
                ' the title and the displayed text agree right after construction.
                MyBase.New(text)
                LabelText = text
                KindValue = type
                ValueText = value
                DataValue = data
            End Sub

            ''' <summary>
            ''' Leaves every field at its default: KindValue is NodeTypes.Invalid (0), while
            ''' ValueText, LabelText and DataValue are Nothing.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' Backs Value; in this class only the parameterised constructor sets it, since Value
            ''' has no setter, though Friend code can still write the field directly.
            ''' </summary>
            Friend ValueText As String

            ''' <summary>
            ''' Exposes the string given as value at construction, read-only to code outside the
            ''' assembly.
            ''' </summary>
            Public ReadOnly Property Value() As String
                Get
                    Return ValueText
                End Get
            End Property

            Public ReadOnly Property Type() As NodeTypes
                Get
                    Return KindValue
                End Get
            End Property
            '============================================================================

            'Properties
            '############################################################################
            Friend Property NodeData() As Object
                Get
                    ' Reads and writes the same DataValue field the constructor fills from its
                    ' data argument.
                    Return DataValue
                End Get
                Set(ByVal value As Object)
                    DataValue = value
                End Set
            End Property
            '============================================================================
            Friend Property TreeViewNodeType() As NodeTypes
                Get
                    Return KindValue
                End Get
                Set(ByVal value As NodeTypes)
                    KindValue = value
                End Set
            End Property
            '============================================================================
            'This property contains the title of a treeview node
            Friend Property TreeViewNodeTitle() As String
                Get
                    ' Returns LabelText, which starts as the constructor's text argument.
                    Return LabelText
                End Get
                Set(ByVal value As String)
                    ' Setting the title changes only LabelText; the node's displayed Text stays as
                    ' it was.
                    LabelText = value
                End Set
            End Property
            '============================================================================

        End Class

        ''' <summary>
        ''' Options for the top-level layers tree: it opens on the presentation layer, which is also
        ''' the first entry of AvailableLevels, so the start level is always in the list.
        ''' </summary>
        Friend Class LayerLevelOptions
            'Contains the welcome treenode level and tree structure
            Friend Shared ReadOnly Property StartLevel() As TelescopeLevels
                Get
                    Return TelescopeLevels.Layers_PresentationLayer
                End Get
            End Property

            Friend Shared ReadOnly Property AvailableLevels() As ArrayList
                Get
                    Dim levels As New ArrayList
                    levels.Add(TelescopeLevels.Layers_PresentationLayer)
                    ' The business layer is listed only when either DesignerContext check is true;
                    ' otherwise the list has three entries: presentation, database, stored
                    ' procedures.
                    If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
                        levels.Add(TelescopeLevels.Layers_BusinessLayer)
                    End If
                    ' Database and stored procedure layers are added unconditionally after the
                    ' optional business layer, so the business layer, when present, sits at index
                    ' 1 and the database layer moves from index 1 to 2.
                    levels.Add(TelescopeLevels.Layers_DatabaseLayer)
                    levels.Add(TelescopeLevels.Layers_StoredProcedureLayer)
                    ' Each read builds a new ArrayList, so a caller may modify the returned list
                    ' without affecting later reads.
                    Return levels
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Presentation page tree: offers NTier, pages, then pages-and-controls, in that order.
        ''' PresLayer_OverridesEventsAndProperties can be parsed and described by this class but is
        ''' not among these levels.
        ''' </summary>
        Friend Class PageLevelOptions
            'Contains the NTierTL treenode level and tree structure
            Friend Shared ReadOnly Property StartLevel() As TelescopeLevels
                Get
                    ' NTier is both the start level and the first available level in the page,
                    ' business, data and stored procedure options alike.
                    Return TelescopeLevels.NTier
                End Get
            End Property

            Friend Shared ReadOnly Property AvailableLevels() As ArrayList
                Get
                    Dim levels As New ArrayList
                    ' The ArrayList holds boxed TelescopeLevels values, so with Option Strict On a
                    ' reader must convert each item back, e.g. CType(levels(0), TelescopeLevels).
                    levels.Add(TelescopeLevels.NTier)
                    levels.Add(TelescopeLevels.PresLayer_Pages)
                    levels.Add(TelescopeLevels.PresLayer_PageAndControls)
                    Return levels
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Business layer tree: offers only NTier and BusinessLayer_Classes;
        ''' BusinessLayer_MethodsAndFields is not listed.
        ''' </summary>
        Friend Class BusinessLevelOptions
            'Contains the BLTL treenode level and tree structure
            Friend Shared ReadOnly Property StartLevel() As TelescopeLevels
                Get
                    Return TelescopeLevels.NTier
                End Get
            End Property

            Friend Shared ReadOnly Property AvailableLevels() As ArrayList
                Get
                    Dim levels As New ArrayList
                    levels.Add(TelescopeLevels.NTier)
                    levels.Add(TelescopeLevels.BusinessLayer_Classes)
                    Return levels
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Data access tree: offers only NTier and DBLayer_TablesAndViews; DBLayer_Classes and
        ''' DBLayer_MethodsAndFields are not listed.
        ''' </summary>
        Friend Class DataLevelOptions
            'Contains the DBTL treenode level and tree structure
            Friend Shared ReadOnly Property StartLevel() As TelescopeLevels
                Get
                    Return TelescopeLevels.NTier
                End Get
            End Property

            Friend Shared ReadOnly Property AvailableLevels() As ArrayList
                Get
                    Dim levels As New ArrayList
                    levels.Add(TelescopeLevels.NTier)
                    levels.Add(TelescopeLevels.DBLayer_TablesAndViews)
                    Return levels
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Stored procedure tree: offers only NTier and SprocLayer_StoredProcedures.
        ''' </summary>
        Friend Class SprocLevelOptions
            'Contains the SLTSA treenode level and tree structure
            Friend Shared ReadOnly Property StartLevel() As TelescopeLevels
                Get
                    Return TelescopeLevels.NTier
                End Get
            End Property


            Friend Shared ReadOnly Property AvailableLevels() As ArrayList
                Get
                    Dim levels As New ArrayList
                    levels.Add(TelescopeLevels.NTier)
                    levels.Add(TelescopeLevels.SprocLayer_StoredProcedures)
                    Return levels
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Operations a button can be given. Values count from Save = 0 in declaration order, so
        ''' ExportToCVS is 6 and Signout is 10; reordering members changes these numbers.
        ''' </summary>
        Friend Enum ButtonOperations
            Save
            Delete
            Add
            Search
            Redirect
            Custom
            ExportToCVS
            ExportToPDF
            ExportToExcel
            Refresh
            Signout
        End Enum

        ''' <summary>
        ''' Converts a level name into a TelescopeLevels value by comparing it with each member's
        ''' name as produced by ToString; the first matching Case wins.
        ''' </summary>
        Friend Shared ReadOnly Property TelescopeLevelFromString(ByVal level As String) As TelescopeLevels
            Get
                Select Case level
                    ' "ApplicationName", the NodeTypes name of the project node, is accepted as an
                    ' alias for the presentation layer, e.g. NodeTypes.ApplicationName.ToString()
                    ' returns Layers_PresentationLayer.
                    Case "ApplicationName"
                        Return TelescopeLevels.Layers_PresentationLayer
                    ' Every other Case uses a member's full name, e.g. "DBLayer_Classes" returns
                    ' DBLayer_Classes; the prefix is part of the name, so "Classes" alone matches
                    ' nothing.
                    Case TelescopeLevels.NTier.ToString
                        Return TelescopeLevels.NTier
                    Case TelescopeLevels.Layers_PresentationLayer.ToString
                        Return TelescopeLevels.Layers_PresentationLayer
                    Case TelescopeLevels.Layers_BusinessLayer.ToString
                        Return TelescopeLevels.Layers_BusinessLayer
                    Case TelescopeLevels.Layers_DatabaseLayer.ToString
                        Return TelescopeLevels.Layers_DatabaseLayer
                    Case TelescopeLevels.Layers_StoredProcedureLayer.ToString
                        Return TelescopeLevels.Layers_StoredProcedureLayer

                        'Presentation Layer Sublevels
                    Case TelescopeLevels.PresLayer_Pages.ToString
                        Return TelescopeLevels.PresLayer_Pages
                    Case TelescopeLevels.PresLayer_PageAndControls.ToString
                        Return TelescopeLevels.PresLayer_PageAndControls
                    Case TelescopeLevels.PresLayer_OverridesEventsAndProperties.ToString
                        Return TelescopeLevels.PresLayer_OverridesEventsAndProperties

                        'Database Layer Sublevels
                    Case TelescopeLevels.DBLayer_Classes.ToString
                        Return TelescopeLevels.DBLayer_Classes
                    Case TelescopeLevels.DBLayer_TablesAndViews.ToString
                        Return TelescopeLevels.DBLayer_TablesAndViews
                    Case TelescopeLevels.DBLayer_MethodsAndFields.ToString
                        Return TelescopeLevels.DBLayer_MethodsAndFields

                        'Business Layer Sublevels
                    Case TelescopeLevels.BusinessLayer_Classes.ToString
                        Return TelescopeLevels.BusinessLayer_Classes
                    Case TelescopeLevels.BusinessLayer_MethodsAndFields.ToString
                        Return TelescopeLevels.BusinessLayer_MethodsAndFields

                        'StoredProcedures Layer Sublevels
                    Case TelescopeLevels.SprocLayer_StoredProcedures.ToString
                        Return TelescopeLevels.SprocLayer_StoredProcedures

                    ' Any string without a Case throws here. A new level needs its own Case before
                    ' it can be parsed.
                    Case Else
                        Throw New Exception("Invalid telescope level:" & level.ToString())
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Gives a display name only for the four Layers_* levels; NTier and every sublevel fall
        ''' through the Select.
        ''' </summary>
        Friend Shared ReadOnly Property ItemName(ByVal item As TelescopeLevels) As String
            Get
                Select Case item
                    Case TelescopeLevels.Layers_PresentationLayer
                        Return PresentationLayerName
                    Case TelescopeLevels.Layers_BusinessLayer
                        Return BusinessLayerName
                    Case TelescopeLevels.Layers_DatabaseLayer
                        Return DataAccessLayerName
                    Case TelescopeLevels.Layers_StoredProcedureLayer
                        ' The stored procedure label depends on the edition: with the feature
                        ' unavailable, the longer Enterprise-only label is returned.
                        If EditionManager.IsFeatureAvailable(EditionManager.Features.StoredProcedure) Then
                            Return StoredProceduresName
                        Else
                            Return StoredProceduresEnterpriseName
                        End If

                End Select
                ' Reached for any level without a Case, so callers must expect Nothing for NTier
                ' and all sublevels.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Maps a level to a resource name: .gif icon names for NTier and the sublevels, .htm page
        ''' names for the presentation and database layers. The stored procedure layer returns the
        ''' same label as ItemName instead of a file name, and Layers_BusinessLayer has no Case, so
        ''' it gets Nothing.
        ''' </summary>
        Friend Shared ReadOnly Property ItemDescription(ByVal item As TelescopeLevels) As String
            Get
                Select Case item

                    ' NTier has a description (an icon name) even though ItemName returns Nothing
                    ' for it.
                    Case TelescopeLevels.NTier
                        Return "CodeTelescopeIconNTier.gif"
                    Case TelescopeLevels.Layers_PresentationLayer
                        Return "Tier_1_The_Presentation_Layer.htm"
                    Case TelescopeLevels.Layers_DatabaseLayer
                        Return "Tier_3_The_Database_Layer.htm"
                    Case TelescopeLevels.Layers_StoredProcedureLayer
                        If EditionManager.IsFeatureAvailable(EditionManager.Features.StoredProcedure) Then
                            Return StoredProceduresName
                        Else
                            Return StoredProceduresEnterpriseName
                        End If
                    Case TelescopeLevels.PresLayer_Pages
                        Return "CodeTelescopeIconPresentationLayerPages.gif"
                    Case TelescopeLevels.PresLayer_PageAndControls
                        Return "CodeTelescopeIconPresentationLayerClassesControls.gif"
                    Case TelescopeLevels.PresLayer_OverridesEventsAndProperties
                        Return "CodeTelescopeIconPresentationLayerEventsOverridesProperties.gif"
                    Case TelescopeLevels.DBLayer_TablesAndViews
                        Return "CodeTelescopeIconDataAccessLayerTablesViews.gif"
                    Case TelescopeLevels.DBLayer_Classes
                        Return "CodeTelescopeIconDataAccessLayerClasses.gif"
                    Case TelescopeLevels.DBLayer_MethodsAndFields
                        Return "CodeTelescopeIconDataAccessLayerFunctions.gif"
                    Case TelescopeLevels.SprocLayer_StoredProcedures
                        Return "CodeTelescopeIconStoredProcedures.gif"
                    ' The business layer sublevels return the same icon names as DBLayer_Classes
                    ' and DBLayer_MethodsAndFields.
                    Case TelescopeLevels.BusinessLayer_Classes
                        Return "CodeTelescopeIconDataAccessLayerClasses.gif"
                    Case TelescopeLevels.BusinessLayer_MethodsAndFields
                        Return "CodeTelescopeIconDataAccessLayerFunctions.gif"

                End Select
                ' Reached for Layers_BusinessLayer, the only TelescopeLevels member without a Case
                ' here.
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Parses first, then looks up: ItemDescription("ApplicationName") becomes
        ''' Layers_PresentationLayer and returns "Tier_1_The_Presentation_Layer.htm". A string that
        ''' TelescopeLevelFromString rejects throws there before any lookup happens.
        ''' </summary>
        Friend Shared ReadOnly Property ItemDescription(ByVal item As String) As String
            Get
                Return ItemDescription(TelescopeLevelFromString(item))
            End Get
        End Property

    End Class

End Namespace
