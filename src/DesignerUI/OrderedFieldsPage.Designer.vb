Namespace DesignerUI
Partial Friend Class OrderedFieldsPage
    Inherits GalvaVik.DesignerUI.TagBinderBase

    'Required by the Windows Form Designer
    Friend _components As System.ComponentModel.IContainer

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "
    Friend WithEvents OrderedFieldSelector As GalvaVik.DesignerUI.FieldSelectionPage
    Friend WithEvents CategoriesGroupBox As GalvaVik.DesignerUI.LineEditorControl
#End Region

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.CategoriesGroupBox = New GalvaVik.DesignerUI.LineEditorControl()
        Me.OrderedFieldSelector = New GalvaVik.DesignerUI.FieldSelectionPage()
        Me.SuspendLayout()
        '
        'CategoriesGroupBox
        '
        Me.CategoriesGroupBox.Name = "CategoriesGroupBox"
        Me.CategoriesGroupBox.Location = New System.Drawing.Point(8, 8)
        Me.CategoriesGroupBox.Size = New System.Drawing.Size(320, 20)
        Me.CategoriesGroupBox.TabIndex = 0
        Me.Controls.Add(Me.CategoriesGroupBox)
        '
        'OrderedFieldSelector
        '
        Me.OrderedFieldSelector.Name = "OrderedFieldSelector"
        Me.OrderedFieldSelector.Location = New System.Drawing.Point(8, 34)
        Me.OrderedFieldSelector.Size = New System.Drawing.Size(320, 240)
        Me.OrderedFieldSelector.TabIndex = 1
        Me.Controls.Add(Me.OrderedFieldSelector)
        '
        'OrderedFieldsPage
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 290)
        Me.Name = "OrderedFieldsPage"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
