' Dialog form whose OK click handler is attached in code and whose Cancel button closes it with
' DialogResult.Cancel.
Option Strict On
Option Explicit On 

Imports System.Windows.Forms.Form

Namespace DesignerUI
Partial Friend Class NewQueryNameDialog
    Inherits System.Windows.Forms.Form

    Friend Sub New()
        InitializeComponent()
        AddHandler btnOK.Click, AddressOf btnOK_Click
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
