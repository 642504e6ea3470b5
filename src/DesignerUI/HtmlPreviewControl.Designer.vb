Namespace DesignerUI

Partial Friend Class HtmlPreviewControl
    Inherits System.Windows.Forms.UserControl

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents ContentsPanelField As System.Windows.Forms.Panel
    Friend WithEvents HeaderPanelField As System.Windows.Forms.Panel
    Friend WithEvents FocusTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents PreviewContextMenuField As System.Windows.Forms.ContextMenuStrip

End Class

End Namespace
