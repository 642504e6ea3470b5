Namespace DesignerUI
    Partial Friend Class FilePropertiesControl
        Inherits System.Windows.Forms.UserControl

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

        Friend WithEvents FilePropertiesPanel As System.Windows.Forms.Panel
        Friend WithEvents CreatedDateLabel As System.Windows.Forms.Label
        Friend WithEvents ModifiedDateLabel As System.Windows.Forms.Label
        Friend WithEvents CreatedDateBox As System.Windows.Forms.TextBox
        Friend WithEvents ModifiedDateBox As System.Windows.Forms.TextBox
        Friend WithEvents TypeLabel As System.Windows.Forms.Label
        Friend WithEvents FileLabel As System.Windows.Forms.Label
        Friend WithEvents TypeBox As System.Windows.Forms.TextBox
        Friend WithEvents FileBox As System.Windows.Forms.TextBox
    End Class
End Namespace
