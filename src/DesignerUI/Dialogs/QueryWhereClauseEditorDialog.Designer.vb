Namespace DesignerUI.Dialogs
Partial Class QueryWhereClauseEditor

    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Friend ComponentsField As System.ComponentModel.IContainer

    '--------------------------------------------------------------------------
    ' Dispose of the form
    '--------------------------------------------------------------------------
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentsField Is Nothing) Then
                ComponentsField.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmbField As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTableViewQuery As System.Windows.Forms.ComboBox
    Friend WithEvents lblFieldLabel As System.Windows.Forms.Label
    Friend WithEvents lblTableViewQueryLabel As System.Windows.Forms.Label
    Friend WithEvents lblOperator As System.Windows.Forms.Label
    Friend WithEvents cmbOperator As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbtnTableField As System.Windows.Forms.RadioButton
    Friend WithEvents cmbTableFieldField As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTableFieldTable As System.Windows.Forms.ComboBox
    Friend WithEvents lblTableFieldField As System.Windows.Forms.Label
    Friend WithEvents rbtnConstant As System.Windows.Forms.RadioButton
    Friend WithEvents rbtnURLQueryString As System.Windows.Forms.RadioButton
    Friend WithEvents txtURLQueryString As System.Windows.Forms.TextBox
    Friend WithEvents txtConstant As System.Windows.Forms.TextBox
    Friend WithEvents BuiltInFunctionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents BuiltInFunctionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CustomFunctionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CustomFunctionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblCustomTagPrefix As System.Windows.Forms.Label
    Friend WithEvents lblCustomFunctionSuffix As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents pbxURLQueryStringHelp As System.Windows.Forms.PictureBox
    Friend WithEvents BuiltInFunctionHelpPicture As System.Windows.Forms.PictureBox
    Friend WithEvents rbtnLoggedInUser As System.Windows.Forms.RadioButton
End Class
End Namespace
