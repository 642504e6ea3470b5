' Declares the fields the layout code fills in, and disposes ComponentContainer along with the
' step.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Namespace DesignerUI
Partial Class CodeEditorStep
	Inherits TSWizards.BaseStep
	
    Friend EditorControl As ActiproSoftware.SyntaxEditor.SyntaxEditor

	Friend ComponentContainer As System.ComponentModel.IContainer
	Friend WithEvents pbxBulb As System.Windows.Forms.PictureBox

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on explicit disposal, not during finalization, but
        ' the base Dispose still runs in both cases.
        If disposing Then
            If Not (ComponentContainer Is Nothing) Then
                ComponentContainer.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
