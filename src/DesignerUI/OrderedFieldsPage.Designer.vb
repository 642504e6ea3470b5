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
End Class
End Namespace
