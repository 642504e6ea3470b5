Option Strict On
Option Explicit On

Namespace DesignerUI
Partial Class PagePreviewControl
  Inherits UserControl

  Friend _components As System.ComponentModel.IContainer
  Friend WithEvents ContentsPanelField As System.Windows.Forms.Panel
  Friend WithEvents HeaderPanelField As System.Windows.Forms.Panel
  Friend WithEvents FocusTextBoxField As System.Windows.Forms.TextBox
End Class
End Namespace
