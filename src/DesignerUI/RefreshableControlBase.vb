Namespace DesignerUI

    ''' <summary>
    ''' A pane that reloads what it shows when it is refreshed: Refresh raises BeforeRefresh (so
    ''' pending edits can be saved), runs RefreshContent, raises AfterRefresh (so the pane can load
    ''' again), and then repaints.
    ''' </summary>
    Friend Class RefreshableControlBase
        Inherits System.Windows.Forms.UserControl

        Friend Event BeforeRefresh(ByVal sender As Object, ByVal e As EventArgs)
        Friend Event AfterRefresh(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Reloads the pane's content; the base pane has none.
        ''' </summary>
        Protected Overridable Sub RefreshContent()
        End Sub

        Public Overrides Sub Refresh()
            RaiseEvent BeforeRefresh(Me, EventArgs.Empty)
            RefreshContent()
            RaiseEvent AfterRefresh(Me, EventArgs.Empty)
            MyBase.Refresh()
        End Sub

    End Class

End Namespace
