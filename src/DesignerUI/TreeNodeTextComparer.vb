' Orders TreeNode objects by their text, lowercased with the invariant culture, for any caller
' that takes an IComparer. Both arguments are cast to TreeNode, so any other type throws
' InvalidCastException. Texts that are equal after lowercasing give 0.
Imports System.Windows.Forms

Namespace DesignerUI

    Friend Class TreeNodeTextComparer
        Implements IComparer

        Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim nodeX As TreeNode = DirectCast(x, TreeNode)
            Dim nodeY As TreeNode = DirectCast(y, TreeNode)
            If BaseClasses.Utils.StringUtils.InvariantLCase(nodeX.Text) < BaseClasses.Utils.StringUtils.InvariantLCase(nodeY.Text) Then
                Return -1
            End If
            If BaseClasses.Utils.StringUtils.InvariantLCase(nodeX.Text) > BaseClasses.Utils.StringUtils.InvariantLCase(nodeY.Text) Then
                Return 1
            End If
            Return 0
        End Function

    End Class

End Namespace
