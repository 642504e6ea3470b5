Imports GalvaVik.Designer
Imports GalvaVik.Designer.Schema
Imports System.Collections.Generic
Imports System.Collections
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Security.Permissions
Imports System.Web.UI
Imports GalvaVik.Designer.CustomDataGrid
Imports System.Web.UI.HtmlControls.HtmlControl
Imports System.Diagnostics
Imports System.Web
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports BaseClasses.Utils
Imports Parser
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes

Namespace DesignerUI
Partial Friend Class PageDesignerPanel
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' A user control for designing one panel of a page (or the page itself). Tab pages on the left
    ''' list the items of the design, and a grid editor holds the layout. LoadPage stores the page
    ''' definition, then LoadControlsInit picks the current panel by name, takes over the page's
    ''' used names and refills the buttons tab from that panel. The grid's events keep UsedNames in
    ''' step: LayoutChanged gives each added tag a unique name, and removed tags hand their names
    ''' back through CdfAddDependency. LoadControlsInit has to run before grid events arrive,
    ''' because LayoutChanged reads UsedNames directly. Small holder classes and the buttons tab
    ''' page sit beside the panel.
    ''' </summary>
    Friend Const FieldValueKey As String = "FieldValue"
    Friend Const FieldLabelKey As String = "FieldLabel"
    Friend Const PanelsKey As String = "Panels"
    Friend Const OtherKey As String = "Other"
    Friend Const NoObjectKey As String = "NoObject"
    Friend Const RecordKey As String = "Record"
    Friend Const TableKey As String = "Table"
    Friend Const FiltersKey As String = "Filters"
    Friend Const ButtonsKey As String = "Buttons"
    Friend Const FieldFiltersKey As String = "FieldFilters"
    Friend Const AboveColumnFiltersKey As String = "AboveColumnFilters"
    Friend Const SearchFiltersKey As String = "SearchFilters"
    Friend Const TotalsKey As String = "Totals"
    Friend Const RowButtonsKey As String = "RowButtons"

    Friend SelectedItems As System.Collections.ArrayList
    Friend IsUpdating As Boolean
    Friend IsLayoutPending As Boolean
    Friend HitInfo As System.Windows.Forms.DataGridView.HitTestInfo
    Friend DragRectangle As System.Drawing.Rectangle
    ''' <summary>
    ''' Upper-cased identifiers already taken on the page, stored as keys with empty-string values.
    ''' LoadControlsInit fills it, LayoutChanged adds to it, and CdfAddDependency and
    ''' RemoveOldMasterHtml remove from it.
    ''' </summary>
    Friend UsedNames As System.Collections.Hashtable
    Friend PanelNameText As String
    Friend PanelTypeText As String
    Friend TabTitleText As String
    Friend TagNameText As String
    Friend LayoutText As String
    Friend SelectedTabText As String
    Friend DesignerSettingsField As ApplicationDataCache
    Friend ControlItemsField As InternalNamedTable()
    Friend ValueTableField As System.Collections.Hashtable
    Friend ItemListField As System.Collections.ArrayList
    Friend HasChangesField As Boolean
    Friend ConnectionField As BaseClasses.Configuration.DatabaseConnection
    Friend PageNameField As String
    Friend ComponentSettingsField As GalvaVik.Designer.Schema.TableDefinition2
    Friend TabNameField As String
    Friend PanelListField As System.Collections.ArrayList
    Friend QueryField As QueryDefinition
    Friend PageField As GalvaVik.Designer.PageDefinition
    Friend CurrentPanelField As GalvaVik.Designer.PanelControl
    Friend ComponentDefField As PageConfiguratorControl.PanelInfo
    Friend LookupField As System.Collections.Hashtable

    Friend WithEvents FieldTabField As FieldValueTabPage
    Friend WithEvents LabelTabField As FieldLabelTabPage
    Friend WithEvents PanelTabField As PanelsTabPage
    Friend WithEvents OtherTabField As OtherTabPage
    Friend WithEvents RecordTabField As NoObjectTabPage
    Friend WithEvents FilterTabField As FiltersTabPage
    Friend WithEvents ButtonsTabField As ButtonsTabPage
    Friend WithEvents RowButtonsTabField As FieldsTabPage
    Friend WithEvents AboveFilterTabField As ColumnFilterTabPage
    Friend WithEvents TotalsTabField As FieldTreePage

    Friend WithEvents DisplayStyleMenuItemField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InitialValueMenuItemField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataBindingMenuItemField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QueryMenuItemField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComponentSecurityMenuItemField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplicationSecurityMenuItemField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SecurityMenuItemField As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AttributesMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend IsModified As Boolean
    Friend ShowHidden As Boolean
    Friend IsReadOnly As Boolean
    ''' <summary>
    ''' Name of the panel last asked for. GoToTab reloads with it, and
    ''' SetPropertyMenuStringAndEnableState overwrites it whenever it sets up a menu item.
    ''' </summary>
    Friend ActivePanelName As String

    Friend Shared IsLoadingPage As Boolean = False
    Friend Shared IsRefreshing As Boolean = False

    Friend Property DesignerSettings() As ApplicationDataCache
        Get
            Return DesignerSettingsField
        End Get
        Set(ByVal value As ApplicationDataCache)
            DesignerSettingsField = value
        End Set
    End Property

    Friend ReadOnly Property ControlItems() As InternalNamedTable()
        Get
            Return ControlItemsField
        End Get
    End Property

    Friend Property ValueTable() As System.Collections.Hashtable
        Get
            Return ValueTableField
        End Get
        Set(ByVal value As System.Collections.Hashtable)
            ValueTableField = value
        End Set
    End Property

    Friend Property ItemList() As System.Collections.ArrayList
        Get
            Return ItemListField
        End Get
        Set(ByVal value As System.Collections.ArrayList)
            ItemListField = value
        End Set
    End Property

    Friend Property HasChanges() As Boolean
        Get
            Return HasChangesField
        End Get
        Set(ByVal value As Boolean)
            HasChangesField = value
        End Set
    End Property

    Friend Property Connection() As BaseClasses.Configuration.DatabaseConnection
        Get
            Return ConnectionField
        End Get
        Set(ByVal value As BaseClasses.Configuration.DatabaseConnection)
            ConnectionField = value
        End Set
    End Property

    Friend Property PageName() As String
        Get
            Return PageNameField
        End Get
        Set(ByVal value As String)
            PageNameField = value
        End Set
    End Property

    Friend Property ComponentSettings() As GalvaVik.Designer.Schema.TableDefinition2
        Get
            Return ComponentSettingsField
        End Get
        Set(ByVal value As GalvaVik.Designer.Schema.TableDefinition2)
            ComponentSettingsField = value
        End Set
    End Property

    Friend Property TabName() As String
        Get
            Return TabNameField
        End Get
        Set(ByVal value As String)
            TabNameField = value
        End Set
    End Property

    Friend Property PanelList() As System.Collections.ArrayList
        Get
            Return PanelListField
        End Get
        Set(ByVal value As System.Collections.ArrayList)
            PanelListField = value
        End Set
    End Property

    Friend Property Query() As QueryDefinition
        Get
            Return QueryField
        End Get
        Set(ByVal value As QueryDefinition)
            QueryField = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the shared DefaultFieldValueText. That starts as "FieldValue" but is a writable
    ''' shared field, so one value serves every panel.
    ''' </summary>
    Friend Shared ReadOnly Property DefaultFieldValue() As String
        Get
            Return DefaultFieldValueText
        End Get
    End Property

    Friend ReadOnly Property CurrentPage() As GalvaVik.Designer.PageDefinition
        Get
            Return PageField
        End Get
    End Property

    ''' <summary>
    ''' The panel LoadControlsInit chose. It is Nothing while the page itself is being designed, and
    ''' ButtonsTabPage.PopulateTree reads it to list buttons.
    ''' </summary>
    Friend Property CurrentPanel() As GalvaVik.Designer.PanelControl
        Get
            Return CurrentPanelField
        End Get
        Set(ByVal value As GalvaVik.Designer.PanelControl)
            CurrentPanelField = value
        End Set
    End Property

    Friend Property ComponentDef() As PageConfiguratorControl.PanelInfo
        Get
            Return ComponentDefField
        End Get
        Set(ByVal value As PageConfiguratorControl.PanelInfo)
            ComponentDefField = value
        End Set
    End Property

    Friend Property Lookup() As System.Collections.Hashtable
        Get
            Return LookupField
        End Get
        Set(ByVal value As System.Collections.Hashtable)
            LookupField = value
        End Set
    End Property


#Region "Form Utilities"

    ''' <summary>
    ''' Stores the page and then loads the configurator's panel. A Nothing value table keeps the
    ''' table already held. The starting tab is passed as Nothing, which is the enum's zero value.
    ''' </summary>
    Friend Sub LoadPage(ByVal info As PageConfiguratorControl.PanelInfo, ByVal pageDef As GalvaVik.Designer.PageDefinition, ByVal componentDef As ComponentDefinitions.ComponentDefinition, Optional ByVal valueTable As System.Collections.Hashtable = Nothing, Optional ByVal goToAttributeTab As Boolean = False)
        PageField = pageDef
        If valueTable IsNot Nothing Then
            ValueTableField = valueTable
        End If
        Me.LoadControlsInit(info, Nothing, goToAttributeTab)
    End Sub

    ''' <summary>
    ''' Each Display handler reloads the active panel through GoToTab, naming its own starting tab.
    ''' </summary>
    Private Sub DisplayPropertiesTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.GoToTab(DesignerStartup.StartingTab.Properties)
    End Sub

    Private Sub DisplaySecurityTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.GoToTab(DesignerStartup.StartingTab.Security)
    End Sub

    ''' <summary>
    ''' Uses the same Security tab as DisplaySecurityTab, but with the attribute flag set.
    ''' </summary>
    Private Sub DisplayAttributesTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.GoToTab(DesignerStartup.StartingTab.Security, True)
    End Sub

    Private Sub DisplayDataTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.GoToTab(DesignerStartup.StartingTab.Record)
    End Sub

    Private Sub DisplayInitializeTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.GoToTab(DesignerStartup.StartingTab.Initialize)
    End Sub

    Private Sub DisplayBindingsTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.GoToTab(DesignerStartup.StartingTab.Bindings)
    End Sub

    Private Sub DisplayStylesTab(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.GoToTab(DesignerStartup.StartingTab.Styles)
    End Sub

    ''' <summary>
    ''' Each added tag gets an identifier. A tag with none whose name starts with "gen:" takes the
    ''' text after its last colon as NAME. The identifier is then made unique against UsedNames and
    ''' written back into whichever attribute holds it.
    ''' </summary>
    Private Sub LayoutChanged(ByVal e As ChangeOnQEEventArgs) Handles DataGridEditorField.LayoutChanged

        Dim t As Parser.Tag
        For Each t In e.AddedTag
            Dim newId As String = Nothing

            If t.HasIdentifier Then
                newId = t.Identifier
            ElseIf t.Name.StartsWith("gen:", StringComparison.InvariantCultureIgnoreCase) Then
                ' Only the last colon-separated part is used, so a tag named "gen:Label" gets NAME
                ' "Label" and that becomes the new identifier.
                Dim s() As String = t.Name.Split(":"c)
                If s.Length > 0 Then
                    t.UpdateAttribute("NAME", s(s.Length - 1))
                    newId = t.Identifier
                End If
            End If

            If newId IsNot Nothing Then
                Dim i As Integer = 1
                ' The comparison is case-insensitive because keys are upper-cased. Trim removes
                ' digits at both ends before the counter is appended. For example, with "BUTTON"
                ' and "BUTTON1" taken, "Button" becomes "Button1" (taken) and then "Button2". The
                ' counter restarts at 1 for each tag.
                While UsedNames.Contains(StringUtils.InvariantUCase(newId))
                    ' The new identifier we were about to assign exists
                    ' Add a number (1, 2, 3, ...) to the end of it.

                    newId = newId.Trim("0123456789".ToCharArray)
                    newId = newId & i.ToString()
                    i = i + 1
                End While

                ' The name attribute is checked before id, and only the attribute whose value
                ' equals the current identifier is rewritten.
                If t.GetAttribute("name") = t.Identifier Then
                    t.UpdateAttribute("name", newId)
                ElseIf t.GetAttribute("id") = t.Identifier Then
                    t.UpdateAttribute("id", newId)
                End If

                ' Registered upper-cased like every key, so a later tag in the same event cannot
                ' take the same name. Hashtable.Add throws on a key that is already present.
                Dim id As String = StringUtils.InvariantUCase(t.Identifier)
                UsedNames.Add(id, "")
            End If
        Next


        ' Removed tags give their names back. A missing or empty array is skipped.
        If e.RemovededTag IsNot Nothing AndAlso e.RemovededTag.Length > 0 Then
            Me.CdfAddDependency(e.RemovededTag)
        End If
    End Sub

    Private Sub NewControlDropped(ByVal t() As Tag) Handles DataGridEditorField.NewControlDropping
    End Sub

    ''' <summary>
    ''' Here e.Tag is an array of tags. A missing event or a missing array returns without touching
    ''' UsedNames.
    ''' </summary>
    Private Sub TagRemovedFromCell(ByVal e As RemoveFromCellEventArgs) Handles DataGridEditorField.TagRemovedFromCell
        If e IsNot Nothing Then
            If e.Tag Is Nothing Then
                Return
            End If
            Me.CdfAddDependency(e.Tag)
        End If
    End Sub


    ''' <summary>
    ''' Pairs a column definition with a related flag and a panel type name. The constructor's first
    ''' two assignments are overwritten at once by the arguments.
    ''' </summary>
    Friend Class PanelInfo
        Friend Sub New(ByVal isRelated As Boolean, ByVal info As Designer.ColumnInfo, ByVal typeName As String)
            Me.RelatedFlag = False
            Me.DefinitionValue = Nothing
            Me.RelatedFlag = isRelated
            Me.DefinitionValue = info
            Me.PanelTypeName = typeName
        End Sub

        Friend RelatedFlag As Boolean
        Friend DefinitionValue As Designer.ColumnInfo

        ''' <summary>
        ''' PanelQuery reports the related flag exactly as the constructor received it.
        ''' </summary>
        Friend ReadOnly Property PanelQuery() As Boolean
            Get
                Return Me.RelatedFlag
            End Get
        End Property

        Friend ReadOnly Property Definition() As Designer.ColumnInfo
            Get
                Return Me.DefinitionValue
            End Get
        End Property

        ''' <summary>
        ''' Names of panel and button kinds. The last three match the kinds ButtonInfo accepts.
        ''' </summary>
        Friend Const ShowRecordOption As String = "ShowRecord"
        Friend Const ShowTableOption As String = "ShowTable"
        Friend Const EditRecordOption As String = "EditRecord"
        Friend Const EditTableOption As String = "EditTable"

        Friend Const ButtonOption As String = "Button"
        Friend Const RowSelectCheckboxOption As String = "RowSelectCheckbox"
        Friend Const SelectAllCheckboxOption As String = "SelectAllCheckbox"

        Friend PanelTypeName As String


        Friend ReadOnly Property PanelType() As String
            Get
                Return Me.PanelTypeName
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Wraps a button prototype together with its kind. Any kind other than Button,
    ''' RowSelectCheckbox or SelectAllCheckbox falls back to Button, so "Link" is stored as
    ''' "Button".
    ''' </summary>
    Friend Class ButtonInfo

        Friend Sub New(ByVal buttonProtoType As ButtonControl, Optional ByVal oType As String = "Button")
            Me.ButtonTypeText = "Button"

            Me.m_button = buttonProtoType
            Select Case oType
                Case "Button", "RowSelectCheckbox", "SelectAllCheckbox"
                    Me.ButtonTypeText = oType

                Case Else
                    Me.ButtonTypeText = "Button"

            End Select

        End Sub

        Friend ReadOnly Property ButtonType() As String
            Get
                Return Me.ButtonTypeText
            End Get
        End Property

        Friend ButtonTypeText As String

        Friend ReadOnly Property Button() As ButtonControl
            Get
                Return Me.m_button
            End Get
        End Property

        Friend m_button As ButtonControl

    End Class

    ''' <summary>
    ''' A name and value pair of strings. Both start empty rather than Nothing, so callers can read
    ''' them without a null check.
    ''' </summary>
    Friend Class NameValuePair2
        Public Sub New()
            Me.NameText = ""
            Me.ValueText = ""
        End Sub


        Friend Property Name() As String
            Get
                Return Me.NameText
            End Get
            Set(ByVal value As String)
                Me.NameText = value
            End Set
        End Property

        Friend NameText As String

        Friend Property Value() As String
            Get
                Return Me.ValueText
            End Get
            Set(ByVal value As String)
                Me.ValueText = value
            End Set
        End Property

        Friend ValueText As String


    End Class



#End Region


    ''' <summary>
    ''' Shared, so every panel reads the same value through DefaultFieldValue.
    ''' </summary>
    Friend Shared DefaultFieldValueText As String = "FieldValue"

    ''' <summary>
    ''' Parses the generated HTML and unwraps every gen:tabcontainer start tag and then every
    ''' gen:tabpanel start tag, moving their children up. The matching entries are dropped from the
    ''' current panel's lists. Requires CurrentPanelField and UsedNames to be set. Returns the
    ''' reprinted HTML.
    ''' </summary>
    Private Function RemoveOldMasterHtml(ByVal genHtml As String) As String
        Dim aspParser As New Parser.ASPXParser()

        Dim genAndAspInCurrentDomLevel As ArrayList
        aspParser.Parse(genHtml)
        genAndAspInCurrentDomLevel = aspParser.GenAndAspInCurrentDomLevel

        ' Let's remove tab containers and tab panels.  No need to tell users to delete these.
        For Each t As Tag In genAndAspInCurrentDomLevel
            ' Only start tags are handled; RemoveTagAndMoveChildrenUp is given the start tag. The
            ' container's name is also taken out of UsedNames.
            If StringUtils.InvariantEquals(t.Name, "gen:tabcontainer", True) AndAlso t.TagType = TagType.Start Then
                aspParser.RemoveTagAndMoveChildrenUp(t)
                UsedNames.Remove(StringUtils.InvariantUCase(t.Identifier))

                Dim al As New ArrayList
                For Each tc As TabContainer In CurrentPanelField.TabContainersList
                    If Not StringUtils.InvariantEquals(t.GetAttribute("Name"), tc.Name, True) Then
                        al.Add(tc)
                    End If
                Next
                ' The array is rebuilt rather than edited in place. Every container whose name
                ' differs from the tag's Name attribute (compared case-insensitively) is kept, so
                ' three containers with one match leave two.
                CurrentPanelField.TabContainersList = CType(al.ToArray(GetType(TabContainer)), TabContainer())

            End If
        Next

        ' Panels are matched on the tag's identifier, not on its Name attribute, and their names
        ' stay in UsedNames.
        For Each t As Tag In genAndAspInCurrentDomLevel
            If StringUtils.InvariantEquals(t.Name, "gen:tabpanel", True) AndAlso t.TagType = TagType.Start Then
                aspParser.RemoveTagAndMoveChildrenUp(t)
                Dim al As New ArrayList
                For Each tp As TabPanel In CurrentPanelField.TabPanelsList
                    If Not StringUtils.InvariantEquals(t.Identifier, tp.Name, True) Then
                        al.Add(tp)
                    End If
                Next
                CurrentPanelField.TabPanelsList = CType(al.ToArray(GetType(TabPanel)), TabPanel())
            End If
        Next

        ' The result is the parser's reprinted markup, not the input string with pieces cut out.
        Return aspParser.PrettyPrint(True)
    End Function


    ''' <summary>
    ''' Dynamically switch  to a tab.Typically called after 'Gen XXX...' from quick editor or Application Designer. 
    ''' </summary>
    ''' <param name="startingTab">Goes to a particular tab after loading control </param>
    ''' <remarks>Need tension free way to get rid of this function.</remarks>
    Private Sub GoToTab(Optional ByVal startingTab As DesignerStartup.StartingTab = DesignerStartup.StartingTab.Styles, Optional ByVal bGoToAttributeTab As Boolean = False)
        ' Reloads the panel named in ActivePanelName, so the menu handlers keep the same panel
        ' while switching tabs.
        Me.LoadControlsInit(ActivePanelName, startingTab, bGoToAttributeTab)
    End Sub

    ''' <summary>
    ''' Sets ActivePanelName to the key if one is given, else to the current panel's name, else to
    ''' "". It then works out a panel type for the menu text when none was passed.
    ''' </summary>
    Private Sub SetPropertyMenuStringAndEnableState(ByVal oInUseMenuItem As System.Windows.Forms.ToolStripMenuItem, ByVal keyString As String, ByVal oPanelType As String)
        If keyString Is Nothing OrElse keyString.Trim() = "" Then
            If Not CurrentPanelField Is Nothing Then
                ActivePanelName = CurrentPanelField.Name

            Else
                ActivePanelName = ""
            End If
        Else
            ActivePanelName = keyString
        End If

        If oPanelType Is Nothing OrElse oPanelType.Trim() = "" Then
            If Not CurrentPanelField Is Nothing Then
                ' A multi-record panel gives "table" and a one-record panel gives "record". A
                ' blank panel returns without touching the menu item. A panel of any other kind
                ' leaves the type blank, which disables the item.
                If DesignTemplateHelper.IsMultipleRecordsPanel(CurrentPanelField.PanelType) Then
                    oPanelType = "table"
                ElseIf DesignTemplateHelper.IsOneRecordPanel(CurrentPanelField.PanelType) Then
                    oPanelType = "record"
                ElseIf DesignTemplateHelper.IsBlankPanel(CurrentPanelField.PanelType) Then
                    ' Nothing to do.
                    Return
                End If
            Else
                ' Without a current panel, a blank key means the page itself and gives "page". A
                ' key that names something gives "", which disables the item.
                If keyString Is Nothing OrElse keyString.Trim() = "" Then
                    oPanelType = "page"
                Else
                    oPanelType = ""
                End If
            End If
        End If

        Me.SetPropertyMenuString(oInUseMenuItem, oPanelType)

    End Sub

    ''' <summary>Loads the panel the page configurator picked (by its control name).</summary>
    Friend Sub LoadControlsInit(ByVal info As PageConfiguratorControl.PanelInfo, ByVal startingTab As DesignerStartup.StartingTab, ByVal goToAttributeTab As Boolean)
        ' A Nothing info yields a Nothing name, which makes the page itself the thing being
        ' designed.
        Dim panelName As String = Nothing
        If info IsNot Nothing Then
            panelName = info.ControlName
        End If
        Me.LoadControlsInit(panelName, startingTab, goToAttributeTab)
    End Sub

    ''' <summary>
    ''' Makes the named panel of the current page the one being designed: the names already
    ''' used on the page are taken over (so new tags get fresh names) and the buttons tab shows
    ''' the panel's buttons. A blank name, or one the page lacks, designs the page itself.
    ''' </summary>
    Friend Sub LoadControlsInit(ByVal panelName As String, ByVal startingTab As DesignerStartup.StartingTab, ByVal goToAttributeTab As Boolean)
        ' Everything is reset first, so a failed lookup leaves no panel or names from an earlier
        ' load.
        ActivePanelName = panelName
        CurrentPanelField = Nothing
        UsedNames = Nothing
        If PageField IsNot Nothing Then
            If panelName IsNot Nothing AndAlso panelName.Trim() <> "" Then
                CurrentPanelField = PageField.FindPanelByName(panelName)
            End If
            UsedNames = PageField.GetUniqueNameList()
        End If
        ' Without a page, or when the page returns no list, an empty table keeps LayoutChanged and
        ' CdfAddDependency working.
        If UsedNames Is Nothing Then
            UsedNames = New System.Collections.Hashtable()
        End If
        ' The buttons tab is refreshed last, after CurrentPanelField is set, because PopulateTree
        ' reads CurrentPanel.
        If ButtonsTabField IsNot Nothing Then
            ButtonsTabField.Owner(Me)
        End If
    End Sub

    ''' <summary>
    ''' Tags taken out of the layout give their names back, so a later tag may use them again.
    ''' The grid reports one removal both as a layout change and as a cell removal; the second
    ''' report finds the names already gone.
    ''' </summary>
    Friend Sub CdfAddDependency(ByVal removedTags As Parser.Tag())
        ' UsedNames is Nothing until LoadControlsInit first runs, and removals then do nothing.
        ' Hashtable.Remove ignores keys it does not have, which lets the second report of a
        ' removal pass quietly.
        If removedTags Is Nothing OrElse UsedNames Is Nothing Then
            Return
        End If
        For Each t As Parser.Tag In removedTags
            If t IsNot Nothing AndAlso t.HasIdentifier Then
                UsedNames.Remove(StringUtils.InvariantUCase(t.Identifier))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The panel type ("table", "record" or "page") heads the item's own text, e.g.
    ''' "Table Display Style..."; a blank type (a panel of no known kind) disables the item.
    ''' </summary>
    Friend Sub SetPropertyMenuString(ByVal menuItem As System.Windows.Forms.ToolStripMenuItem, ByVal panelType As String)
        ' A Nothing item is ignored, so callers may pass menu items that were never created.
        If menuItem Is Nothing Then
            Return
        End If
        ' The item's own text is kept in its Tag at the first call, so the type is not added twice.
        Dim ownText As String = TryCast(menuItem.Tag, String)
        If ownText Is Nothing Then
            ownText = menuItem.Text
            menuItem.Tag = ownText
        End If
        If panelType Is Nothing OrElse panelType.Trim() = "" Then
            menuItem.Text = ownText
            menuItem.Enabled = False
        Else
            ' ProperCase lowers everything after the first letter, so "TABLE" and "table" both
            ' give "Table Display Style...".
            menuItem.Text = StrConv(panelType.Trim(), VbStrConv.ProperCase) & " " & ownText
            menuItem.Enabled = True
        End If
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.TabControlField = New System.Windows.Forms.TabControl()
        Me.FieldTabField = New FieldValueTabPage()
        Me.LabelTabField = New FieldLabelTabPage()
        Me.PanelTabField = New PanelsTabPage()
        Me.OtherTabField = New OtherTabPage()
        Me.RecordTabField = New NoObjectTabPage()
        Me.FilterTabField = New FiltersTabPage()
        Me.ButtonsTabField = New ButtonsTabPage()
        Me.RowButtonsTabField = New FieldsTabPage()
        Me.AboveFilterTabField = New ColumnFilterTabPage()
        Me.TotalsTabField = New FieldTreePage()
        Me.DataGridPanelField = New System.Windows.Forms.Panel()
        Me.DataGridEditorField = New GalvaVik.Designer.CustomDataGrid.DataGridEditor()
        Me.DisplayStyleMenuItemField = New System.Windows.Forms.ToolStripMenuItem()
        Me.InitialValueMenuItemField = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataBindingMenuItemField = New System.Windows.Forms.ToolStripMenuItem()
        Me.QueryMenuItemField = New System.Windows.Forms.ToolStripMenuItem()
        Me.ComponentSecurityMenuItemField = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApplicationSecurityMenuItemField = New System.Windows.Forms.ToolStripMenuItem()
        Me.SecurityMenuItemField = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttributesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControlField.SuspendLayout()
        Me.DataGridPanelField.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControlField
        '
        Me.TabControlField.Controls.Add(Me.FieldTabField)
        Me.TabControlField.Controls.Add(Me.LabelTabField)
        Me.TabControlField.Controls.Add(Me.PanelTabField)
        Me.TabControlField.Controls.Add(Me.OtherTabField)
        Me.TabControlField.Controls.Add(Me.RecordTabField)
        Me.TabControlField.Controls.Add(Me.FilterTabField)
        Me.TabControlField.Controls.Add(Me.ButtonsTabField)
        Me.TabControlField.Controls.Add(Me.RowButtonsTabField)
        Me.TabControlField.Controls.Add(Me.AboveFilterTabField)
        Me.TabControlField.Controls.Add(Me.TotalsTabField)
        Me.TabControlField.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabControlField.Name = "TabControlField"
        Me.TabControlField.Size = New System.Drawing.Size(240, 400)
        Me.TabControlField.TabIndex = 0
        Me.FieldTabField.Name = "FieldTabField"
        Me.FieldTabField.Text = "Field Values"
        Me.LabelTabField.Name = "LabelTabField"
        Me.LabelTabField.Text = "Field Labels"
        Me.PanelTabField.Name = "PanelTabField"
        Me.PanelTabField.Text = "Panels"
        Me.OtherTabField.Name = "OtherTabField"
        Me.OtherTabField.Text = "Other"
        Me.RecordTabField.Name = "RecordTabField"
        Me.RecordTabField.Text = "Record"
        Me.FilterTabField.Name = "FilterTabField"
        Me.FilterTabField.Text = "Filters"
        Me.ButtonsTabField.Name = "ButtonsTabField"
        Me.ButtonsTabField.Text = "Buttons"
        Me.RowButtonsTabField.Name = "RowButtonsTabField"
        Me.RowButtonsTabField.Text = "Row Buttons"
        Me.AboveFilterTabField.Name = "AboveFilterTabField"
        Me.AboveFilterTabField.Text = "Column Filters"
        Me.TotalsTabField.Name = "TotalsTabField"
        Me.TotalsTabField.Text = "Totals"
        '
        'DataGridPanelField
        '
        Me.DataGridPanelField.Controls.Add(Me.DataGridEditorField)
        Me.DataGridPanelField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridPanelField.Name = "DataGridPanelField"
        Me.DataGridPanelField.TabIndex = 1
        '
        'DataGridEditorField
        '
        Me.DataGridEditorField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridEditorField.Name = "DataGridEditorField"
        Me.DataGridEditorField.TabIndex = 0
        '
        'Menu items
        '
        Me.DisplayStyleMenuItemField.Text = "Display Style..."
        Me.InitialValueMenuItemField.Text = "Initial Value..."
        Me.DataBindingMenuItemField.Text = "Data Binding..."
        Me.QueryMenuItemField.Text = "Query..."
        Me.ComponentSecurityMenuItemField.Text = "Component Security..."
        Me.ApplicationSecurityMenuItemField.Text = "Application Security..."
        Me.SecurityMenuItemField.Text = "Security..."
        Me.AttributesMenuItem.Text = "Attributes..."
        '
        'PageDesignerPanel
        '
        Me.Controls.Add(Me.DataGridPanelField)
        Me.Controls.Add(Me.TabControlField)
        Me.Name = "PageDesignerPanel"
        Me.Size = New System.Drawing.Size(640, 400)
        Me.TabControlField.ResumeLayout(False)
        Me.DataGridPanelField.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class

''' <summary>
''' Builds a CodeTelescopeTreeBuilder from the page settings when constructed. Model returns that
''' same builder on every read.
''' </summary>
Friend Class SettingsWrapper
    Friend Sub New(ByVal settings As PageSettings)
        Me.Model2 = New CodeTelescopeTreeBuilder(settings)
    End Sub

    Friend Model2 As CodeTelescopeTreeBuilder
    Friend ReadOnly Property Model() As CodeTelescopeTreeBuilder
        Get
            Return Me.Model2
        End Get
    End Property
End Class

Partial Friend Class ButtonsTabPage
    Inherits System.Windows.Forms.TabPage

#Region "PageDesignerPanel Code"

    Friend Sub New()
        Me.InitializeComponent()
    End Sub

    Friend WithEvents FieldTreeView As System.Windows.Forms.TreeView

    Friend OwnerField As PageDesignerPanel

    Friend ReadOnly Property DesignerPanel() As PageDesignerPanel
        Get
            Return OwnerField
        End Get
    End Property


    ''' <summary>
    ''' Setting the owner refills the tree at once. LoadControlsInit calls this on every load, so
    ''' the list follows the current panel.
    ''' </summary>
    Friend Sub Owner(ByVal oControl As PageDesignerPanel)
        OwnerField = oControl
        Me.PopulateTree()
    End Sub

    Private Sub OnItemDrag(ByVal node As TreeNode)
    End Sub

    ''' <summary>
    ''' One node a button of the designer's current panel; each node carries the drag item
    ''' that drops the button on the layout.
    ''' </summary>
    Friend Sub PopulateTree()
        ' BeginUpdate and EndUpdate stop the tree repainting for each node. Clear runs first, so
        ' each call replaces the list rather than adding to it. With no owner, no panel or no
        ' buttons, the tree is left empty.
        FieldTreeView.BeginUpdate()
        FieldTreeView.Nodes.Clear()
        Dim panel As GalvaVik.Designer.PanelControl = Nothing
        If OwnerField IsNot Nothing Then
            panel = OwnerField.CurrentPanel
        End If
        If panel IsNot Nothing AndAlso panel.Buttons IsNot Nothing Then
            Dim tableName As String = panel.TableName
            ' The class name is worked out once per panel and shared by every button's drag item.
            Dim tableCode As String = GalvaVik.Designer.NamingPolicy.GetClassName(tableName)
            For Each btn As GalvaVik.Designer.ButtonControl In panel.Buttons
                Dim item As New ButtonDragItem(tableName, tableCode, btn, True)
                ' Shows the button's Text, or its Name when Text is Nothing. The two-operand If
                ' tests only for Nothing, so an empty Text shows an empty node.
                Dim node As New TreeNode(If(btn.Text, btn.Name))
                node.Tag = item
                FieldTreeView.Nodes.Add(node)
            Next
        End If
        FieldTreeView.EndUpdate()
    End Sub


#End Region

    ''' <summary>
    ''' Turns AutoScroll off and back on at each resize, so the scroll area is set up again at the
    ''' new size.
    ''' </summary>
    Private Overloads Sub OnResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.AutoScroll = False
        Me.AutoScroll = True
    End Sub


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.FieldTreeView = New System.Windows.Forms.TreeView()
        Me.SuspendLayout()
        '
        'FieldTreeView
        '
        Me.FieldTreeView.Name = "FieldTreeView"
        Me.FieldTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldTreeView.TabIndex = 0
        Me.Controls.Add(Me.FieldTreeView)
        '
        'ButtonsTabPage
        '
        Me.AutoScroll = True
        Me.Name = "ButtonsTabPage"
        Me.Text = "Buttons"
        Me.ResumeLayout(False)
    End Sub
End Class

End Namespace
