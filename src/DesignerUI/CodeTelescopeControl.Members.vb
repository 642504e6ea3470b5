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

    Friend Shared Function T(ByVal codeFileName As String, ByVal target As PageConfiguratorControl.GotoItemInfo) As Boolean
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
