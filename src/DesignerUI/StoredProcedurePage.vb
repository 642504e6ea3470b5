' A shared-lens tree page for stored procedures that can tell whether a tree already has a node
' with a given text and, when asked for its placeholder page, runs the edition feature check for
' stored procedures.
Imports GalvaVik.Designer

Namespace DesignerUI
    Friend Class StoredProcedurePage
        Inherits SharedLensTreeBase

        Friend Sub New(ByVal settings As PageSettings, ByVal sharedLenses As SettingsWrapper)
            MyBase.New(settings, sharedLenses)
        End Sub

        Private Function ItemExist(ByVal tree As System.Windows.Forms.TreeView, ByVal addNode As DesignerCatalog.DesignerTreeNode) As Boolean
            Dim retNode As DesignerCatalog.DesignerTreeNode
            ' Exact text search from the tree's TopNode; any match counts as an existing item.
            retNode = NodeTreeBase.FindNodeByExactText(CType(tree.TopNode, DesignerCatalog.DesignerTreeNode), addNode.Text)

            If IsNothing(retNode) Then
                Return False
            Else
                Return True
            End If
        End Function

        Friend Overrides Sub ShowPlaceholderPage2(ByVal browser As AxSHDocVw.AxWebBrowser)
            ' The check runs only when the edition reports the feature as available; otherwise the
            ' call does nothing.
            If EditionManager.IsFeatureAvailable(EditionManager.Features.StoredProcedure) Then
                GalvaVik.Tools.FeatureChecker.CheckFeature(EditionManager.Features.StoredProcedure)
            End If
        End Sub

    End Class
End Namespace
