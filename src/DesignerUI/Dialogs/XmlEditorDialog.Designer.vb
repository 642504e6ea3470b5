Imports System.ComponentModel
Imports System.Windows.Forms

Imports ActiproSoftware.SyntaxEditor
Namespace DesignerUI.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XmlEditorDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents LayoutPanelValue As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OkButtonValue As System.Windows.Forms.Button
    Friend WithEvents CancelButtonValue As System.Windows.Forms.Button
    Friend WithEvents XmlEditorValue As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents DescriptionLabelValue As System.Windows.Forms.Label
    Friend WithEvents UserTipValue As GalvaVik.DesignerUI.InfoIconControl
End Class
End Namespace
