Namespace DesignerUI
Partial Friend Class PageGeneralPropertiesPanel
    Inherits System.Windows.Forms.UserControl

    'Component overrides dispose to clean up the component list. 
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer 
    Friend components As System.ComponentModel.IContainer

    Friend WithEvents _shortcutToWebPage As PageToolbarControl
    Friend WithEvents _generalAreaPanel As Panel

End Class
End Namespace
