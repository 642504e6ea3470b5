Imports System.ComponentModel

Namespace DesignerUI
    Partial Friend Class FilePropertiesControl2
        Inherits System.Windows.Forms.UserControl

        Friend WithEvents ComponentBindingFilePanel As System.Windows.Forms.Panel
        Friend WithEvents FilenameLabel As System.Windows.Forms.Label
        Friend WithEvents ModifiedDateLabel As System.Windows.Forms.Label
        Friend WithEvents ModifiedDateTextBox As System.Windows.Forms.TextBox
        Friend WithEvents BindButton As Genghis.Windows.Forms.ThemedButton
        Friend WithEvents FileTextBox As System.Windows.Forms.TextBox

        'Required by the Windows Form Designer
        Friend Components As System.ComponentModel.IContainer

        'UserControl overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
