Namespace DesignerUI
Partial Class CodeBehindPanel

    Friend WithEvents ComponentBindingPanelField As System.Windows.Forms.Panel
    Friend WithEvents CodeBehindLabelField As System.Windows.Forms.Label
    Friend WithEvents PageLabel As System.Windows.Forms.Label
    Friend WithEvents SafeCodeBehindTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents PageTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents SafeCodeBehindLabelField As System.Windows.Forms.Label
    Friend WithEvents GeneratedCodeBehindTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NotYetGeneratedLabel As System.Windows.Forms.Label

#Region " Component Designer generated code "

    'CodeBehindPanel overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentContainerField Is Nothing) Then
                ComponentContainerField.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend ComponentContainerField As System.ComponentModel.IContainer


#End Region

End Class
End Namespace
