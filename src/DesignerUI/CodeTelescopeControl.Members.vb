Imports GalvaVik.DesignerUI.Main
Imports System.IO
Imports System.Xml

Namespace DesignerUI

Partial Friend Class CodeTelescopeControl

    ''' <summary>
    ''' Selects the tree node that carries the changed entity's name, when the tree has one.
    ''' </summary>
    Private Sub OnCodeItemSelected(ByVal sender As Object, ByVal e As EntityChangeEventArgs)
        If Information.IsNothing(e) OrElse Information.IsNothing(e.Name) Then
            Return
        End If
        For Each root As TreeNode In Me._navTree.Nodes
            Dim found As DesignerCatalog.DesignerTreeNode = Me.FindNodeByText(TryCast(root, DesignerCatalog.DesignerTreeNode), e.Name)
            If Not Information.IsNothing(found) Then
                Me._navTree.SelectedNode = found
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Backspace moves the selection up to the parent node; at a root it beeps.
    ''' </summary>
    Private Sub HandleBackKey(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim node As TreeNode = Me._navTree.SelectedNode
        If Information.IsNothing(node) OrElse Information.IsNothing(node.Parent) Then
            Me.SignalError()
            Return
        End If
        Me._navTree.SelectedNode = node.Parent
    End Sub

    ''' <summary>
    ''' Enter opens or closes a node with children and inserts the code of a leaf.
    ''' </summary>
    Private Sub HandleEnterKey(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim node As TreeNode = Me._navTree.SelectedNode
        If Information.IsNothing(node) Then
            Me.SignalError()
        ElseIf Me.NodeHasChildren(node) Then
            node.Toggle()
        ElseIf Me._insertBtn.Enabled Then
            Me._insertBtn.PerformClick()
        Else
            Me.SignalError()
        End If
    End Sub

    ''' <summary>
    ''' Redraws the tree and keeps the selected node in view.
    ''' </summary>
    Private Sub RefreshTree()
        Me._navTree.BeginUpdate()
        Try
            If Not Information.IsNothing(Me._navTree.SelectedNode) Then
                Me._navTree.SelectedNode.EnsureVisible()
            End If
        Finally
            Me._navTree.EndUpdate()
        End Try
        Me._navTree.Refresh()
    End Sub

    ''' <summary>
    ''' A code telescope file is an existing XML file whose root element is CodeTelescope.
    ''' </summary>
    Private Function IsValidFile(ByVal filePath As String) As Boolean
        If Information.IsNothing(filePath) OrElse Not File.Exists(filePath) Then
            Return False
        End If
        Try
            Dim document As New XmlDocument
            document.XmlResolver = Nothing
            document.Load(filePath)
            Return Not Information.IsNothing(document.DocumentElement) AndAlso document.DocumentElement.Name = "CodeTelescope"
        Catch ex As XmlException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a node for a code telescope XML file under the selected node (or at the root), with
    ''' the file's tooltip as its payload. False when the file is not a code telescope file.
    ''' </summary>
    Private Function LoadXmlNode(ByVal filePath As String, ByVal label As String, ByVal nodeType As DesignerCatalog.NodeTypes) As Boolean
        If Not Me.IsValidFile(filePath) Then
            Return False
        End If
        Me.AddTreeNode(New DesignerCatalog.DesignerTreeNode(label, nodeType, filePath, Me.GetTooltipFromXml(filePath)))
        Return True
    End Function

    ''' <summary>
    ''' Adds a node for an HTML help page under the selected node (or at the root).
    ''' </summary>
    Private Function LoadHtmlNode(ByVal filePath As String, ByVal label As String, ByVal nodeType As DesignerCatalog.NodeTypes) As Boolean
        Me.AddTreeNode(New DesignerCatalog.DesignerTreeNode(label, nodeType, filePath, Nothing))
        Return True
    End Function

    Private Sub AddTreeNode(ByVal node As DesignerCatalog.DesignerTreeNode)
        If Information.IsNothing(Me._navTree.SelectedNode) Then
            Me._navTree.Nodes.Add(node)
        Else
            Me._navTree.SelectedNode.Nodes.Add(node)
        End If
    End Sub

    ''' <summary>
    ''' The tab opens with its buttons and panes named and the open application's code in the tree.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Me._advancedBtn.Text = "&Advanced..."
        Me._insertBtn.Text = "&Insert"
        Me._expandBtn.Text = "E&xpand All"
        Me._helpBtn.Text = "&Help"
        Me._treeLabel.Text = "Application Classes"
        Me._browserLabel.Text = "Documentation"
        Me.ArrangePanes()
        Me.LoadApplicationCode()
    End Sub

    ''' <summary>
    ''' Places the panes in their holders: on the left the tree under its label with the buttons
    ''' below it, then the splitter, and on the right the documentation under its label.
    ''' </summary>
    Private Sub ArrangePanes()
        Me.SuspendLayout()
        For Each unused As Control In New Control() {Me._previewBox, Me._codeTelescopePanel, Me._zoomTrack, Me._mainHolder, Me._middleHolder}
            unused.Visible = False
        Next
        Me._treeLabelHolder.Controls.Add(Me._treeLabel)
        Me._treeLabel.Dock = DockStyle.Fill
        Me._treeLabelHolder.Dock = DockStyle.Top
        Me._treeLabelHolder.Height = 22
        Dim x As Integer = 4
        For Each button As Button In New Button() {Me._insertBtn, Me._expandBtn, Me._advancedBtn, Me._helpBtn}
            Me._bottomHolder.Controls.Add(button)
            button.Location = New System.Drawing.Point(x, 5)
            x += button.Width + 4
        Next
        ' Insert and Advanced have no job in this tree of classes and members.
        Me._insertBtn.Enabled = False
        Me._advancedBtn.Enabled = False
        Me._bottomHolder.Dock = DockStyle.Bottom
        Me._bottomHolder.Height = 34
        Me._navTree.Dock = DockStyle.Fill
        Me._treeHolder.Controls.AddRange(New Control() {Me._navTree, Me._bottomHolder, Me._treeLabelHolder})
        Me._treeHolder.Dock = DockStyle.Left
        Me._treeHolder.Width = Math.Max(x + 4, 380)
        Me._treeSplitter.Dock = DockStyle.Left
        Me._treeSplitter.Width = 4
        Me._browserLabelHolder.Controls.Add(Me._browserLabel)
        Me._browserLabel.Dock = DockStyle.Fill
        Me._browserLabelHolder.Dock = DockStyle.Top
        Me._browserLabelHolder.Height = 40
        Me._browserLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me._browserHolder.Controls.Add(Me._browser)
        Me._browser.Dock = DockStyle.Fill
        Me._browserHolder.Dock = DockStyle.Fill
        Me._rightHolder.Controls.AddRange(New Control() {Me._browserHolder, Me._browserLabelHolder})
        Me._rightHolder.Dock = DockStyle.Fill
        Me._treeHolder.BringToFront()
        Me._treeSplitter.BringToFront()
        Me._rightHolder.BringToFront()
        Me.AutoScroll = False
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Fills the tree with each layer as its hierarchy file (PresentationLayerHierarchy.xml,
    ''' DataAccessLayerHierarchy.xml) names it, and under it the classes of the open application's
    ''' code files of that layer, each with its members. A node's payload is its documentation.
    ''' </summary>
    Friend Sub LoadApplicationCode()
        Me._navTree.Nodes.Clear()
        Dim appPath As String = GalvaVik.Designer.SharedUtils.GetApplicationDirectory()
        If String.IsNullOrEmpty(appPath) OrElse Not Directory.Exists(appPath) Then Return
        Dim builder As New CodeTelescopeTreeBuilder(New PageSettings())
        Dim codeFolder As String = Path.Combine(appPath, "App_Code")
        For Each layer As Boolean In New Boolean() {True, False}
            Dim layerNode As DesignerCatalog.DesignerTreeNode = builder.GetWidgetsTree(Me._navTree, If(layer, "Page", "Table"), layer)
            If Information.IsNothing(layerNode) Then Continue For
            For Each codeFile As String In Directory.GetFiles(appPath, "*.*", SearchOption.AllDirectories)
                Dim extension As String = Path.GetExtension(codeFile).ToLowerInvariant()
                If extension <> ".vb" AndAlso extension <> ".cs" Then Continue For
                If codeFile.StartsWith(codeFolder, StringComparison.OrdinalIgnoreCase) = layer Then Continue For
                Me.AddClassNodes(layerNode, codeFile)
            Next
        Next
    End Sub

    Private Sub AddClassNodes(ByVal layerNode As TreeNode, ByVal codeFile As String)
        Dim parser As CodeParser = CodeManager.GetParsedFile(codeFile, True)
        If Information.IsNothing(parser) Then Return
        Dim code As String = parser.Contents
        For Each classInfo As CodeParser.ClassInfo In parser.Classes("")
            Dim classNode As New DesignerCatalog.DesignerTreeNode(classInfo.Name, DesignerCatalog.NodeTypes.Invalid, codeFile, _
                CodeTelescopeControl.GetDocumentation(code, classInfo.OuterStart))
            layerNode.Nodes.Add(classNode)
            For Each method As CodeParser.MethodInfo In classInfo.Methods
                classNode.Nodes.Add(New DesignerCatalog.DesignerTreeNode(method.Name, DesignerCatalog.NodeTypes.Invalid, codeFile, _
                    CodeTelescopeControl.GetDocumentation(code, method.OuterStart)))
            Next
        Next
    End Sub

    ''' <summary>
    ''' The documentation comment (''' or ///) on the lines just above the declaration at that
    ''' position, and above its attribute lines (&lt;System.Serializable()&gt; _, [Serializable]),
    ''' without its markers and tags; "" when there is none.
    ''' </summary>
    Friend Shared Function GetDocumentation(ByVal code As String, ByVal position As Integer) As String
        Dim lines As String() = code.Substring(0, Math.Max(0, Math.Min(position, code.Length))).Replace(vbCr, "").Split(ControlChars.Lf)
        Dim doc As New List(Of String)
        For index As Integer = lines.Length - 2 To 0 Step -1
            Dim line As String = lines(index).Trim()
            If doc.Count = 0 AndAlso (line.StartsWith("<") OrElse line.StartsWith("[")) Then Continue For
            If Not (line.StartsWith("'''") OrElse line.StartsWith("///")) Then Exit For
            doc.Insert(0, System.Text.RegularExpressions.Regex.Replace(line.Substring(3), "<[^>]*>", "").Trim())
        Next
        Return String.Join(" ", doc.Where(Function(text) text <> "")).Trim()
    End Function

    Private Sub OnExpandClick(ByVal sender As Object, ByVal e As EventArgs) Handles _expandBtn.Click
        Me._navTree.ExpandAll()
    End Sub

    Private Sub OnHelpClick(ByVal sender As Object, ByVal e As EventArgs) Handles _helpBtn.Click
        HelpLauncher.ShowHelpTopic(Me, "CodeTelescope")
    End Sub

    ''' <summary>The selected class or member shows its documentation.</summary>
    Private Sub OnNavTreeAfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles _navTree.AfterSelect
        Dim node As DesignerCatalog.DesignerTreeNode = TryCast(e.Node, DesignerCatalog.DesignerTreeNode)
        If Information.IsNothing(node) OrElse Information.IsNothing(node.Value) Then Return
        Dim text As String = CStr(node.DataValue)
        If String.IsNullOrEmpty(text) Then text = "No documentation is written for " & node.Text & "."
        Me._browser.DocumentText = "<html><body><h3>" & System.Net.WebUtility.HtmlEncode(node.Text) & "</h3><p>" & _
            System.Net.WebUtility.HtmlEncode(text) & "</p><p>" & System.Net.WebUtility.HtmlEncode(node.Value) & "</p></body></html>"
        Me._treeTips.SetToolTip(Me._navTree, text)
        Me._browserLabel.Text = "Documentation of " & node.Text & ": " & text
    End Sub

    ''' <summary>
    ''' Loads a code telescope file into the code document. False when it is not one.
    ''' </summary>
    Private Function LoadCodeFile(ByVal filePath As String) As Boolean
        If Not Me.IsValidFile(filePath) Then
            Return False
        End If
        Dim document As New XmlDocument
        document.XmlResolver = Nothing
        document.Load(filePath)
        Me._codeDocument = document
        Return True
    End Function

    ''' <summary>
    ''' True when the code-behind file holds the class and the method the goto item names.
    ''' </summary>
    Friend Shared Function ContainsCodeItem(ByVal codeFileName As String, ByVal item As HtmlPreviewControl.GotoItem) As Boolean
        Return CodeTelescopeControl.ContainsClassMember(codeFileName, item.ClassName, item.MethodName)
    End Function

    Friend Shared Function ContainsCodeItem(ByVal codeFileName As String, ByVal target As PageConfiguratorControl.GotoItemInfo) As Boolean
        Return CodeTelescopeControl.ContainsClassMember(codeFileName, target.ClassName, target.MethodName)
    End Function

    ''' <summary>
    ''' Reads the file as C# (.cs) or Visual Basic code and looks for both names among its
    ''' classes and procedures. False when the file is missing.
    ''' </summary>
    Private Shared Function ContainsClassMember(ByVal codeFileName As String, ByVal className As String, ByVal methodName As String) As Boolean
        If Information.IsNothing(codeFileName) OrElse Not File.Exists(codeFileName) Then
            Return False
        End If
        Dim document As CodeDocument
        If String.Equals(Path.GetExtension(codeFileName), ".cs", StringComparison.OrdinalIgnoreCase) Then
            document = New CSharpCodeFile(codeFileName, True)
        Else
            document = New VisualBasicSourceProcessor(codeFileName)
        End If
        Return Not Information.IsNothing(document.FindElement(className)) AndAlso Not Information.IsNothing(document.FindElement(methodName))
    End Function

End Class
End Namespace
