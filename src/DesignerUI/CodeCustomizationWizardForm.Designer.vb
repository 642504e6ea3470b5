Option Strict On
Option Explicit On

Namespace DesignerUI
Partial Friend Class CodeCustomizationWizardForm
    Inherits CodeEditorStep

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TreePanelControl As System.Windows.Forms.Panel
    Friend WithEvents CustomizationTreeControl As System.Windows.Forms.TreeView
    Friend WithEvents DescriptionPanelControl As System.Windows.Forms.Panel
    Friend WithEvents MainPanelControl As System.Windows.Forms.Panel
    Friend WithEvents InfoTabsControl As Crownwood.DotNetMagic.Controls.TabControl
    Friend WithEvents PrintButtonControl As System.Windows.Forms.Button
    Friend WithEvents HelpToolTipControl As System.Windows.Forms.ToolTip
    Friend WithEvents ToggleTreeButtonControl As System.Windows.Forms.Button
#End Region
    Friend WithEvents ShowAllButtonControl As System.Windows.Forms.Button
    Friend WithEvents PreviewTabControl As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents DescriptionTabControl As Crownwood.DotNetMagic.Controls.TabPage
    Friend WithEvents TreeSplitterControl As System.Windows.Forms.Splitter
    Friend WithEvents SelectionStepEditorControl As ActiproSoftware.SyntaxEditor.SyntaxEditor
End Class
End Namespace
