' Keeps one designer page in memory. LoadPage derives the page's layout, XML, view, code-behind
' and data file paths from a page path in a fixed chain, reads those files into working fields
' with saved copies beside them, and stores a first snapshot in the nested PageCollection.
' PageCollection keeps snapshots keyed by page path in one list shared by all its instances.
' Re-stored pages move to the front, and the list is trimmed to 25. A dirty flag ties this to the
' editor: setters and ReadPageFiles raise it, SavePage clears it, and Editor pushes content again
' while it is set.
Imports System.IO
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.Editing

Namespace DesignerUI
Partial Friend Class PageManager

#Region "Types of data stored in a page object"
    Friend Const MaxLargeFileBytes As Integer = 50000000
    Friend Const MaxRecentItems As Integer = 50

    ''' <summary>
    ''' Working copies of the page texts. ReadPageFiles fills _htmlContent from the view
    ''' (.aspx/.ascx) file and _aspxContent from the layout (.html) file, and StorePage/RestorePage
    ''' keep each field in the same slot.
    ''' </summary>
    Friend _aspxContent As String
    Friend _htmlContent As String
    Friend _controlsCode As String
    Friend _componentBindings As String
    Friend _definition As ComponentDefinition
    ''' <summary>
    ''' Copies taken at the end of ReadPageFiles, holding the content as last read from disk; the
    ''' definition copy is a clone, so edits to _definition do not reach it.
    ''' </summary>
    Friend _savedAspxContent As String
    Friend _savedHtmlContent As String
    Friend _savedControlsCode As String
    Friend _savedComponentBindings As String
    Friend _savedDefinition As ComponentDefinition
    Friend _layout As PageConfiguratorControl.PanelInfo
    Friend _regionChanges As Hashtable
    Friend _currentPath As String
    ''' <summary>
    ''' Shared by every PageManager instance, like _suppressUpdates and _buildStatus below.
    ''' </summary>
    Friend Shared _isBuilding As Boolean = False
    ''' <summary>
    ''' Locked by LoadPage, ReadPageFiles and SavePage while they change paths, contents and the
    ''' store.
    ''' </summary>
    Friend _syncLock As String
    Friend _pendingPath As String
    Friend _pendingHtmlPath As String
    Friend Shared _suppressUpdates As Boolean = False
    Friend _viewFilePath As String
    Friend _dataFilePath As String
    Friend _codeBehindFilePath As String
    Friend _xmlFilePath As String
    Friend _htmlFilePath As String
    ''' <summary>
    ''' Editor object built by CreateEditor; LoadPage sets it to Nothing so the next Editor read
    ''' builds one for the new layout file.
    ''' </summary>
    Friend _pageState As HtmlEditor
    ''' <summary>
    ''' Raised by the content setters and ReadPageFiles, cleared by SavePage and by a RefreshEditor
    ''' whose SetContent succeeds.
    ''' </summary>
    Friend _isDirty As Boolean
    ''' <summary>
    ''' Snapshot store for this manager; its entry list is shared among all PageCollection
    ''' instances.
    ''' </summary>
    Private _pages As PageCollection
    ''' <summary>
    ''' Written by LoadPage and by PageCollection.StorePage; one value serves every page.
    ''' </summary>
    Friend Shared _buildStatus As BuildStatus = BuildStatus.None
    Friend _entries As ArrayList
    Friend Const DeleteAllKey As String = "DELETE_ALL"
#End Region

    Friend Shared Property SuppressUpdates() As Boolean
        Get
            Return _suppressUpdates
        End Get
        Set(ByVal value As Boolean)
            _suppressUpdates = value
        End Set
    End Property

    Friend ReadOnly Property CurrentPath() As String
        Get
            Return _currentPath
        End Get
    End Property

    ''' <summary>
    ''' Each content setter marks the page dirty, so the next Editor read pushes the new value into
    ''' the editor.
    ''' </summary>
    Friend Property Definition() As ComponentDefinition
        Get
            Return _definition
        End Get
        Set(ByVal value As ComponentDefinition)
            _definition = value
            _isDirty = True
        End Set
    End Property

    Friend Property HtmlContent() As String
        Get
            Return _htmlContent
        End Get
        Set(ByVal value As String)
            _htmlContent = value
            _isDirty = True
        End Set
    End Property

    Friend Property ControlsCode() As String
        Get
            Return _controlsCode
        End Get
        Set(ByVal value As String)
            _controlsCode = value
            _isDirty = True
        End Set
    End Property

    Friend Property ComponentBindings() As String
        Get
            Return _componentBindings
        End Get
        Set(ByVal value As String)
            _componentBindings = value
            _isDirty = True
        End Set
    End Property

    Friend Property AspxContent() As String
        Get
            Return _aspxContent
        End Get
        Set(ByVal value As String)
            _aspxContent = value
            _isDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Layout and RegionChanges setters leave the dirty flag alone; their values only travel with
    ''' the next stored snapshot.
    ''' </summary>
    Friend Property Layout() As PageConfiguratorControl.PanelInfo
        Get
            Return _layout
        End Get
        Set(ByVal value As PageConfiguratorControl.PanelInfo)
            _layout = value
        End Set
    End Property

    Friend Property RegionChanges() As Hashtable
        Get
            Return _regionChanges
        End Get
        Set(ByVal value As Hashtable)
            _regionChanges = value
        End Set
    End Property

#Region "Get file name for version (a.aspx, a.html, a.xml)"
    ''' <summary>
    ''' These paths are set by LoadPage, and each is Nothing when its file was not found on disk.
    ''' </summary>
    Friend ReadOnly Property ViewFilePath() As String
        Get
            Return _viewFilePath
        End Get
    End Property

    Friend ReadOnly Property DataFilePath() As String
        Get
            Return _dataFilePath
        End Get
    End Property

    Friend ReadOnly Property CodeBehindFilePath() As String
        Get
            Return _codeBehindFilePath
        End Get
    End Property

    Friend ReadOnly Property XmlFilePath() As String
        Get
            Return _xmlFilePath
        End Get
    End Property

    Friend ReadOnly Property HtmlFilePath() As String
        Get
            Return _htmlFilePath
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Returns Nothing when the page has no XML file. Otherwise the editor is built or refreshed
    ''' when the content changed or none exists yet. If pushing the content fails, the page stays
    ''' dirty and Nothing is returned, so callers must handle Nothing even for a loaded page.
    ''' </summary>
    Friend ReadOnly Property Editor() As HtmlEditor
        Get
            If XmlFilePath Is Nothing Then
                Return Nothing
            End If
            If _isDirty Or _pageState Is Nothing Then
                RefreshEditor()
            End If
            If _isDirty Then
                Return Nothing
            End If
            Return _pageState
        End Get
    End Property

    ''' <summary>
    ''' Created on first read, so callers never receive Nothing.
    ''' </summary>
    Friend ReadOnly Property Entries() As ArrayList
        Get
            If _entries Is Nothing Then
                _entries = New ArrayList()
            End If
            Return _entries
        End Get
    End Property

    ''' <summary>
    ''' True when a snapshot of the current page is stored; IsOpen below also needs that snapshot to
    ''' still be marked current, a mark that PersistPage clears.
    ''' </summary>
    Friend ReadOnly Property IsListed() As Boolean
        Get
            If _currentPath Is Nothing OrElse _pages Is Nothing Then
                Return False
            End If
            Return _pages.IsPageListed(_currentPath)
        End Get
    End Property

    Friend ReadOnly Property IsOpen() As Boolean
        Get
            If _currentPath Is Nothing OrElse _pages Is Nothing Then
                Return False
            End If
            Return _pages.IsPageOpen(_currentPath)
        End Get
    End Property

    ''' <summary>
    ''' Example: for "a.html" with a.xml and a.aspx beside it, the XML path is "a.xml", the view
    ''' "a.aspx", the code-behind "a.aspx.cs" or "a.aspx.vb", then the data path from that. The
    ''' identity becomes "a.xml" because ResolvePagePath prefers the XML file.
    ''' </summary>
    Friend Sub LoadPage(ByVal pagePath As String)
        Try
            Dim resolvedPath As String
            SyncLock _syncLock
                _xmlFilePath = GetXmlFilePath(pagePath)
                _htmlFilePath = GetHtmlFilePath(pagePath)
                ' The view path is derived before the missing-layout check below, so an .aspx or
                ' .ascx beside a missing a.html is still found.
                _viewFilePath = GetViewFilePath(_htmlFilePath)
                _codeBehindFilePath = GetCodeBehindFilePath(_viewFilePath)
                _dataFilePath = GetDataFilePath(_codeBehindFilePath)
                If Not File.Exists(_htmlFilePath) Then
                    _htmlFilePath = Nothing
                End If
                resolvedPath = ResolvePagePath(pagePath)
                ' Return inside the Try leaves the whole Sub, so reloading the same page keeps its
                ' content, editor and build status. VB's = treats Nothing like "", so with no page
                ' found and none loaded it also returns here.
                If resolvedPath = _currentPath Then
                    Return
                End If
                _currentPath = resolvedPath
            End SyncLock
        Catch ex As Exception
        End Try
        ' For a new page: empty the fields so that paths with no file leave Nothing, read what
        ' exists, drop the layout, and store the result as a saved snapshot, which also clears the
        ' dirty flag.
        If _currentPath IsNot Nothing Then
            ClearContent()
            ReadPageFiles()
            _layout = Nothing
            SavePage(True, False, False)
        End If
        ' Dropping the editor forces the next Editor read to build one for the new layout file,
        ' even though SavePage left the page clean.
        _pageState = Nothing
        ' Only LayoutOnly is reset here; JustBuilt survives a page switch.
        If _buildStatus = BuildStatus.LayoutOnly Then
            _buildStatus = BuildStatus.None
        End If
    End Sub

    Private Sub ClearContent()
        ' Only the working texts and the definition are cleared; saved copies, paths and layout
        ' are left as they are.
        _htmlContent = Nothing
        _aspxContent = Nothing
        _componentBindings = Nothing
        _controlsCode = Nothing
        _definition = Nothing
    End Sub

    ''' <summary>
    ''' Picks the page's identity from the paths LoadPage just set, preferring XML, then view, then
    ''' layout, then the raw path. Returns Nothing when none exists on disk, which makes LoadPage
    ''' skip reading.
    ''' </summary>
    Private Function ResolvePagePath(ByVal pagePath As String) As String
        If _xmlFilePath IsNot Nothing AndAlso _xmlFilePath.Trim() <> "" AndAlso File.Exists(_xmlFilePath) Then
            Return _xmlFilePath
        End If
        If _viewFilePath IsNot Nothing AndAlso _viewFilePath.Trim() <> "" AndAlso File.Exists(_viewFilePath) Then
            Return _viewFilePath
        End If
        If _htmlFilePath IsNot Nothing AndAlso _htmlFilePath.Trim() <> "" AndAlso File.Exists(_htmlFilePath) Then
            Return _htmlFilePath
        End If
        If pagePath IsNot Nothing AndAlso pagePath.Trim() <> "" AndAlso File.Exists(pagePath) Then
            Return pagePath
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same preference order as ResolvePagePath, but computed from pagePath alone without touching
    ''' the fields; a blank or Nothing path gives Nothing.
    ''' </summary>
    Private Function FindExistingPageFile(ByVal pagePath As String) As String
        If pagePath Is Nothing OrElse pagePath.Trim() = "" Then
            Return Nothing
        End If
        Dim htmlPath As String
        Dim filePath As String = GetXmlFilePath(pagePath)
        If filePath IsNot Nothing AndAlso filePath.Trim() <> "" AndAlso File.Exists(filePath) Then
            Return filePath
        End If
        htmlPath = GetHtmlFilePath(pagePath)
        filePath = GetViewFilePath(htmlPath)
        If filePath IsNot Nothing AndAlso filePath.Trim() <> "" AndAlso File.Exists(filePath) Then
            Return filePath
        End If
        filePath = htmlPath
        If filePath IsNot Nothing AndAlso filePath.Trim() <> "" AndAlso File.Exists(filePath) Then
            Return filePath
        End If
        If pagePath.Trim() <> "" AndAlso File.Exists(pagePath) Then
            Return pagePath
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The XML definition sits beside the layout file with its extension swapped ("a.html" to
    ''' "a.xml") and is returned only if it exists.
    ''' </summary>
    Private Shared Function GetXmlFilePath(ByVal pagePath As String) As String
        Dim htmlPath As String = GetHtmlFilePath(pagePath)
        If htmlPath Is Nothing Then
            Return Nothing
        End If
        Dim xmlPath As String = htmlPath.Replace(".html", ".xml")
        If File.Exists(xmlPath) Then
            Return xmlPath
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The check ignores case, so "A.HTML" is returned as given; any other path is mapped to its
    ''' layout file by PageFileOperations.GetLayoutFilePath.
    ''' </summary>
    Private Shared Function GetHtmlFilePath(ByVal pagePath As String) As String
        If pagePath Is Nothing OrElse pagePath.Trim() = "" Then
            Return Nothing
        End If
        If StringUtils.InvariantUCase(pagePath).EndsWith(StringUtils.InvariantUCase(".html")) Then
            Return pagePath
        End If
        Return PageFileOperations.GetLayoutFilePath(pagePath)
    End Function

    ''' <summary>
    ''' .aspx wins over .ascx: for "a.html" this gives "a.aspx" if present, else "a.ascx", else
    ''' Nothing.
    ''' </summary>
    Private Shared Function GetViewFilePath(ByVal htmlPath As String) As String
        If htmlPath Is Nothing OrElse htmlPath.Trim() = "" Then
            Return Nothing
        End If
        If File.Exists(htmlPath.Replace(".html", ".aspx")) Then
            Return htmlPath.Replace(".html", ".aspx")
        End If
        If File.Exists(htmlPath.Replace(".html", ".ascx")) Then
            Return htmlPath.Replace(".html", ".ascx")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Appends a language extension to the whole view name, C# first: "a.aspx" gives "a.aspx.cs",
    ''' else "a.aspx.vb".
    ''' </summary>
    Private Shared Function GetCodeBehindFilePath(ByVal viewPath As String) As String
        If viewPath Is Nothing OrElse viewPath.Trim() = "" Then
            Return Nothing
        End If
        If File.Exists(viewPath & ".cs") Then
            Return viewPath & ".cs"
        End If
        If File.Exists(viewPath & ".vb") Then
            Return viewPath & ".vb"
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The path comes from DesignerContext.GetTargetControlsPath and is kept only if that file
    ''' exists.
    ''' </summary>
    Private Shared Function GetDataFilePath(ByVal codeBehindPath As String) As String
        Dim dataPath As String = DesignerContext.GetTargetControlsPath(codeBehindPath)
        If dataPath IsNot Nothing AndAlso dataPath.Trim() <> "" AndAlso File.Exists(dataPath) Then
            Return dataPath
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same chain as LoadPage without the XML step; Nothing at any link gives Nothing.
    ''' </summary>
    Friend Shared Function GetCodeBehindFromHtml(ByVal pagePath As String) As String
        Dim filePath As String = GetHtmlFilePath(pagePath)
        filePath = GetViewFilePath(filePath)
        Return GetCodeBehindFilePath(filePath)
    End Function

#Region "Read HTML/component definition file into memory (called when a.xml/a.html/a.aspx updated)"
    ''' <summary>
    ''' Only fields whose path is set are touched: an existing file yields
    ''' DesignerUtilities.ToDisplayPath of its path, and a missing one yields "". Afterwards the
    ''' saved copies are taken and the page is marked dirty.
    ''' </summary>
    Friend Sub ReadPageFiles()
        Try
            SyncLock _syncLock
                If _viewFilePath IsNot Nothing Then
                    If File.Exists(_viewFilePath) Then
                        _htmlContent = DesignerUtilities.ToDisplayPath(_viewFilePath)
                    Else
                        _htmlContent = ""
                    End If
                End If

                If _htmlFilePath IsNot Nothing Then
                    If File.Exists(_htmlFilePath) Then
                        _aspxContent = DesignerUtilities.ToDisplayPath(_htmlFilePath)
                    Else
                        _aspxContent = ""
                    End If
                End If

                If _dataFilePath IsNot Nothing Then
                    If File.Exists(_dataFilePath) Then
                        _componentBindings = DesignerUtilities.ToDisplayPath(_dataFilePath)
                    Else
                        _componentBindings = ""
                    End If
                End If

                If _codeBehindFilePath IsNot Nothing Then
                    If File.Exists(_codeBehindFilePath) Then
                        _controlsCode = DesignerUtilities.ToDisplayPath(_codeBehindFilePath)
                    Else
                        _controlsCode = ""
                    End If
                End If

                If _xmlFilePath IsNot Nothing Then
                    If File.Exists(_xmlFilePath) Then
                        ' The definition comes from DesignerCache.ComponentCacheEnabled for the
                        ' XML path.
                        _definition = DesignerCache.ComponentCacheEnabled(_xmlFilePath)
                    Else
                        _definition = Nothing
                    End If
                End If

                ' Snapshot of what was just read; RefreshPage and StorePage work from the working
                ' fields, not from these copies.
                _savedAspxContent = _aspxContent
                _savedControlsCode = _controlsCode
                _savedComponentBindings = _componentBindings
                If _definition Is Nothing Then
                    _savedDefinition = Nothing
                Else
                    _savedDefinition = _definition.Clone()
                End If
                _savedHtmlContent = _htmlContent
            End SyncLock
        Catch ex As Exception
        End Try
        ' Set even when reading failed, so the next Editor read pushes whatever the fields now
        ' hold.
        _isDirty = True
    End Sub
#End Region

#Region "Save Html/component definition file into memory"
    ''' <summary>
    ''' isSaved marks the stored snapshot as current, while justBuilt and layoutOnly steer the
    ''' shared build status (see StorePage). If storing throws, the exception is swallowed and the
    ''' dirty flag keeps its old value.
    ''' </summary>
    Friend Sub SavePage(Optional ByVal isSaved As Boolean = False, Optional ByVal justBuilt As Boolean = False, Optional ByVal layoutOnly As Boolean = False)
        Try
            SyncLock _syncLock
                ' Argument order: html gets _aspxContent, sourceCode gets _controlsCode,
                ' controlsCode gets _componentBindings, and aspxFile gets _htmlContent.
                ' RestorePage in RefreshPage uses the same order, so each field gets back its own
                ' value.
                _pages.StorePage(_aspxContent, _definition, _controlsCode, _componentBindings, _htmlContent, _layout, _regionChanges, _currentPath, isSaved, justBuilt, layoutOnly)
                SetDirty(False)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reverts the working fields to the stored snapshot, or reads from disk when none is stored.
    ''' Both ways end with a saved store that clears the dirty flag.
    ''' </summary>
    Friend Sub RefreshPage()
        If Not _pages.ContainsPage(_currentPath) Then
            ReadPageFiles()
            SavePage(True, False, False)
        Else
            _pages.RestorePage(_aspxContent, _definition, _controlsCode, _componentBindings, _htmlContent, _layout, _currentPath)
            ' Listeners receive False as the dirty value and an empty page name.
            NotifyChanged(False, "")
            SavePage(True, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads from disk when a page is loaded and stores that as saved. It then keeps the entry
    ''' listed but no longer open, so IsListed stays True while IsOpen turns False. With no page
    ''' loaded, StorePage gets a Nothing id and stores nothing.
    ''' </summary>
    Friend Sub PersistPage()
        Try
            Dim isSaved As Boolean = False
            If _currentPath IsNot Nothing Then
                ReadPageFiles()
                isSaved = True
            End If
            _pages.StorePage(_aspxContent, _definition, _controlsCode, _componentBindings, _htmlContent, _layout, _regionChanges, _currentPath, isSaved, False)
            _pages.RemoveEntry(_currentPath, -1, True)
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub RemovePage(ByVal pagePath As String)
        _pages.Remove(pagePath)
    End Sub
#End Region

    ''' <summary>
    ''' Builds the editor on first use. False from SetContent means the content was not taken, so
    ''' the editor is flushed and the page stays dirty, which makes Editor return Nothing.
    ''' </summary>
    Private Sub RefreshEditor()
        If _pageState Is Nothing AndAlso Not CreateEditor() Then
            Return
        End If
        If Not _pageState.SetContent(_aspxContent, _htmlContent, _controlsCode, _componentBindings, _definition) Then
            _pageState.Flush()
            _isDirty = True
        Else
            _isDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Tries only when neither the data path nor the code-behind path is known, deriving both from
    ''' the XML path. Returns True only if both were found; the fields keep whatever was found
    ''' either way.
    ''' </summary>
    Friend Function TryResolveCodeBehind() As Boolean
        If _dataFilePath Is Nothing And _codeBehindFilePath Is Nothing Then
            _codeBehindFilePath = GetCodeBehindFromHtml(_xmlFilePath)
            _dataFilePath = GetDataFilePath(_codeBehindFilePath)
            If Not (_codeBehindFilePath Is Nothing) And Not (_dataFilePath Is Nothing) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Raised by NotifyChanged when the page content was replaced from its stored version.
    ''' </summary>
    Friend Event PageChanged(ByVal isDirty As Boolean, ByVal pageName As String)

    Private Sub SetDirty(ByVal value As Boolean)
        _isDirty = value
    End Sub

    Private Sub NotifyChanged(ByVal isDirty As Boolean, ByVal pageName As String)
        RaiseEvent PageChanged(isDirty, pageName)
    End Sub

    ''' <summary>
    ''' Builds the page editor over the page's layout (.html) file; False when it cannot be built.
    ''' </summary>
    Private Function CreateEditor() As Boolean
        ' Falls back to the layout path derived from the XML path when LoadPage found no layout
        ' file.
        Dim layoutPath As String = _htmlFilePath
        If layoutPath Is Nothing Then
            layoutPath = GetHtmlFilePath(_xmlFilePath)
        End If
        If layoutPath Is Nothing OrElse Not File.Exists(layoutPath) Then
            Return False
        End If
        Try
            Dim previewControl As HtmlPreviewControl = Nothing
            ' A failing constructor leaves no editor and makes this return False.
            _pageState = New HtmlEditor(layoutPath, previewControl, True)
        Catch ex As Exception
            _pageState = Nothing
            Return False
        End Try
        Return True
    End Function

    Partial Private Class PageCollection
        ''' <summary>
        ''' Shared: all PageCollection instances use this one list, and the constructor clears it,
        ''' so creating a collection empties every store.
        ''' </summary>
        Friend Shared _items As ArrayList = New ArrayList()
        Friend _name As String
        Friend _currentIndex As Integer
        ''' <summary>
        ''' Applied by TrimEntries after every store.
        ''' </summary>
        Friend Const MaxPages As Integer = 25

        Friend Sub New()
            _currentIndex = 0
            _items.Clear()
        End Sub

        Friend ReadOnly Property Items() As ArrayList
            Get
                Return _items
            End Get
        End Property

        Friend ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Friend ReadOnly Property Count() As Integer
            Get
                Return _items.Count
            End Get
        End Property

        ''' <summary>
        ''' Listed means an entry with this id exists; FindListedIndex re-checks the entry at the
        ''' index found.
        ''' </summary>
        Friend Function IsPageListed(ByVal pageId As String) As Boolean
            If pageId Is Nothing Then
                Return False
            End If
            Dim index As Integer = IndexOfPage(pageId)
            If index >= 0 Then
                index = FindListedIndex(pageId, index)
            End If
            If index >= 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Open also needs the entry's IsCurrentEntry flag. StorePage sets it on new or changed
        ''' entries, and on unchanged ones when saved; RemoveEntry with closeOnly clears it.
        ''' </summary>
        Friend Function IsPageOpen(ByVal pageId As String) As Boolean
            If pageId Is Nothing Then
                Return False
            End If
            Dim index As Integer = IndexOfPage(pageId)
            If index >= 0 Then
                index = FindOpenIndex(pageId, index)
            End If
            If index >= 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns Nothing for an out-of-range index, so callers can pass the -1 from IndexOfPage.
        ''' </summary>
        Private Function GetEntry(ByVal index As Integer) As PageEntry
            If index < 0 OrElse index >= _items.Count Then
                Return Nothing
            End If
            Return CType(_items(index), PageEntry)
        End Function

        ''' <summary>
        ''' The definition is kept as its XML text (ToStrXml) in the bindings slot. An unchanged
        ''' page keeps its existing entry and only moves to the front, a changed one is replaced by
        ''' an updated clone at the front, and an unknown page is appended at the end.
        ''' </summary>
        Friend Function StorePage(ByVal html As String, ByVal definition As ComponentDefinition, ByVal sourceCode As String, ByVal controlsCode As String, ByVal aspxFile As String, ByVal layout As PageConfiguratorControl.PanelInfo, ByVal regionChanges As Hashtable, ByVal pageId As String, Optional ByVal saved As Boolean = False, Optional ByVal justBuilt As Boolean = False, Optional ByVal layoutOnly As Boolean = False) As Boolean
            If pageId Is Nothing Then
                Return False
            End If
            Dim bindings As String = Nothing
            If definition IsNot Nothing Then
                bindings = definition.ToStrXml()
            End If
            Dim index As Integer
            Dim existing As PageEntry = FindEntry(pageId)
            ' A layout-only store while some status is already set becomes LayoutOnly; otherwise a
            ' store from a build becomes JustBuilt. The branches below may reset the status to
            ' None.
            If layoutOnly AndAlso _buildStatus <> BuildStatus.None Then
                _buildStatus = BuildStatus.LayoutOnly
            ElseIf justBuilt Then
                _buildStatus = BuildStatus.JustBuilt
            End If
            Dim entry As PageEntry = Nothing
            If existing Is Nothing Then
                ' New entries start as current with no incomplete frame. An existing entry is
                ' cloned before the update so that Matches can compare old against new; the
                ' clone's frame flag takes the value of layoutOnly.
                entry = New PageEntry(html, bindings, sourceCode, controlsCode, aspxFile, layout, regionChanges, pageId, True, saved, False)
            Else
                entry = existing.Clone()
                entry.Update(html, bindings, sourceCode, controlsCode, aspxFile, layout, regionChanges, True, layoutOnly)
                entry.WasSaved = saved
            End If
            index = IndexOfPage(pageId)
            If index = -1 Then
                _items.Add(entry)
                If Not justBuilt Then
                    _buildStatus = BuildStatus.None
                End If
            ElseIf existing.Matches(entry, justBuilt) Then
                MoveToFront(existing)
                If saved Then
                    MarkCurrent(True, existing)
                End If
            Else
                ' Replacement: remove the old entry at its index, append the new one, then move it
                ' to index 0.
                RemoveEntry(pageId, index, False)
                _items.Add(entry)
                If saved Then
                    MarkCurrent(True, entry)
                End If
                MoveToFront(entry)
                If Not justBuilt Then
                    ' A layout-only store keeps a LayoutOnly status set above; any other store not
                    ' from a build resets the status to None.
                    If Not layoutOnly OrElse _buildStatus = BuildStatus.None Then
                        _buildStatus = BuildStatus.None
                    End If
                End If
            End If
            ' Example: with 25 entries, a new page appended at index 25 is skipped by TrimEntries,
            ' which removes index 24 instead, leaving 25 entries with the newcomer last.
            TrimEntries(pageId)
            Return False
        End Function

        ''' <summary>
        ''' Linear search using an ordinal, case-sensitive compare; the first match wins, and -1
        ''' means Nothing or no match.
        ''' </summary>
        Private Function IndexOfPage(ByVal pageId As String) As Integer
            If pageId Is Nothing Then
                Return -1
            End If
            For i As Integer = 0 To _items.Count - 1
                If String.CompareOrdinal(CType(_items(i), PageEntry).PageName, pageId) = 0 Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' index when the entry there belongs to pageId, else -1.
        ''' </summary>
        Private Function FindListedIndex(ByVal pageId As String, ByVal index As Integer) As Integer
            Dim entry As PageEntry = GetEntry(index)
            If entry IsNot Nothing AndAlso String.CompareOrdinal(entry.PageName, pageId) = 0 Then
                Return index
            End If
            Return -1
        End Function

        ''' <summary>
        ''' index when the entry there belongs to pageId and is still open (current), else -1.
        ''' </summary>
        Private Function FindOpenIndex(ByVal pageId As String, ByVal index As Integer) As Integer
            index = FindListedIndex(pageId, index)
            If index >= 0 AndAlso GetEntry(index).IsCurrentEntry Then
                Return index
            End If
            Return -1
        End Function

        Friend Function ContainsPage(ByVal pageId As String) As Boolean
            Return IndexOfPage(pageId) >= 0
        End Function

        ''' <summary>
        ''' Puts the stored texts of pageId back into the arguments, in the slots StorePage took
        ''' them from; the definition is rebuilt from its stored XML. Nothing changes when the page
        ''' is not stored.
        ''' </summary>
        Friend Sub RestorePage(ByRef html As String, ByRef definition As ComponentDefinition, ByRef sourceCode As String, ByRef controlsCode As String, ByRef aspxFile As String, ByRef layout As PageConfiguratorControl.PanelInfo, ByVal pageId As String)
            Dim entry As PageEntry = FindEntry(pageId)
            If entry Is Nothing Then
                Return
            End If
            html = entry.HtmlSource
            sourceCode = entry.Code
            controlsCode = entry.ControlsSource
            aspxFile = entry.AspxFileName
            ' Bindings hold the definition's XML from StorePage; Nothing there means no definition
            ' was stored.
            If entry.Bindings Is Nothing Then
                definition = Nothing
            Else
                definition = New ComponentDefinition()
                definition.FromStrXml(entry.Bindings)
            End If
            If entry.Layout Is Nothing Then
                layout = Nothing
            Else
                ' The layout is cloned, so the caller's edits do not change the stored one.
                layout = entry.Layout.Clone()
            End If
        End Sub

        ''' <summary>
        ''' With closeOnly the entry stays listed and is only marked as no longer open; otherwise it
        ''' is taken out of the list. An index of -1 is looked up from pageId.
        ''' </summary>
        Friend Sub RemoveEntry(ByVal pageId As String, ByVal index As Integer, ByVal closeOnly As Boolean)
            If index < 0 Then
                index = IndexOfPage(pageId)
            End If
            ' GetEntry returns Nothing for -1 or an out-of-range index, so unknown pages are
            ' ignored.
            Dim entry As PageEntry = GetEntry(index)
            If entry Is Nothing Then
                Return
            End If
            If closeOnly Then
                MarkCurrent(False, entry)
            Else
                _items.RemoveAt(index)
            End If
        End Sub

        Friend Sub Remove(ByVal pageId As String)
            RemoveEntry(pageId, -1, False)
        End Sub

        ''' <summary>
        ''' Index 0 holds the most recently re-stored entry, and trimming removes from the far end.
        ''' </summary>
        Private Sub MoveToFront(ByVal entry As PageEntry)
            _items.Remove(entry)
            _items.Insert(0, entry)
        End Sub

        Private Sub MarkCurrent(ByVal isCurrent As Boolean, ByVal entry As PageEntry)
            entry.IsCurrentEntry = isCurrent
        End Sub

        ''' <summary>
        ''' Drops the oldest entries (at the end of the list) beyond MaxPages, never the one of
        ''' pageId.
        ''' </summary>
        Private Sub TrimEntries(ByVal pageId As String)
            ' Walks backwards from the last index, removing each entry that is not pageId until at
            ' most MaxPages remain or the start is passed.
            Dim i As Integer = _items.Count - 1
            While _items.Count > MaxPages AndAlso i >= 0
                If String.CompareOrdinal(CType(_items(i), PageEntry).PageName, pageId) <> 0 Then
                    _items.RemoveAt(i)
                End If
                i -= 1
            End While
        End Sub

        Private Function FindEntry(ByVal pageId As String) As PageEntry
            Dim index As Integer = IndexOfPage(pageId)
            If index >= 0 AndAlso index < _items.Count Then
                Return CType(_items(index), PageEntry)
            End If
            Return Nothing
        End Function

        Friend Sub Clear()
            _items.Clear()
        End Sub

        Partial Private Class PageEntry
            ''' <summary>
            ''' Takes StorePage's layoutOnly argument; Matches compares it unless the store comes
            ''' from a build.
            ''' </summary>
            Friend IncompleteFrame As Boolean = False
            Friend IsCurrentPage As Boolean
            Friend PageIdValue As String
            Friend HtmlText As String
            Friend SourceCodeText As String
            Friend ControlsCodeText As String
            Friend AspxFilePath As String
            Friend ComponentBindingsText As String
            Friend LayoutState As PageConfiguratorControl.PanelInfo
            Friend RegionChangeTable As Hashtable
            Friend IsSaved As Boolean

            ''' <summary>
            ''' Keeps the region-change table by reference but clones the layout, so the caller's
            ''' later layout edits do not change the entry.
            ''' </summary>
            Friend Sub New(ByVal HTML As String, ByVal componentBindings As String, ByVal sourceCode As String, ByVal controlsCode As String, ByVal aspxFile As String, ByVal panelLayout As PageConfiguratorControl.PanelInfo, ByVal regionChange As Hashtable, ByVal PageID As String, ByVal isCurrent As Boolean, Optional ByVal saved As Boolean = False, Optional ByVal isIncompleteFrame As Boolean = False)
                HtmlText = HTML
                ComponentBindingsText = componentBindings
                SourceCodeText = sourceCode
                ControlsCodeText = controlsCode
                AspxFilePath = aspxFile
                RegionChangeTable = regionChange
                PageIdValue = PageID
                IsCurrentPage = isCurrent
                IsSaved = saved
                IncompleteFrame = isIncompleteFrame
                If panelLayout IsNot Nothing Then
                    LayoutState = panelLayout.Clone()
                End If
            End Sub

            ''' <summary>
            ''' Goes through the constructor, so the layout is cloned again while the region-change
            ''' table stays shared.
            ''' </summary>
            Friend Function Clone() As PageEntry
                Return New PageEntry(HtmlText, ComponentBindingsText, SourceCodeText, ControlsCodeText, AspxFilePath, LayoutState, RegionChangeTable, PageIdValue, IsCurrentPage, IsSaved, IncompleteFrame)
            End Function

            Friend Sub Update(ByVal html As String, ByVal componentBindings As String, ByVal sourceCode As String, ByVal controlsCode As String, ByVal aspxFile As String, ByVal panelLayout As PageConfiguratorControl.PanelInfo, ByVal regionChange As Hashtable, ByVal isCurrent As Boolean, ByVal isIncompleteFrame As Boolean)
                ' For each text, the two branches together leave the field equal to the argument;
                ' the comparisons only skip the assignment when it already matches.
                If (HtmlText Is Nothing AndAlso html IsNot Nothing) OrElse (HtmlText IsNot Nothing AndAlso html Is Nothing) Then
                    HtmlText = html
                ElseIf String.CompareOrdinal(html, HtmlText) <> 0 Then
                    HtmlText = html
                End If
                If (ComponentBindingsText Is Nothing AndAlso componentBindings IsNot Nothing) OrElse (ComponentBindingsText IsNot Nothing AndAlso componentBindings Is Nothing) Then
                    ComponentBindingsText = componentBindings
                ElseIf String.CompareOrdinal(componentBindings, ComponentBindingsText) <> 0 Then
                    ComponentBindingsText = componentBindings
                End If
                If (SourceCodeText Is Nothing AndAlso sourceCode IsNot Nothing) OrElse (SourceCodeText IsNot Nothing AndAlso sourceCode Is Nothing) Then
                    SourceCodeText = sourceCode
                ElseIf String.CompareOrdinal(sourceCode, SourceCodeText) <> 0 Then
                    SourceCodeText = sourceCode
                End If
                If (ControlsCodeText Is Nothing AndAlso controlsCode IsNot Nothing) OrElse (ControlsCodeText IsNot Nothing AndAlso controlsCode Is Nothing) Then
                    ControlsCodeText = controlsCode
                ElseIf String.CompareOrdinal(controlsCode, ControlsCodeText) <> 0 Then
                    ControlsCodeText = controlsCode
                End If
                If (AspxFilePath Is Nothing AndAlso aspxFile IsNot Nothing) OrElse (AspxFilePath IsNot Nothing AndAlso aspxFile Is Nothing) Then
                    AspxFilePath = aspxFile
                ElseIf String.CompareOrdinal(aspxFile, AspxFilePath) <> 0 Then
                    AspxFilePath = aspxFile
                End If
                ' Region changes are copied into a new Hashtable with the same keys and values,
                ' whereas the layout is taken by reference here.
                If regionChange Is Nothing Then
                    RegionChangeTable = Nothing
                Else
                    RegionChangeTable = New Hashtable(regionChange)
                End If
                LayoutState = panelLayout
                IsCurrentPage = isCurrent
                IncompleteFrame = isIncompleteFrame
            End Sub

            ''' <summary>
            ''' True when other holds the same texts as this entry (ordinal compare, Nothing equal
            ''' only to Nothing) and, unless the store comes from a build, the same frame state.
            ''' </summary>
            Friend Function Matches(ByVal other As PageEntry, ByVal justBuilt As Boolean) As Boolean
                If Not SameText(HtmlText, other.HtmlText) OrElse Not SameText(ComponentBindingsText, other.ComponentBindingsText) Then
                    Return False
                End If
                If Not SameText(SourceCodeText, other.SourceCodeText) OrElse Not SameText(ControlsCodeText, other.ControlsCodeText) OrElse Not SameText(AspxFilePath, other.AspxFilePath) Then
                    Return False
                End If
                Return justBuilt OrElse IncompleteFrame = other.IncompleteFrame
            End Function

            Private Shared Function SameText(ByVal a As String, ByVal b As String) As Boolean
                If a Is Nothing OrElse b Is Nothing Then
                    Return a Is Nothing AndAlso b Is Nothing
                End If
                Return String.CompareOrdinal(a, b) = 0
            End Function

            Friend ReadOnly Property HasIncompleteFrame() As Boolean
                Get
                    Return IncompleteFrame
                End Get
            End Property

            Friend Property IsCurrentEntry() As Boolean
                Get
                    Return IsCurrentPage
                End Get
                Set(ByVal value As Boolean)
                    IsCurrentPage = value
                End Set
            End Property

            Friend Property PageName() As String
                Get
                    Return PageIdValue
                End Get
                Set(ByVal value As String)
                    PageIdValue = value
                End Set
            End Property

            Friend ReadOnly Property HtmlSource() As String
                Get
                    Return HtmlText
                End Get
            End Property

            Friend ReadOnly Property Code() As String
                Get
                    Return SourceCodeText
                End Get
            End Property

            Friend ReadOnly Property ControlsSource() As String
                Get
                    Return ControlsCodeText
                End Get
            End Property

            Friend ReadOnly Property AspxFileName() As String
                Get
                    Return AspxFilePath
                End Get
            End Property

            Friend ReadOnly Property Bindings() As String
                Get
                    Return ComponentBindingsText
                End Get
            End Property

            Friend ReadOnly Property Layout() As PageConfiguratorControl.PanelInfo
                Get
                    Return LayoutState
                End Get
            End Property

            Friend ReadOnly Property RegionChanges() As Hashtable
                Get
                    Return RegionChangeTable
                End Get
            End Property

            Friend Property WasSaved() As Boolean
                Get
                    Return IsSaved
                End Get
                Set(ByVal value As Boolean)
                    IsSaved = value
                End Set
            End Property

            ''' <summary>
            ''' Rewrites component names in each non-blank text with
            ''' PageFileOperations.ReplaceComponentNames; the layout and the region changes are left
            ''' as they are.
            ''' </summary>
            Friend Sub RenameTokens(ByVal oldName As String, ByVal newName As String)
                If ComponentBindingsText IsNot Nothing AndAlso ComponentBindingsText.Trim() <> "" Then
                    ComponentBindingsText = PageFileOperations.ReplaceComponentNames(ComponentBindingsText, oldName, newName)
                End If
                If HtmlText IsNot Nothing AndAlso HtmlText.Trim() <> "" Then
                    HtmlText = PageFileOperations.ReplaceComponentNames(HtmlText, oldName, newName)
                End If
                If ControlsCodeText IsNot Nothing AndAlso ControlsCodeText.Trim() <> "" Then
                    ControlsCodeText = PageFileOperations.ReplaceComponentNames(ControlsCodeText, oldName, newName)
                End If
                If SourceCodeText IsNot Nothing AndAlso SourceCodeText.Trim() <> "" Then
                    SourceCodeText = PageFileOperations.ReplaceComponentNames(SourceCodeText, oldName, newName)
                End If
                If AspxFilePath IsNot Nothing AndAlso AspxFilePath.Trim() <> "" Then
                    AspxFilePath = PageFileOperations.ReplaceComponentNames(AspxFilePath, oldName, newName)
                End If
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Shared by all PageManager instances: JustBuilt after a store from a build, LayoutOnly after
    ''' a layout-only store while a status was already set, and None otherwise.
    ''' </summary>
    Friend Enum BuildStatus As Integer
        None = 0
        JustBuilt = 1
        LayoutOnly = 2
    End Enum
End Class
End Namespace
