Namespace DesignerUI

    Partial Friend Class TagBinderBase

        ''' <summary>Redraws the binder and its controls; binders that hold more state reset it first.</summary>
        Friend Overridable Sub RefreshData()
            Me.Invalidate(True)
            Me.Update()
        End Sub

    End Class

End Namespace
