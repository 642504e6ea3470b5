Imports System.IO
Imports GalvaVik.Designer.SchemaManagement

Namespace Designer

    ''' <summary>
    ''' Holds the pages the Application Wizard creates, per table, and the menu that leads to them.
    ''' The pages of a table are one per kind in PageDefinitions.xml ticked in Application
    ''' Generation Options, in the Page Location chosen there (PlanPage): the kind "ShowTable" gives
    ''' the page ShowOrdersTable in the folder Orders for the table Orders; the list page
    ''' ("ShowTable") carries the table's menu entry. Pages an application already has (found by
    ''' the scanner) are kept as they are and take the place of the planned ones.
    ''' </summary>
    Partial Public Class PredefinedPageManger

        Private Const ListPageKind As String = "ShowTable"

        Private ReadOnly _DirectoryName As String
        ''' <summary>Table folder (upper case) to the ArrayList of its pages, in page-kind order.</summary>
        Private ReadOnly _TablePages As New Hashtable()
        ''' <summary>Table folder (upper case) to the table definition the pages were planned for.</summary>
        Private ReadOnly _TableDefs As New Hashtable()
        Private _ApplicationTheme As String
        Private _ReportStatusProc As StatusMessage.ReportStatusCallBack
        Private ReadOnly _MenuBuilder As PredefinedMenuBuilder

        Public Sub New(ByVal directoryName As String, ByVal pages() As PreDefinedPageProperties)
            _DirectoryName = directoryName
            _ApplicationTheme = DesignerApplicationSettings.Current.Theme
            If pages IsNot Nothing Then
                For Each page As PreDefinedPageProperties In pages
                    GetPagesOf(page.DestinationDirectory).Add(page)
                Next
            End If
            Dim menuPath As String = AppWizardUtils.GetCurrentMenuLayoutFullPath()
            If menuPath = "" Then menuPath = Path.Combine(Path.Combine(CStr(If(directoryName, "")), "Shared"), "Menu.html")
            _MenuBuilder = New PredefinedMenuBuilder(menuPath, _ApplicationTheme, "")
        End Sub

#Region " Properties "

        Public ReadOnly Property MenuBuilder() As PredefinedMenuBuilder
            Get
                Return _MenuBuilder
            End Get
        End Property

        Public ReadOnly Property ApplicationTheme() As String
            Get
                Return _ApplicationTheme
            End Get
        End Property

        Public Property ReportStatusProc() As StatusMessage.ReportStatusCallBack
            Get
                Return _ReportStatusProc
            End Get
            Set(ByVal Value As StatusMessage.ReportStatusCallBack)
                _ReportStatusProc = Value
            End Set
        End Property

#End Region

#Region " Pages "

        ''' <summary>
        ''' The pages of a table; planned (one per page kind ticked, PlanPage) the first time the
        ''' table is asked for. Nothing as table gives no pages.
        ''' </summary>
        Friend Function GetTablePages(ByVal tableDef As XmlTableDefinition, ByVal schemaMgr As SchemaManager) As PreDefinedPageProperties()
            If tableDef Is Nothing Then
                Return New PreDefinedPageProperties() {}
            End If
            Dim folder As String = NameFormatter.ToIdentifier(tableDef.TableName)
            _TableDefs(UCase(folder)) = tableDef
            Dim pages As ArrayList = GetPagesOf(folder)
            If pages.Count = 0 Then
                For Each kind As String In PreDefinedPageScanner.GetPageKinds()
                    Dim page As PreDefinedPageProperties = PlanPage(_DirectoryName, folder, tableDef.TableName, kind)
                    If page IsNot Nothing Then pages.Add(page)
                Next
            End If
            Return CType(pages.ToArray(GetType(PreDefinedPageProperties)), PreDefinedPageProperties())
        End Function

        ''' <summary>The page of that name among the table's pages; with reload, read again as a new plan.</summary>
        Friend Function GetTablePage(ByVal tableDef As XmlTableDefinition, ByVal pageName As String, ByVal schemaMgr As SchemaManager, ByVal reload As Boolean) As PreDefinedPageProperties
            Dim pages() As PreDefinedPageProperties = GetTablePages(tableDef, schemaMgr)
            For i As Integer = 0 To pages.Length - 1
                If String.Compare(pages(i).DestinationLayoutPageName, pageName, True) = 0 Then
                    If reload Then
                        Dim kind As String = GetKindOf(pages(i), tableDef.TableName)
                        If kind IsNot Nothing Then
                            Dim fresh As PreDefinedPageProperties = CreatePage(_DirectoryName, pages(i).DestinationDirectory, tableDef.TableName, kind)
                            fresh.DestinationLayoutPageName = pages(i).DestinationLayoutPageName
                            fresh.PagePanelProps.IsNew = Not File.Exists(fresh.DestinationCDFFullPath)
                            fresh.PanelProps.IsNew = fresh.PagePanelProps.IsNew
                            GetPagesOf(pages(i).DestinationDirectory)(i) = fresh
                            Return fresh
                        End If
                    End If
                    Return pages(i)
                End If
            Next
            Return Nothing
        End Function

        Public Function GetAllPages() As PreDefinedPageProperties()
            Dim all As New ArrayList()
            For Each pages As ArrayList In _TablePages.Values
                all.AddRange(pages)
            Next
            Return CType(all.ToArray(GetType(PreDefinedPageProperties)), PreDefinedPageProperties())
        End Function

        ''' <summary>Forgets the pages of a table removed from the application.</summary>
        Public Sub DeleteSelectedTablePages(ByVal databaseServer As String, ByVal databaseName As String, ByVal tableName As String)
            Dim key As String = UCase(NameFormatter.ToIdentifier(tableName))
            _TablePages.Remove(key)
            _TableDefs.Remove(key)
        End Sub

        ''' <summary>Plans the pages of a (virtual) table again, to be rebuilt from its new definition.</summary>
        Friend Sub RebuildPages(ByVal tableDef As XmlTableDefinition, ByVal schemaMgr As SchemaManager)
            _TablePages.Remove(UCase(NameFormatter.ToIdentifier(tableDef.TableName)))
            For Each page As PreDefinedPageProperties In GetTablePages(tableDef, schemaMgr)
                page.PagePanelProps.Changed = True
                page.ForceInitialize = True
            Next
        End Sub

        ''' <summary>The page whose layout is at pagePath is read again when next shown.</summary>
        Public Sub RefreshPages(ByVal pagePath As String, ByVal schemaMgr As SchemaManager)
            For Each page As PreDefinedPageProperties In GetAllPages()
                If String.Compare(page.DestinationLaoutPageFullPath, pagePath, True) = 0 Then
                    page.ForceInitialize = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' A page layout renamed outside the wizard (oldPath to newPath): the page takes the new
        ''' name; originalPath gets the old layout path of the page renamed ("" if none).
        ''' </summary>
        Public Sub RenamePage(ByVal oldPath As String, ByVal newPath As String, ByRef originalPath As String)
            originalPath = ""
            For Each page As PreDefinedPageProperties In GetAllPages()
                If String.Compare(page.DestinationLaoutPageFullPath, oldPath, True) = 0 Then
                    originalPath = page.DestinationLaoutPageFullPath
                    page.DestinationLayoutPageName = Path.GetFileNameWithoutExtension(newPath)
                    page.ForceInitialize = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' Drops the pages of the tables no longer linked to the application and returns those
        ''' tables' definitions.
        ''' </summary>
        Friend Function RefreshContent(ByVal schemaMgr As SchemaManager) As XmlTableDefinition()
            Dim deleted As New ArrayList()
            For Each key As String In New ArrayList(_TableDefs.Keys)
                Dim def As XmlTableDefinition = CType(_TableDefs(key), XmlTableDefinition)
                If FindLinked(schemaMgr, key) Is Nothing Then
                    deleted.Add(def)
                    _TableDefs.Remove(key)
                    _TablePages.Remove(key)
                End If
            Next
            Return CType(deleted.ToArray(GetType(XmlTableDefinition)), XmlTableDefinition())
        End Function

        ''' <summary>The linked tables that have pages, in the order of the schema manager.</summary>
        Friend Function GetSelectedTableDefinitions(ByVal schemaMgr As SchemaManager) As XmlTableDefinition()
            Dim selected As New ArrayList()
            For Each def As XmlTableDefinition In schemaMgr.GetCurrentlyLinkedTableDefinitions()
                Dim key As String = UCase(NameFormatter.ToIdentifier(def.TableName))
                If _TablePages.ContainsKey(key) Then
                    _TableDefs(key) = def
                    selected.Add(def)
                End If
            Next
            Return CType(selected.ToArray(GetType(XmlTableDefinition)), XmlTableDefinition())
        End Function

        Friend Function GetSelectedDatabaseTables(ByVal schemaMgr As SchemaManager) As TableInfo()
            Dim tables As New ArrayList()
            For Each def As XmlTableDefinition In GetSelectedTableDefinitions(schemaMgr)
                Dim server As String = ""
                Dim database As String = ""
                If def.Connection IsNot Nothing Then
                    server = def.Connection.DatabaseServer
                    database = def.Connection.DatabaseName
                End If
                Dim tableAlias As String = def.TableAliasName
                If tableAlias Is Nothing OrElse tableAlias = "" Then tableAlias = def.TableName
                tables.Add(New TableInfo(server, database, tableAlias, def.TableName, def.Type))
            Next
            Return CType(tables.ToArray(GetType(TableInfo)), TableInfo())
        End Function

        ''' <summary>The tables given that have pages to reach from the menu.</summary>
        Friend Function GetTablesToAddMenusFor(ByVal tableDefs() As XmlTableDefinition, ByVal schemaMgr As SchemaManager) As XmlTableDefinition()
            Dim result As New ArrayList()
            If tableDefs IsNot Nothing Then
                For Each def As XmlTableDefinition In tableDefs
                    If GetTablePages(def, schemaMgr).Length > 0 Then result.Add(def)
                Next
            End If
            Return CType(result.ToArray(GetType(XmlTableDefinition)), XmlTableDefinition())
        End Function

        ''' <summary>The menu starts again with one entry per page with a menu name, table by table.</summary>
        Friend Sub InitializeMenus(ByVal tableDefs() As XmlTableDefinition, ByVal theme As String, ByVal schemaMgr As SchemaManager)
            _MenuBuilder.MenuPropertiesList.Clear()
            For Each def As XmlTableDefinition In tableDefs
                For Each page As PreDefinedPageProperties In GetTablePages(def, schemaMgr)
                    If page.MenuName <> "" Then
                        _MenuBuilder.AddMenu(New MenuProperties(page.MenuName, page.RedirectURL))
                    End If
                Next
            Next
        End Sub

        ''' <summary>A new page style: every page is built again with it.</summary>
        Public Sub UpdateTheme(ByVal theme As String)
            If theme = _ApplicationTheme Then Return
            _ApplicationTheme = theme
            For Each page As PreDefinedPageProperties In GetAllPages()
                page.PagePanelProps.Changed = True
            Next
        End Sub

        ''' <summary>The checksum a generated layout is stamped with, to find later edits made outside the wizard.</summary>
        Public Shared Function GetCheckSum(ByVal content As String) As String
            Return content.GetHashCode() & "-" & content.Length
        End Function

#End Region

#Region " Helpers "

        ''' <summary>
        ''' The page of one kind for a table: kind "EditRecord", table "Orders" give EditOrdersRecord
        ''' in the folder Orders, built on the panel template of type "Edit One Record" (Page Definitions\EditRecord.xml)
        ''' inside the page layout of the application's page style (Page.html).
        ''' </summary>
        Friend Shared Function CreatePage(ByVal applicationDirectory As String, ByVal folder As String, ByVal tableName As String, ByVal kind As String) As PreDefinedPageProperties
            Dim split As Integer = 1
            While split < kind.Length AndAlso Not Char.IsUpper(kind(split))
                split += 1
            End While
            Dim prefix As String = kind.Substring(0, split)
            Dim suffix As String = kind.Substring(split)

            Dim page As New PreDefinedPageProperties()
            page.ApplicationSourceDirectory = applicationDirectory
            page.DestinationDirectory = folder
            page.DestinationLayoutPageName = prefix & folder & suffix
            page.PagePanelProps.PanelTemplateObj.PanelType = "Page"
            page.PagePanelProps.PanelTemplateObj.FilePath = DesignTemplateHelper.ApplicationPageFileName

            Dim template As PanelTemplate = page.PanelProps.PanelTemplateObj
            template.PanelType = prefix & " " & If(String.Compare(suffix, "Table", True) = 0, "Multiple Records", "One Record")
            template.FilePath = SharedUtils.GetCombinedPath("Page Definitions", "", kind & ".xml")
            template.Description = prefix & " " & tableName & " " & suffix

            InitializeTableProps(page, tableName)

            If String.Compare(kind, ListPageKind, True) = 0 Then
                page.MenuName = DesignerUtilities.FormatDisplayName(tableName)
            End If
            Return page
        End Function

        ''' <summary>
        ''' The page of one kind for a table as Tools > Application Generation Options ask: Nothing
        ''' when the kind is not ticked there (StdPages: ET Edit Table, VT Show Table, AR Add Record,
        ''' ER Edit Record, VR Show Record), else in the chosen Page Location (LayoutFileLocation;
        ''' "" or "&lt;Table Name&gt;" is the table's own folder).
        ''' </summary>
        Friend Shared Function PlanPage(ByVal applicationDirectory As String, ByVal folder As String, ByVal tableName As String, ByVal kind As String) As PreDefinedPageProperties
            Dim code As String = If(kind.StartsWith("Show"), "V", kind.Substring(0, 1)) & If(kind.EndsWith("Table"), "T", "R")
            If DesignerApplicationSettings.Current.StdPages.IndexOf(code) < 0 Then Return Nothing
            Dim page As PreDefinedPageProperties = CreatePage(applicationDirectory, folder, tableName, kind)
            Dim location As String = DesignerApplicationSettings.Current.LayoutFileLocation
            If location <> "" AndAlso location <> "<Table Name>" Then page.DestinationDirectory = location
            Return page
        End Function

        ''' <summary>Gives the inner panel the table it shows (see the TablePropsList part).</summary>
        Partial Private Shared Sub InitializeTableProps(ByVal page As PreDefinedPageProperties, ByVal tableName As String)
        End Sub

        Private Function GetKindOf(ByVal page As PreDefinedPageProperties, ByVal tableName As String) As String
            For Each kind As String In PreDefinedPageScanner.GetPageKinds()
                Dim planned As PreDefinedPageProperties = CreatePage(_DirectoryName, page.DestinationDirectory, tableName, kind)
                If planned.PanelProps.PanelTemplateObj.PanelType = page.PanelProps.PanelTemplateObj.PanelType Then
                    Return kind
                End If
            Next
            Return Nothing
        End Function

        Private Function GetPagesOf(ByVal folder As String) As ArrayList
            Dim key As String = UCase(folder)
            Dim pages As ArrayList = CType(_TablePages(key), ArrayList)
            If pages Is Nothing Then
                pages = New ArrayList()
                _TablePages(key) = pages
            End If
            Return pages
        End Function

        Private Shared Function FindLinked(ByVal schemaMgr As SchemaManager, ByVal key As String) As XmlTableDefinition
            For Each def As XmlTableDefinition In schemaMgr.GetCurrentlyLinkedTableDefinitions()
                If UCase(NameFormatter.ToIdentifier(def.TableName)) = key Then Return def
            Next
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
