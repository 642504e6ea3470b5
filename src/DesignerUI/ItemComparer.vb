Namespace DesignerUI
Partial Friend Class ItemComparer
    Implements IComparer

    ''' <summary>
    ''' Orders items ascending by GetSortOrder, and equal orders compare as 0. It compares instead
    ''' of subtracting, so extreme values cannot overflow. Arguments that are not
    ''' ButtonActionCatalog throw InvalidCastException.
    ''' </summary>
    Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim firstOrder, secondOrder As Integer
        Dim firstItem As GalvaVik.Designer.ButtonActionCatalog = CType(x, GalvaVik.Designer.ButtonActionCatalog)
        Dim secondItem As GalvaVik.Designer.ButtonActionCatalog = CType(y, GalvaVik.Designer.ButtonActionCatalog)
        firstOrder = Me.GetSortOrder(firstItem)
        secondOrder = Me.GetSortOrder(secondItem)
        If firstOrder > secondOrder Then
            Return 1
        End If
        If firstOrder < secondOrder Then
            Return -1
        End If
        Return 0
    End Function

    ''' <summary>The panel types in the order templates are offered (see PanelTemplate).</summary>
    Private Shared ReadOnly PanelTypeOrder() As String = { _
        "Show Multiple Records", "Edit Multiple Records", "Show One Record", "Edit One Record", "Add One Record"}

    ''' <summary>
    ''' A panel template sorts by the place of its panel type in PanelTypeOrder (case ignored);
    ''' any other template, or an unknown type, sorts after them.
    ''' </summary>
    Private Function GetSortOrder(ByVal item As GalvaVik.Designer.ButtonActionCatalog) As Integer
        Dim template As GalvaVik.Designer.PanelTemplate = TryCast(item, GalvaVik.Designer.PanelTemplate)
        If template IsNot Nothing Then
            For i As Integer = 0 To PanelTypeOrder.Length - 1
                If String.Equals(template.PanelType, PanelTypeOrder(i), StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            Next
        End If
        Return PanelTypeOrder.Length
    End Function

End Class
End Namespace
