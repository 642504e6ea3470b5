Namespace DesignerUI

    Partial Class FieldTreePage
        Inherits System.Windows.Forms.TabPage

        Friend WithEvents FieldTreeControl As System.Windows.Forms.TreeView

    End Class

End Namespace
