' Shows rendered HTML in a browser control docked inside the control's contents panel. HTML is
' written to a uniquely named file in the application directory, and the browser then navigates to
' that file's URL. Only one navigation runs at a time: a request made during a load is held in
' _pendingPreviewPath, and the DocumentComplete handler loads it once the current page finishes.
' When a prefixed preview file has loaded and nothing is queued, the files carrying the current
' PreviewCounter are deleted; shared cleanup methods remove preview files by pattern for all
' instances. The page context menu and its image list are built on first use and attached to the
' browser.
Imports System.IO
Imports System.Text

Namespace DesignerUI

Partial Friend Class HtmlPreviewControl

#Region "CLASS DECLARATIONS"

#Region " ENUM DECLARATIONS "

    ''' <summary>
    ''' ApplyContextMenu clears the menu for None and builds the same page menu for each of the
    ''' other three values.
    ''' </summary>
    Friend Enum ContextMenuType
        None = 0
        PagePreview = 1
        MenuPreview = 2
        StartPagePreview = 3
    End Enum

    Friend Enum GotoMenuType
        None = 0
        GotoCode = 1
        GotoDocs = 2
        GotoCCW = 3
    End Enum

    Friend Enum GotoItemType
        PageClass = 0
        TableControlClass = 1
        BaseTableControlClass = 2
        RecordControlClass = 3
        BaseRecordControlClass = 4
    End Enum

    Friend Enum GotoItemAction
        Edit = 0
        View = 1
        Insert = 2
        CCW = 3
    End Enum

    Private Enum RenderMode
        Plain = 0
        Html = 1
    End Enum

#End Region

#Region " CLASS  VARIABLES "

    ''' <summary>
    ''' Describes a code location to look for. HasCodeItems passes it, together with the page's
    ''' code-behind file, to CodeTelescopeControl.ContainsCodeItem.
    ''' </summary>
    Friend Class GotoItem
        Friend ItemType As GotoItemType
        Friend ClassName As String
        Friend MethodName As String
        Friend ItemAction As GotoItemAction
        Friend ItemName As String
        Friend ItemTypeName As String
        ''' <summary>
        ''' vcustomizationType is stored in ItemType, and the string vItemType is stored in
        ''' ItemTypeName.
        ''' </summary>
        Friend Sub New(ByVal vcustomizationType As GotoItemType, ByVal vClassName As String, ByVal vMethodName As String, ByVal vItemAction As GotoItemAction, ByVal vItemName As String, ByVal vItemType As String)
            ItemType = vcustomizationType
            ClassName = vClassName
            MethodName = vMethodName
            ItemAction = vItemAction
            ItemName = vItemName
            ItemTypeName = vItemType
        End Sub

    End Class

    ''' <summary>
    ''' Preview file names start with this prefix. CleanupTempFiles deletes "&lt;prefix&gt;*.html"
    ''' and CleanupMyTempFiles deletes "&lt;prefix&gt;&lt;PreviewCounter&gt;_*.html".
    ''' DocumentComplete looks for a backslash or forward slash followed by this prefix in the loaded URL.
    ''' </summary>
    Friend Const PreviewFilePrefix As String = "%isd_page_preview%_"
    Friend Const PreviewFileSuffix As String = ".preview.html"
    ''' <summary>
    ''' This is the older naming pattern. CleanupPre20TempFiles deletes files that match it, and
    ''' CleanupFiles also searches subfolders for it.
    ''' </summary>
    Friend Const PreviewFilePattern As String = "*.preview.html"
    ''' <summary>
    ''' The ampersand marks the menu access key, so the H is underlined in WinForms menu text.
    ''' </summary>
    Friend Const ShowHtmlText As String = "Show &HTML"
    Friend Const HideHtmlText As String = "Hide &HTML"

    ''' <summary>
    ''' Stays Nothing until the first LoadHTMLFromFile call creates it. Its DocumentComplete handler
    ''' is attached there with AddHandler.
    ''' </summary>
    Private WithEvents _webBrowserControl As AxSHDocVw.AxWebBrowser
    Private WithEvents _mainFormInstance As Main.MainForm

    Friend IsNavigating As Boolean
    ''' <summary>
    ''' Set to True just before Navigate and cleared in DocumentComplete. While it is True,
    ''' LoadHTMLFromFile queues the URL instead of navigating.
    ''' </summary>
    Friend IsNavigationPending As Boolean
    ''' <summary>
    ''' Holds only one queued URL, so a later request overwrites an earlier one. Both Nothing and ""
    ''' mean nothing is queued, because VB string comparison treats Nothing as equal to "".
    ''' </summary>
    Friend _pendingPreviewPath As String
    Friend PreviewFolder As String
    Friend PreviewTitle As String
    Friend PagePreviewerField As Editing.HtmlEditor
    Friend PreviewIndex As Integer
    ''' <summary>
    ''' Part of every temp file name and of the cleanup mask. If it changes between writing a file
    ''' and cleaning up, the earlier files no longer match and are left behind.
    ''' </summary>
    Friend PreviewCounter As Integer
    ''' <summary>
    ''' Given to the browser when the browser is created and again in CreatePageMenu. It is Nothing
    ''' after ApplyContextMenu(None).
    ''' </summary>
    Friend DefaultContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend MainMenu As System.Windows.Forms.MenuStrip
    Friend _contextMenuKind As ContextMenuType
    Friend _gotoMenuKind As GotoMenuType
    ''' <summary>
    ''' Filled once by CreateCodeImages. The indexes are 0 edit, 1 view, 2 insert and 3 code.
    ''' </summary>
    Friend CodeImages As ImageList
    ''' <summary>
    ''' Set by SetWaitCursor and used by RestoreCursor. Calling SetWaitCursor twice before restoring
    ''' saves the wait cursor over the original one.
    ''' </summary>
    Friend PreviousCursor As Cursor
    Friend IsCursorOverridden As Boolean
    Friend ToolbarImages As ImageList
    Friend ContentPath As String
    Friend SourcePath As String
    Friend PagePropertiesImage As Image
    Friend FormBlueImage As Image
    Friend TableAddImage As Image
    Friend RowAddImage As Image
    Friend ColumnAddImage As Image
    Friend RecordPanelImage As Image
    Friend TableImage As Image
    Friend DeleteIconImage As Image
    Friend ArrowUpImage As Image
    Friend ArrowDownImage As Image
    Friend ArrowLeftImage As Image
    Friend ArrowRightImage As Image
    Friend AlignLeftImage As Image
    Friend AlignCenterImage As Image
    Friend AlignRightImage As Image

    ''' <summary>
    ''' Shared, so the ids are unique across every instance in the process. NextInt is the only
    ''' place it is incremented.
    ''' </summary>
    Friend Shared _tempIdCounter As Integer = 0
    ''' <summary>
    ''' Shared across instances. EnsurePreviewStarted sets it to True, and nothing shown here resets
    ''' it.
    ''' </summary>
    Friend Shared IsPreviewStarted As Boolean = False

#End Region

#End Region

#Region " PROPERTIES "

    ''' <summary>
    ''' RefreshPreview renders this editor, and ResetPreview commits its changes before refreshing.
    ''' </summary>
    Friend Property PagePreviewer() As Editing.HtmlEditor
        Get
            Return PagePreviewerField
        End Get
        Set(ByVal Value As Editing.HtmlEditor)
            PagePreviewerField = Value
        End Set
    End Property

    Friend Property PreviewDirectory() As String
        Get
            Return PreviewFolder
        End Get
        Set(ByVal Value As String)
            PreviewFolder = Value
        End Set
    End Property

    Friend Property PageTitle() As String
        Get
            Return PreviewTitle
        End Get
        Set(ByVal Value As String)
            PreviewTitle = Value
        End Set
    End Property

    Friend Property PreviewStatus() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Each read advances the shared counter, so the first read gives 1 and the second gives 2.
    ''' Read it once for each file name.
    ''' </summary>
    Private ReadOnly Property NextInt() As Integer
        Get
            SyncLock Me
                _tempIdCounter += 1
                Return _tempIdCounter
            End SyncLock
        End Get
    End Property

    Friend Shared ReadOnly Property CanPreview() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend ReadOnly Property CurrentContextMenuType() As ContextMenuType
        Get
            Return _contextMenuKind
        End Get
    End Property

    Friend ReadOnly Property CurrentGotoMenuType() As GotoMenuType
        Get
            Return _gotoMenuKind
        End Get
    End Property

    ''' <summary>
    ''' True while a browser load is in progress, so any new load will be queued.
    ''' </summary>
    Friend ReadOnly Property NavigationPending() As Boolean
        Get
            Return IsNavigationPending
        End Get
    End Property

#End Region

#Region " VISUALS "

    Private Function EnsurePreviewStarted(ByRef html As String, Optional ByVal prompt As Boolean = True) As Boolean
        Dim result As Boolean = False
        If Not IsPreviewStarted Then
            IsPreviewStarted = True
        End If
        Return result
    End Function

    Private Function WriteAndLoadPreview(ByRef html As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim tempFileName As String = Me.GetTempPreviewFileName()
            Designer.SharedUtils.WriteTextFile(tempFileName, html, False, True)
            Me.LoadHTMLFromFile("file:///" & tempFileName.Replace("\", "/"))
            result = True
        Catch ex As Exception
            Designer.DesignerUtilities.LogCaughtException(ex, "", "HTMLEditor.WriteAndLoadPreview", EventLogEntryType.Warning)
        End Try
        Return result
    End Function

    Private Sub UpdatePreview()
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Converts the builder to a string and hands it to ShowPreviewHtml along with the prompt flag.
    ''' </summary>
    Friend Sub SetPreviewContent(ByRef content As StringBuilder, Optional ByVal prompt As Boolean = True)
        Dim html As String = content.ToString()
        Me.ShowPreviewHtml(html, prompt)
    End Sub

    Friend Sub ReloadPreview()
    End Sub

    ''' <summary>
    ''' Returns True only if the .html file exists and has a code-behind file next to it. For
    ''' example, for Orders.html with C#, it checks Orders.aspx.cs and then Orders.ascx.cs. For any
    ''' other language the extension is "", so it checks Orders.aspx and Orders.ascx.
    ''' </summary>
    Friend Shared Function PreviewPath(ByVal fileName As String) As Boolean
        If File.Exists(fileName) Then
            Dim codeExtension As String = ""
            Select Case Designer.AppInfoSettings.Current.GetCodeLanguageFromString()
                Case System.Management.CodeLanguage.CSharp
                    codeExtension = ".cs"
                Case System.Management.CodeLanguage.VB
                    codeExtension = ".vb"
            End Select
            If File.Exists(fileName.Replace(".html", ".aspx" & codeExtension)) Then
                Return True
            End If
            If File.Exists(fileName.Replace(".html", ".ascx" & codeExtension)) Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds the list only while CodeImages is Nothing, so later calls keep the same images and
    ''' indexes.
    ''' </summary>
    Private Sub CreateCodeImages()
        If IsNothing(CodeImages) Then
            Dim editCodeImage As Image = Main.MainForm.LoadImageResource("Code_Edit.gif")
            Dim viewCodeImage As Image = Main.MainForm.LoadImageResource("Code_View.gif")
            Dim insertCodeImage As Image = Main.MainForm.LoadImageResource("Code_Insert.gif")
            Dim codeImage As Image = Main.MainForm.LoadImageResource("text_code.gif")
            CodeImages = New ImageList
            CodeImages.Images.Add(editCodeImage)
            CodeImages.Images.Add(viewCodeImage)
            CodeImages.Images.Add(insertCodeImage)
            CodeImages.Images.Add(codeImage)
        End If
    End Sub

    Private Sub SetWaitCursor()
        PreviousCursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub RestoreCursor()
        Cursor.Current = PreviousCursor
    End Sub

    ''' <summary>
    ''' Returns False if the source file is missing. Otherwise it maps the source to its code-behind
    ''' file through DesignerContext and asks CodeTelescopeControl whether that file contains the
    ''' item.
    ''' </summary>
    Private Function HasCodeItems(ByVal sourceFileName As String, ByVal item As GotoItem) As Boolean
        If File.Exists(sourceFileName) Then
            Dim codeFileName As String = Designer.DesignerContext.GetCodeBehindFileName(sourceFileName)
            Return CodeTelescopeControl.ContainsCodeItem(codeFileName, item)
        End If
        Return False
    End Function

#Region "CONTEXT MENUS (PAGE AND LOG)"

    ''' <summary>
    ''' The kind is recorded only after the menu has been built or cleared, so
    ''' CurrentContextMenuType reflects the menu that was last applied.
    ''' </summary>
    Friend Sub ApplyContextMenu(ByVal Value As ContextMenuType)
        Select Case Value
            Case ContextMenuType.None
                DefaultContextMenu = Nothing
            Case ContextMenuType.PagePreview
                CreatePageMenu()
            Case ContextMenuType.MenuPreview
                CreatePageMenu()
            Case ContextMenuType.StartPagePreview
                CreatePageMenu()
        End Select

        _contextMenuKind = Value
    End Sub

#Region " PAGE PREVIEW CONTEXT MENU "

    ''' <summary>
    ''' The fields are loaded in one order, but the images are added in another. The resulting
    ''' indexes are: 0 page properties, 1–4 the up, down, left and right arrows, 5 delete, 6 record
    ''' panel, 7 table, 8 row add, 9 column add, 10 table add, 11 form, and 12–14 the left, center
    ''' and right alignment images.
    ''' </summary>
    Private Sub CreatePagemenuImages()

        PagePropertiesImage = Main.MainForm.LoadImageResource("toolbar_pageproperties.gif")
        FormBlueImage = Main.MainForm.LoadImageResource("form_blue.png")
        ArrowUpImage = Main.MainForm.LoadImageResource("arrow_up_blue.png")
        ArrowDownImage = Main.MainForm.LoadImageResource("arrow_down_blue.png")
        ArrowLeftImage = Main.MainForm.LoadImageResource("arrow_left_blue.png")
        ArrowRightImage = Main.MainForm.LoadImageResource("arrow_right_blue.png")
        DeleteIconImage = Main.MainForm.LoadImageResource("icon_delete.gif")
        RecordPanelImage = Main.MainForm.LoadImageResource("recordpanel.gif")
        TableImage = Main.MainForm.LoadImageResource("table.png")
        RowAddImage = Main.MainForm.LoadImageResource("row_add.png")
        ColumnAddImage = Main.MainForm.LoadImageResource("column_add.png")
        TableAddImage = Main.MainForm.LoadImageResource("table_add.png")
        AlignLeftImage = Main.MainForm.LoadImageResource("AlignLeft.gif")
        AlignCenterImage = Main.MainForm.LoadImageResource("AlignCenter.gif")
        AlignRightImage = Main.MainForm.LoadImageResource("AlignRight.gif")

        ToolbarImages = New ImageList
        ToolbarImages.Images.Add(PagePropertiesImage)
        ToolbarImages.Images.Add(ArrowUpImage)
        ToolbarImages.Images.Add(ArrowDownImage)
        ToolbarImages.Images.Add(ArrowLeftImage)
        ToolbarImages.Images.Add(ArrowRightImage)
        ToolbarImages.Images.Add(DeleteIconImage)
        ToolbarImages.Images.Add(RecordPanelImage)
        ToolbarImages.Images.Add(TableImage)
        ToolbarImages.Images.Add(RowAddImage)
        ToolbarImages.Images.Add(ColumnAddImage)
        ToolbarImages.Images.Add(TableAddImage)
        ToolbarImages.Images.Add(FormBlueImage)
        ToolbarImages.Images.Add(AlignLeftImage)
        ToolbarImages.Images.Add(AlignCenterImage)
        ToolbarImages.Images.Add(AlignRightImage)
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Deletes files matching fileMask in the application directory. Each deletion has its own Try,
    ''' so a file that fails is logged as a warning and the rest are still processed. An error while
    ''' listing a directory is logged and ends the whole cleanup.
    ''' </summary>
    Private Shared Sub CleanupFiles(ByVal fileMask As String)
        Try
            Dim FilesToProcess As String()
            Dim Dir As String

            ' start with the pages directory
            Dir = Designer.SharedUtils.GetApplicationDirectory()
            If System.IO.Directory.Exists(Dir) Then
                ' now delete all the temp page preview files (selected mask)

                FilesToProcess = System.IO.Directory.GetFiles(Dir, fileMask)
                Dim file As String
                For Each file In FilesToProcess
                    Try
                        Editing.MigrationHelpers.TryDeleteFile(file, False, False)
                    Catch ex As Exception
                        Designer.DesignerUtilities.LogCaughtException(ex, "file deletion1", "HTMLEditor.CleanupFiles", EventLogEntryType.Warning)
                    End Try
                Next

                ' Only the exact older mask also searches subfolders. This goes one level down and
                ' is not recursive. The prefixed masks from CleanupTempFiles and
                ' CleanupMyTempFiles stay in the top directory.
                If fileMask = "*.preview.html" Then

                    Dim directories() As String = System.IO.Directory.GetDirectories(Dir)
                    Dim directory As String = ""

                    For Each directory In directories

                        FilesToProcess = System.IO.Directory.GetFiles(directory, fileMask)
                        For Each file In FilesToProcess
                            Try
                                Editing.MigrationHelpers.TryDeleteFile(file, False, False)
                            Catch ex As Exception
                                Designer.DesignerUtilities.LogCaughtException(ex, "file deletion1", "HTMLEditor.CleanupFiles", EventLogEntryType.Warning)
                            End Try
                        Next
                    Next
                End If

            End If

            ' For the older mask, the directory returned by GetApplicationPath("", "") is searched
            ' as well, even when the application directory does not exist.
            If fileMask = "*.preview.html" Then
                Dim pre20Dir As String = Designer.SharedUtils.GetApplicationPath("", "")
                If System.IO.Directory.Exists(pre20Dir) Then
                    FilesToProcess = System.IO.Directory.GetFiles(pre20Dir, fileMask)
                    Dim file As String
                    For Each file In FilesToProcess
                        Try
                            Editing.MigrationHelpers.TryDeleteFile(file, False, False)
                        Catch ex As Exception
                            Designer.DesignerUtilities.LogCaughtException(ex, "file deletion1", "HTMLEditor.CleanupFiles", EventLogEntryType.Warning)
                        End Try
                    Next
                End If
            End If

        Catch ex As Exception
            Designer.DesignerUtilities.LogCaughtException(ex, "file deletion2", "HTMLEditor.CleanupFiles", EventLogEntryType.Error)
        End Try

    End Sub

    Friend Shared Sub CleanupPre20TempFiles()

        Try
            ' delete the pre 2.0 preview files
            CleanupFiles("*.preview.html")
        Catch ex As Exception
            Designer.DesignerUtilities.LogCaughtException(ex, "", "HTMLEditor.CleanupPre20TempFiles",
                EventLogEntryType.Warning)

        End Try
    End Sub

    ''' <summary>
    ''' This mask matches the preview files of every PreviewCounter, including files that another
    ''' instance may be showing.
    ''' </summary>
    Friend Shared Sub CleanupTempFiles()

        Try
            ' delete the 2.0 preview files
            CleanupFiles("%isd_page_preview%_*.html")
        Catch ex As Exception
            Designer.DesignerUtilities.LogCaughtException(ex, "", "HTMLEditor.CleanupTempFiles",
                EventLogEntryType.Warning)

        End Try
    End Sub

    ''' <summary>
    ''' Deletes only the files for the current counter. For example, PreviewCounter 2 gives the mask
    ''' "%isd_page_preview%_2_*.html", which does not match counter 12 because the prefix ends with
    ''' an underscore. While a URL is queued, it returns without deleting, so the queued file is
    ''' still there when DocumentComplete loads it.
    ''' </summary>
    Friend Sub CleanupMyTempFiles()

        Try

            ' delete the 2.0 preview files
            If _pendingPreviewPath <> "" Then
                Return
            End If
            CleanupFiles("%isd_page_preview%_" & CStr(PreviewCounter) &
                "_*.html")

        Catch ex As Exception
            Designer.DesignerUtilities.LogCaughtException(ex, "file deletion3", "HTMLEditor.CleanupMyTempFiles",
                EventLogEntryType.Error)
        End Try

    End Sub

    Private Sub WebBrowser_DocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent)
        Try
            Dim eUrl As String
            eUrl = CStr(e.uRL)

            ' Cleanup runs only when nothing is queued and the loaded URL contains the prefix
            ' after a slash or backslash.
            If _pendingPreviewPath = "" Then
                If eUrl.IndexOf("\" & PreviewFilePrefix) >= 0 OrElse eUrl.IndexOf("/" & PreviewFilePrefix) >= 0 Then
                    ' our 2.0 or later preview file is loaded so we can now safely delete all other such preview files
                    CleanupMyTempFiles()
                End If
            End If

            ' Must be cleared before the queued URL is loaded. Otherwise LoadHTMLFromFile would
            ' queue it again and no navigation would start.
            IsNavigationPending = False

            If _pendingPreviewPath <> "" Then
                ' The path is copied and the field cleared before loading, so the next
                ' DocumentComplete does not load the same URL again.
                Dim s As String = _pendingPreviewPath
                _pendingPreviewPath = ""
                Me.LoadHTMLFromFile(s)
            End If
        Catch ex As Exception
            PreviewHelpers.ReportPreviewException(ex)

        End Try
    End Sub

#End Region

#Region " OPERATIONS "

    ''' <summary>
    ''' The editor's changes are committed before RefreshPreview renders it.
    ''' </summary>
    Friend Sub ResetPreview()
        ContentPath = Nothing
        SourcePath = Nothing
        If Not IsNothing(PagePreviewerField) Then
            PagePreviewerField.CommitChanges(True)
        End If
        Me.RefreshPreview()
    End Sub

    ''' <summary>
    ''' A new preview file in the application directory, named so that CleanupMyTempFiles finds
    ''' it: "%isd_page_preview%_&lt;PreviewCounter&gt;_&lt;id&gt;.html".
    ''' </summary>
    Private Function GetTempPreviewFileName() As String
        ' For example, with PreviewCounter 0 and NextInt returning 5, the result is
        ' "%isd_page_preview%_0_5.html" in the application directory. Each call uses up one id.
        Return Path.Combine(Designer.SharedUtils.GetApplicationDirectory(), PreviewFilePrefix & CStr(PreviewCounter) & "_" & CStr(Me.NextInt) & ".html")
    End Function

    ''' <summary>
    ''' Shows url (a file URL or path) in the preview browser, which is created on first use.
    ''' While a load is still in progress the url is queued; DocumentComplete loads it next.
    ''' </summary>
    Friend Sub LoadHTMLFromFile(ByVal url As String)
        ' On first use it creates the browser, docks it, attaches the current DefaultContextMenu
        ' and the completion handler, and adds it to the contents panel.
        If IsNothing(_webBrowserControl) Then
            _webBrowserControl = New AxSHDocVw.AxWebBrowser()
            _webBrowserControl.Dock = DockStyle.Fill
            _webBrowserControl.ContextMenuStrip = DefaultContextMenu
            AddHandler _webBrowserControl.DocumentComplete, AddressOf WebBrowser_DocumentComplete
            ContentsPanelField.Dock = DockStyle.Fill
            ContentsPanelField.Controls.Add(_webBrowserControl)
        End If
        ' If loads for A, B and C are requested while A is loading, C replaces B in the queue, and
        ' C loads after A completes.
        If IsNavigationPending Then
            _pendingPreviewPath = url
            Return
        End If
        IsNavigationPending = True
        _webBrowserControl.Navigate(url)
    End Sub

    ''' <summary>
    ''' Writes html to a new temp preview file and loads it into the browser.
    ''' </summary>
    Friend Sub ShowPreviewHtml(ByVal html As String, Optional ByVal prompt As Boolean = True)
        ' The result of EnsurePreviewStarted is ignored, so the file is written and loaded in
        ' every case.
        Me.EnsurePreviewStarted(html, prompt)
        Me.WriteAndLoadPreview(html)
    End Sub

    ''' <summary>
    ''' Shows the attached editor's page again; without an editor the browser reloads what it shows.
    ''' </summary>
    Friend Sub RefreshPreview()
        If Not IsNothing(PagePreviewerField) Then
            ' The rendered HTML goes through the temp-file path with prompt set to False.
            Me.ShowPreviewHtml(PagePreviewerField.RenderHtml(), False)
        ElseIf Not IsNothing(_webBrowserControl) AndAlso Not IsNothing(_webBrowserControl.Url) Then
            _webBrowserControl.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The page context menu: the preview's own context menu strip with the toolbar images.
    ''' </summary>
    Private Sub CreatePageMenu()
        ' The images are built on the first call only, so the menu's ImageList indexes stay the
        ' same.
        If IsNothing(ToolbarImages) Then
            Me.CreatePagemenuImages()
        End If
        PreviewContextMenuField.ImageList = ToolbarImages
        DefaultContextMenu = PreviewContextMenuField
        ' If the browser does not exist yet, LoadHTMLFromFile attaches DefaultContextMenu when it
        ' creates the browser.
        If Not IsNothing(_webBrowserControl) Then
            _webBrowserControl.ContextMenuStrip = DefaultContextMenu
        End If
    End Sub

#End Region

End Class

End Namespace
