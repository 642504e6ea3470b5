Namespace DesignerUI.FieldEditor

    Partial Class TableSettingsPage
        Inherits UserControl

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                Dim className As String = Me.GetType().ToString()
                HandlerRegistry.Unregister(className)

                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents PageHost As Panel
        Friend WithEvents QueryPageField As QueryDesignerControl
        Friend WithEvents DisplayPageField As FieldPropertiesPanel
        Friend WithEvents PageTabs As Crownwood.DotNetMagic.Controls.TabControl
        Friend WithEvents QueryTab As Crownwood.DotNetMagic.Controls.TabPage
        Friend WithEvents DisplayTab As Crownwood.DotNetMagic.Controls.TabPage

    End Class

End Namespace
