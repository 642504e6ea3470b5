Imports GalvaVik.Designer

Namespace DesignerUI.Dialogs
Partial Friend Class ProductionUrlDialog

    ''' <summary>The server named last, offered again the next time the dialog opens.</summary>
    Private Shared _lastServerName As String = ""

    ''' <summary>
    ''' The labels around the server box hold the troubleshooting page's address:
    ''' http://[server]/[virtual directory]/Troubleshooting/default.html.
    ''' </summary>
    Private Sub InitializeControls()
        UrlLHS.Text = "http://"
        UrlRhsLabel.Text = "/" & DesignerContext.GetAppVirtualDirectory() & "/Troubleshooting/default.html"
        btnCancel.DialogResult = DialogResult.Cancel
        AcceptButton = OkButton
        CancelButton = btnCancel
    End Sub

    Private Sub ProductionUrlDialog_Load(ByVal sender As Object, ByVal e As EventArgs)
        ProductionServerName.Text = _lastServerName
        ProductionServerName.Focus()
    End Sub

    ''' <summary>OK needs a server name.</summary>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If ProductionServerName.Text.Trim() = "" Then
            MessageBox.Show(Me, "Please enter the name of the production server.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ProductionServerName.Focus()
            Return
        End If
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub ProductionUrlDialog_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        If DialogResult = DialogResult.OK Then
            _lastServerName = ProductionServerName.Text.Trim()
        End If
    End Sub

End Class
End Namespace
