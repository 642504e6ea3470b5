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

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ComponentsContainer = New System.ComponentModel.Container()
        Me.SourcePanel = New System.Windows.Forms.Panel()
        Me.PagePropertiesSourceArea = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'SourcePanel
        '
        Me.SourcePanel.Name = "SourcePanel"
        Me.SourcePanel.Location = New System.Drawing.Point(8, 8)
        Me.SourcePanel.Size = New System.Drawing.Size(320, 96)
        Me.SourcePanel.TabIndex = 0
        Me.Controls.Add(Me.SourcePanel)
        '
        'PagePropertiesSourceArea
        '
        Me.PagePropertiesSourceArea.Name = "PagePropertiesSourceArea"
        Me.PagePropertiesSourceArea.Location = New System.Drawing.Point(8, 110)
        Me.PagePropertiesSourceArea.Size = New System.Drawing.Size(320, 96)
        Me.PagePropertiesSourceArea.TabIndex = 1
        Me.Controls.Add(Me.PagePropertiesSourceArea)
        '
        'PageEditorControl
        '
        Me.ShortcutPanel = New PageToolbarControl()
        Me.ShortcutPanel.Name = "ShortcutPanel"
        Me.ShortcutPanel.Location = New System.Drawing.Point(8, 212)
        Me.ShortcutPanel.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.ShortcutPanel)
        Me.CodeBehindSyntaxEditor = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.CodeBehindSyntaxEditor.Name = "CodeBehindSyntaxEditor"
        Me.CodeBehindSyntaxEditor.Location = New System.Drawing.Point(8, 314)
        Me.CodeBehindSyntaxEditor.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.CodeBehindSyntaxEditor)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 220)
        Me.Name = "PageEditorControl"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
