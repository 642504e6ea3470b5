Namespace DesignerUI.Dialogs
Partial Friend Class QueryNameDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer
    Friend WithEvents ButtonPanelField As System.Windows.Forms.Panel
    Friend WithEvents HelpButtonField As System.Windows.Forms.Button
    Friend WithEvents OkButtonField As System.Windows.Forms.Button
    Friend WithEvents NameTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents NameLabelField As System.Windows.Forms.Label
    Friend WithEvents TopPanelField As System.Windows.Forms.Panel
    Friend WithEvents CancelButtonField As System.Windows.Forms.Button
End Class
End Namespace
