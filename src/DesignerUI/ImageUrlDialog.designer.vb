Option Strict On
Option Explicit On
Imports System.Windows.Forms


Namespace DesignerUI
Partial Class ImageUrlDialog
    Inherits TagBinderBase
#Region "Windows Designer"
    'Required by the Windows Form Designer
    Friend ComponentContainer As System.ComponentModel.IContainer

    Friend WithEvents ImageUILIne As LineEditorControl
    Friend WithEvents txtImageUrl As System.Windows.Forms.TextBox
    Friend WithEvents lblImageUrl As System.Windows.Forms.Label

    Friend WithEvents lblImageInstructions As System.Windows.Forms.Label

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
