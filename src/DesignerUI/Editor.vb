' An empty class in the DesignerUI namespace that declares no members.
Namespace DesignerUI
Public Class Editor


End Class
End Namespace
