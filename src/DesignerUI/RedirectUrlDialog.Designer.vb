Namespace DesignerUI
Partial Class RedirectUrlDialog
    Inherits BaseForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents RedirectParamsLabel As System.Windows.Forms.Label
    Friend WithEvents RedirectUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents AspxPageDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RedirectUrlLabel As System.Windows.Forms.Label
    Friend WithEvents EditParameterButton As System.Windows.Forms.Button
    Friend WithEvents AddParameterButton As System.Windows.Forms.Button
    Friend WithEvents UrlOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents RedirectHelpPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ParameterListBox As System.Windows.Forms.ListBox
    Friend WithEvents DeleteParameterButton As System.Windows.Forms.Button
End Class
End Namespace
