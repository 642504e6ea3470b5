' A shared-lens tree page for tables that sorts table type names into folder captions, checks a
' tree for an existing node text and shows the base placeholder page.
Imports GalvaVik.Designer

Namespace DesignerUI
    Friend Class TableFolderPage
        Inherits SharedLensTreeBase

        Friend Sub New(ByVal settings As PageSettings, ByVal sharedLenses As SettingsWrapper)
            MyBase.New(settings, sharedLenses)
        End Sub

        ''' <summary>
        ''' Maps a type name to Tables, Views or Custom Queries, and any other name falls through to
        ''' return Nothing. Literal cases are tested first, so enum names equal to them, such as
        ''' GENERIC or VIEW, match there, while WORKFLOW, WORKFLOWJOURNAL and NAVMENU reach only the
        ''' enum cases and give Tables.
        ''' </summary>
        Private Function TableTypeConverter(ByVal tabletype As String) As String
            Select Case tabletype
                Case "GENERIC", "TABLE", "USER"
                    Return "Tables"
                Case "VIEW", "USERVIEW"
                    Return "Views"
                Case "VIRTUAL"
                    Return "Custom Queries"
                Case TableDefinition2.TABLETYPES.GENERIC.ToString, TableDefinition2.TABLETYPES.USER.ToString, TableDefinition2.TABLETYPES.WORKFLOW.ToString, TableDefinition2.TABLETYPES.WORKFLOWJOURNAL.ToString, TableDefinition2.TABLETYPES.NAVMENU.ToString
                    Return "Tables"
                Case TableDefinition2.TABLETYPES.VIEW.ToString, TableDefinition2.TABLETYPES.USERVIEW.ToString
                    Return "Views"
                Case TableDefinition2.TABLETYPES.VIRTUAL.ToString
                    Return "Custom Queries"
            End Select
        End Function

        Private Function ItemExist(ByVal tree As System.Windows.Forms.TreeView, ByVal addNode As DesignerCatalog.DesignerTreeNode) As Boolean
            Dim retNode As DesignerCatalog.DesignerTreeNode
            ' Exact text search from the tree's TopNode; a found node means the item already
            ' exists.
            retNode = NodeTreeBase.FindNodeByExactText(CType(tree.TopNode, DesignerCatalog.DesignerTreeNode), addNode.Text)

            If IsNothing(retNode) Then
                Return False
            Else
                Return True
            End If
        End Function

        Friend Overrides Sub ShowPlaceholderPage2(ByVal browser As AxSHDocVw.AxWebBrowser)
            ' Passes the same browser straight to the base placeholder page.
            Me.ShowPlaceholderPage(browser)
        End Sub

    End Class
End Namespace
