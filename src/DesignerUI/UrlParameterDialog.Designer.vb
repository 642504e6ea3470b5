Namespace DesignerUI
Partial Class UrlParameterDialog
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

    Friend WithEvents EmbedImagesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents RedirectParamsLabel As System.Windows.Forms.Label
    Friend WithEvents AddSubjectExpressionButton As System.Windows.Forms.Button
    Friend WithEvents SubjectLabel As System.Windows.Forms.Label
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents FullUrlRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AddExpressionToContentButton As System.Windows.Forms.Button
    Friend WithEvents TextLabel As System.Windows.Forms.Label
    Friend WithEvents SubjectPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentUrlLabel As System.Windows.Forms.Label
    Friend WithEvents ParameterHintLabel As System.Windows.Forms.Label
    Friend WithEvents ContentGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SubjectTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContentUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ContentRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ContentUrlRadio As System.Windows.Forms.RadioButton
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents ContentOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UrlOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ParameterListBox As System.Windows.Forms.ListBox
    Friend WithEvents AspxPageDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RedirectHelpPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AddParameterButton As System.Windows.Forms.Button
    Friend WithEvents EditParameterButton As System.Windows.Forms.Button
    Friend WithEvents DeleteParameterButton As System.Windows.Forms.Button
End Class
End Namespace
