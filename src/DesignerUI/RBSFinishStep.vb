Namespace DesignerUI
''' <summary>
''' Controls, step text and the back link to Step4 come from InitializeComponent.
''' </summary>
Partial Public Class RBSFinishStep

End Class
End Namespace
