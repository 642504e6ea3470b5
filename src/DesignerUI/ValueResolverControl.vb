' Abstract base user control whose subclasses each turn given HTML text into a resolved string.
Namespace DesignerUI
Friend MustInherit Class ValueResolverControl : Inherits UserControl

#Region "Methods"

    Friend MustOverride Function ResolveValue(ByVal htmlText As String) As String

#End Region

#Region "Constructors"

    Public Sub New()
    End Sub

#End Region

End Class
End Namespace
