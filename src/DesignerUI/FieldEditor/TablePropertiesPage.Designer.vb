Namespace DesignerUI.FieldEditor

    Partial Class TablePropertiesPage
        Inherits UserControl

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer
        Friend WithEvents PropertiesPageTabPanel As Panel

        Friend WithEvents QueryTabPage As TabPage
        Friend WithEvents DisplayTabPage As TabPage
        Friend WithEvents FormatTabPage As TabPage
        Friend WithEvents KeysTab As TabPage
        Friend WithEvents ConstraintsTab As TabPage
        Friend WithEvents TablePropertiesTabs As TabControl
        Friend WithEvents QueryPageHost As FieldPropertiesPanel
        Friend WithEvents DisplayPageHost As FieldPropertiesPanel
        Friend WithEvents DeleteButton As Button
        Friend WithEvents EditButton As Button
        Friend WithEvents NewButton As Button
        Friend WithEvents KeyLinkField As LinkLabel
        Friend WithEvents KeyLabelField As Label
        Friend WithEvents NewTip As InfoIconControl

    End Class

End Namespace
