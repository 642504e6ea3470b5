Namespace Designer
Partial Friend Class BuildProgressForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer
    Friend WithEvents cancelButton As System.Windows.Forms.Button
    Friend WithEvents ProgressMessageLabel As System.Windows.Forms.Label
    Friend WithEvents TestConfigurationButton As System.Windows.Forms.Button
    Friend WithEvents ErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents ErrorsOrWarningsButton As System.Windows.Forms.Button
    Friend WithEvents YesButton As System.Windows.Forms.Button
    Friend WithEvents TroubleshootLabel As System.Windows.Forms.Label
    Friend WithEvents TroubleShootGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ErrorsOrWarningsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents HtmlLayoutTextLabel As System.Windows.Forms.Label
    Friend WithEvents AspxTextLabel As System.Windows.Forms.Label
    Friend WithEvents CodeFileTextLabel As System.Windows.Forms.Label
    Friend WithEvents StoreProcedureTextLabel As System.Windows.Forms.Label
    Friend WithEvents HtmlLayoutCountLabel As System.Windows.Forms.Label
    Friend WithEvents AspxCountLabel As System.Windows.Forms.Label
    Friend WithEvents CodeFileCountLabel As System.Windows.Forms.Label
    Friend WithEvents StoreProcedureCountLabel As System.Windows.Forms.Label
    Friend WithEvents AutoCloseCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BuildSuccessPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents FirstTimeRunLabel As System.Windows.Forms.Label

End Class
End Namespace
