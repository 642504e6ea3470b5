Namespace DesignerUI
Partial Friend Class StartPageSettingsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    Friend WithEvents _startPageLabel As System.Windows.Forms.Label
    Friend WithEvents _errorPageLabel As System.Windows.Forms.Label
    Friend WithEvents _forbiddenPageLabel As System.Windows.Forms.Label
    Friend WithEvents _signInPageLabel As System.Windows.Forms.Label
    Friend WithEvents _signOutPageLabel As System.Windows.Forms.Label
    Friend WithEvents _instructionsLabel As System.Windows.Forms.Label
    Friend WithEvents _startPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _errorPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _forbiddenPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _signInPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _signOutPageComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _cancelButton As System.Windows.Forms.Button
    Friend WithEvents _helpButton As System.Windows.Forms.Button
    Friend WithEvents _errorProvider As System.Windows.Forms.ErrorProvider

End Class
End Namespace
