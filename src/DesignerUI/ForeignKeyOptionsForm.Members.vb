Option Explicit On
Option Strict On

Namespace DesignerUI

Partial Friend Class ForeignKeyOptionsForm

    ' Each choice is written to the bound compositor at once: the field shown for the foreign key,
    ' the table or query it is read from, and whether the list keeps its items in view state.

    Private Sub FieldSelector_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _initializing OrElse SelfAttrs Is Nothing Then Return
        SetValueString("Field", FieldSelector.Text, False)
    End Sub

    Private Sub QuerySelector_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _initializing OrElse SelfAttrs Is Nothing Then Return
        SetValueString("Table", QuerySelector.Text, False)
    End Sub

    Private Sub ViewStateCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _initializing OrElse SelfAttrs Is Nothing Then Return
        SetValueString("EnableViewState", ViewStateCheckBox.Checked.ToString(), False)
    End Sub

End Class
End Namespace
