Namespace DesignerUI
Partial Class PageEditorControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso ComponentsContainer IsNot Nothing Then
            ComponentsContainer.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend ComponentsContainer As System.ComponentModel.IContainer

    Friend WithEvents ShortcutPanel As PageToolbarControl
    Friend WithEvents CodeBehindSyntaxEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend TypeMemberDropDown As ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.TypeMemberDropDownList
    Friend SourcePanel As System.Windows.Forms.Panel
    Friend WithEvents PagePropertiesSourceArea As System.Windows.Forms.Panel
End Class
End Namespace
