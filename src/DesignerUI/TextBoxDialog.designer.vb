Option Strict On
Option Explicit On
Imports System.Windows.Forms


Namespace DesignerUI
Partial Class TextBoxDialog
    Inherits TagBinderBase

#Region "Windows Designer"
    'Required by the Windows Form Designer
    Friend ComponentContainer As System.ComponentModel.IContainer
    Friend WithEvents lblTextBoxLabel As System.Windows.Forms.Label
    Friend WithEvents txtTextBox As System.Windows.Forms.TextBox
    Friend WithEvents gbxUI As LineEditorControl

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (ComponentContainer Is Nothing) Then
                ComponentContainer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region
End Class
End Namespace
