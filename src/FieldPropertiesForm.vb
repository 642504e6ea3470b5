' Properties dialog. Close closes the form, and Advanced shows a message box over it. Construction
' only builds the designer controls.
Partial Class FieldPropertiesForm

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

    End Sub


    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles CloseButtonField.Click
        ' No DialogResult is assigned here before closing.
        Me.Close()

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles ApplyButtonField.Click

    End Sub

    Private Sub btnAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdvancedButtonField.Click
        ' The message box is modal, owned by this form, and has only an OK button.
        MessageBox.Show(Me, _
            """Advanced"" properties not yet implemented.", _
            "Not implemented", _
            MessageBoxButtons.OK)

    End Sub

End Class
