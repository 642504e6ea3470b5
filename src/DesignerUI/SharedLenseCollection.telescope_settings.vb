Imports System.IO

Namespace DesignerUI

    Partial Public Class SharedLenseCollection

        Private ReadOnly _control As New FunctionLense(Me)

        ''' <summary>
        ''' The page the lenses look at, for class nodes that name a class but no file (the page's
        ''' code-behind file and its controls file hold those classes).
        ''' </summary>
        Public Settings As TelescopeSettings

        ''' <summary>The lense that lists the members of a class node.</summary>
        Public ReadOnly Property Control() As FunctionLense
            Get
                Return _control
            End Get
        End Property

        ''' <summary>Lists the methods of the class a telescope node stands for, under that node.</summary>
        Public Class FunctionLense

            Private ReadOnly _owner As SharedLenseCollection

            Friend Sub New(ByVal owner As SharedLenseCollection)
                _owner = owner
            End Sub

            ''' <summary>
            ''' Adds one Functions node for each method of the node's class (overloads once, in file
            ''' order). The class is read from the file the node's value names; a node whose value is
            ''' a class name is looked up in the page's code-behind and controls files.
            ''' </summary>
            Public Sub FillFunctions(ByVal node As TelescopeShared.TelescopeTreeNode)
                Dim className As String = node.Text
                Dim files As New ArrayList()
                If Not String.IsNullOrEmpty(node.Value) AndAlso File.Exists(node.Value) Then
                    files.Add(node.Value)
                Else
                    If Not String.IsNullOrEmpty(node.Value) Then className = node.Value
                    If _owner.Settings IsNot Nothing AndAlso Not String.IsNullOrEmpty(_owner.Settings.CodeBehindFilepath) Then
                        files.Add(_owner.Settings.CodeBehindFilepath)
                        files.Add(GalvaVik.Designer.DesignerContext.GetTargetControlsPath(_owner.Settings.CodeBehindFilepath))
                    End If
                End If
                For Each filePath As String In files
                    Dim parsed As CodeParser = CodeManager.GetParsedFile(filePath, True)
                    If parsed Is Nothing Then Continue For
                    Dim info As CodeParser.ClassInfo = parsed.FindClass(className)
                    If info Is Nothing Then Continue For
                    Dim added As New Hashtable(StringComparer.OrdinalIgnoreCase)
                    For Each method As CodeParser.MethodInfo In info.Methods
                        If added.ContainsKey(method.Name) Then Continue For
                        added(method.Name) = True
                        Dim methodNode As New TelescopeShared.TelescopeTreeNode(method.Name, DesignerCatalog.NodeTypes.Functions, filePath, method)
                        methodNode.ImageIndex = NodeTreeBase.IconIndices.ccfIcon
                        methodNode.SelectedImageIndex = methodNode.ImageIndex
                        node.Nodes.Add(methodNode)
                    Next
                    Return
                Next
            End Sub

        End Class

    End Class

End Namespace
