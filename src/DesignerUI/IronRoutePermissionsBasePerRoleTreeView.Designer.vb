Namespace DesignerUI

    Partial Class IronRoutePermissions
        Inherits IronSecurityPermissionsBase

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents CustomizedSecurityTreeView As GalvaVik.CSharpUtilities.CustomControls.TreeViewMultiSelectVer2

    End Class

End Namespace
