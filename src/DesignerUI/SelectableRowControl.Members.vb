Namespace DesignerUI
Partial Friend Class SelectableRowControl

    ''' <summary>
    ''' A click on the page name counts as a click on the row, as for the menu name.
    ''' </summary>
    Private Sub lblPageName_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent RowClicked(Me)
    End Sub

    ''' <summary>
    ''' Checking the row raises RowSelected, clearing it RowDeselected.
    ''' </summary>
    Private Sub chkRowSelection_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If RowSelectionCheckBox.Checked Then
            RaiseEvent RowSelected(Me)
        Else
            RaiseEvent RowDeselected(Me)
        End If
    End Sub

End Class
End Namespace
