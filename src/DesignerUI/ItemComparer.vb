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

End Class
End Namespace
