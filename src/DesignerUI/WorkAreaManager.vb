Imports System.IO

Namespace DesignerUI

    ''' <summary>
    ''' The main window's work area on the Application tab: it shows the file of the node selected
    ''' in the Application Explorer in the page tabs (Design, Source, Code Customizations).
    ''' </summary>
    Friend NotInheritable Class WorkAreaManager

        ' The node whose file the work area shows.
        Private Shared _currentNode As TypedTreeNode
        ' The text of that file in the code view.
        Private Shared _sourceDocument As Compona.SourceCode.SyntaxDocument
        ' The HTML tab's edited text the page editor took, and its layout then (Nothing while it
        ' has taken none).
        Private Shared _textTaken As String
        Private Shared _layoutTaken As String

        Private Sub New()
        End Sub

        ''' <summary>The page tabs of the work area.</summary>
        Friend Shared ReadOnly Property PagePropPage() As Main.PagePropertiesTabControl
            Get
                Return Main.MainForm.Instance.objPagePropertiesTabControl
            End Get
        End Property

        ''' <summary>
        ''' Shows the node's file: a page on the Design tab, any other file on the Source tab.
        ''' The same node again is shown anew only with forceRefresh. A node without a file
        ''' leaves the work area empty.
        ''' </summary>
        Friend Shared Sub SetDesignerTreeNodeSelected(ByVal treeNode As TypedTreeNode, ByVal forceRefresh As Boolean)
            If treeNode Is _currentNode AndAlso Not forceRefresh Then
                Return
            End If
            ClearWorkArea()
            If IsNothing(treeNode) OrElse Not TypeOf treeNode.Tag Is String OrElse Not File.Exists(CStr(treeNode.Tag)) Then
                Return
            End If
            _currentNode = treeNode

            Dim frmMain As Main.MainForm = Main.MainForm.Instance
            Dim tabs As Main.PagePropertiesTabControl = PagePropPage
            Dim sourcePage As New PagePropertiesSourcePage()
            sourcePage.Dock = DockStyle.Fill
            Dim document As New Compona.SourceCode.SyntaxDocument()
            document.Text = File.ReadAllText(CStr(treeNode.Tag))
            ' An edit in the code view is saved by File > Save (SaveSourceFile).
            _sourceDocument = document
            AddHandler document.ModifiedChanged, AddressOf OnSourceModifiedChanged
            sourcePage.tbxSourceCode.Document = document
            sourcePage.tbxSourceCode.ShowLineNumbers = Designer.DesignerSettings.Current.ShowLineNumbers
            tabs.tabpageSource.Controls.Add(sourcePage)
            If Not frmMain.objMainTabControl.tabpageApplication.Controls.Contains(tabs) Then
                tabs.Dock = DockStyle.Fill
                frmMain.objMainTabControl.tabpageApplication.Controls.Add(tabs)
            End If
            ' A page's source is its HTML, on its HTML tab as View > HTML Tab says.
            Dim isPage As Boolean = IsPageNode(treeNode)
            tabs.tabpageSource.Title = If(isPage, "HT&ML", "Source")
            tabs.ShowSourceTab(Not isPage OrElse frmMain.miView_HTMLTab.Checked)
            If isPage Then
                tabs.SelectedTab = tabs.tabpageDesign
                ' A page is designed with the toolbox, shown as View > Toolbox says.
                ContextManager.ShowMainToolbox(True, True)
            Else
                tabs.SelectedTab = tabs.tabpageSource
            End If
            tabs.Visible = True
            frmMain.objMainTabControl.tabctrlTabs.SelectedTab = frmMain.objMainTabControl.tabpageApplication
            If tabs.SelectedTab Is tabs.tabpageDesign Then
                ' The page editor shows the page in the Design tab's preview (it becomes its Editor).
                Dim preview As WebBrowserControl = frmMain.objWebBrowserControl
                Dim editor As New PageBuilder.HTMLEditor(CStr(treeNode.Tag), preview, True)
                ' Its panels in the Page Panels pane, the page in the view View checks.
                frmMain.objPageConfigurator.OpenPage(CStr(treeNode.Tag))
                frmMain.ShowPageViewMode()
            End If
            ContextManager.EnableShowLineNumbers()
        End Sub

        ' A page (layout, user control or their code) shows on the Design tab.
        Private Shared Function IsPageNode(ByVal treeNode As TypedTreeNode) As Boolean
            Select Case treeNode.NodeType
                Case TypedTreeNode.TreeNodeType.Aspx, TypedTreeNode.TreeNodeType.Ascx, TypedTreeNode.TreeNodeType.Html, _
                    TypedTreeNode.TreeNodeType.CSharpCodeBehind, TypedTreeNode.TreeNodeType.VisualBasicCodeBehind
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>View > HTML Tab: the open page's HTML tab is shown, or not.</summary>
        Friend Shared Sub ShowHtmlTab(ByVal show As Boolean)
            If _currentNode IsNot Nothing AndAlso IsPageNode(_currentNode) Then
                PagePropPage.ShowSourceTab(show)
            End If
        End Sub

        ''' <summary>
        ''' The open page's HTML tab shows the page as the page editor has it now: its file, or
        ''' the editor's layout while the Design tab has unsaved edits. The tab keeps edits of its
        ''' own that the Design tab has not changed since it took them.
        ''' </summary>
        Friend Shared Sub RefreshHtmlTab()
            Dim editor As PageBuilder.HTMLEditor = Main.MainForm.Instance.objWebBrowserControl.PageEditor
            If editor Is Nothing OrElse _sourceDocument Is Nothing Then
                Return
            End If
            If _sourceDocument.Modified AndAlso (_layoutTaken Is Nothing OrElse editor.LayoutHTML() = _layoutTaken) Then
                Return
            End If
            _sourceDocument.Text = If(editor.HasUnsavedChanges, editor.LayoutHTML(), File.ReadAllText(CStr(_currentNode.Tag)))
            _sourceDocument.Modified = False
            _textTaken = Nothing
            _layoutTaken = Nothing
        End Sub

        ''' <summary>
        ''' The Design tab, brought to the front, works on the layout as the HTML tab has edited it.
        ''' </summary>
        Friend Shared Sub TakeHtmlTabEdits()
            Dim editor As PageBuilder.HTMLEditor = Main.MainForm.Instance.objWebBrowserControl.PageEditor
            If editor Is Nothing OrElse Not IsSourceModified OrElse _sourceDocument.Text = _textTaken Then
                Return
            End If
            _textTaken = _sourceDocument.Text
            editor.TakeLayout(TextWithFileLineEnds())
            _layoutTaken = editor.LayoutHTML()
            Main.MainForm.Instance.objPageConfigurator.ListPanels()
        End Sub

        ''' <summary>True while the code view holds edits that its file has not.</summary>
        Friend Shared ReadOnly Property IsSourceModified() As Boolean
            Get
                Return _sourceDocument IsNot Nothing AndAlso _sourceDocument.Modified
            End Get
        End Property

        Private Shared Sub OnSourceModifiedChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _sourceDocument IsNot Nothing AndAlso _sourceDocument.Modified Then
                ContextManager.SaveContext = ContextManager.SaveState.FileEditInProgress
            End If
        End Sub

        ''' <summary>
        ''' Writes the code view's edited text to the file it shows, as edited; the page editor
        ''' then works on the page as written. A page edited in the Design tab since it took the
        ''' HTML tab's edits is left for the page editor to write.
        ''' </summary>
        Friend Shared Sub SaveSourceFile()
            If _sourceDocument Is Nothing OrElse _currentNode Is Nothing OrElse Not _sourceDocument.Modified Then Return
            Dim editor As PageBuilder.HTMLEditor = Main.MainForm.Instance.objWebBrowserControl.PageEditor
            Dim editedSinceTaken As Boolean = editor IsNot Nothing AndAlso _layoutTaken IsNot Nothing AndAlso editor.LayoutHTML() <> _layoutTaken
            _sourceDocument.Modified = False
            _textTaken = Nothing
            _layoutTaken = Nothing
            If editedSinceTaken Then Return
            ' The file keeps its byte order mark.
            Dim onDisk As Byte() = File.ReadAllBytes(CStr(_currentNode.Tag))
            File.WriteAllText(CStr(_currentNode.Tag), TextWithFileLineEnds(), New System.Text.UTF8Encoding(onDisk.Length >= 3 AndAlso onDisk(0) = &HEF AndAlso onDisk(1) = &HBB AndAlso onDisk(2) = &HBF))
            If editor Is Nothing Then Return
            editor.Refresh()
            ' The Page Panels pane lists the reloaded panels and selects its choice in the editor again.
            Main.MainForm.Instance.objPageConfigurator.ListPanels()
        End Sub

        ' The code view's text with the line ends of its file (the view joins its lines with CR LF).
        Private Shared Function TextWithFileLineEnds() As String
            If Array.IndexOf(File.ReadAllBytes(CStr(_currentNode.Tag)), CByte(13)) >= 0 Then Return _sourceDocument.Text
            Return _sourceDocument.Text.Replace(vbCrLf, vbLf)
        End Function

        ''' <summary>Empties the page tabs and hides them.</summary>
        Friend Shared Sub ClearWorkArea()
            _currentNode = Nothing
            _sourceDocument = Nothing
            _textTaken = Nothing
            _layoutTaken = Nothing
            Dim tabs As Main.PagePropertiesTabControl = PagePropPage
            If IsNothing(tabs) Then
                Return
            End If
            For Each content As Control In New ArrayList(tabs.tabpageSource.Controls)
                tabs.tabpageSource.Controls.Remove(content)
                content.Dispose()
            Next
            tabs.Visible = False
            Main.MainForm.Instance.objWebBrowserControl.Editor = Nothing
            Main.MainForm.Instance.objPageConfigurator.ClearPage()
            ' The layout source belongs to the page that was open.
            With Main.MainForm.Instance.CurrentPageBuilderPanel
                .ItemID = Nothing
                .SourceText = ""
                .OriginalText = ""
            End With
        End Sub

    End Class

End Namespace
