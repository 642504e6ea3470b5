Imports System.ComponentModel

Namespace DesignerUI
    Partial Friend Class FolderPropertiesControl
        Inherits System.Windows.Forms.UserControl

        Friend WithEvents FolderPropertiesPanel As System.Windows.Forms.Panel
        Friend WithEvents DirectoryLabel As System.Windows.Forms.Label
        Friend WithEvents CreatedDateLabel As System.Windows.Forms.Label
        Friend WithEvents ModifiedDateLabel As System.Windows.Forms.Label
        Friend WithEvents DirectoryTextBox As System.Windows.Forms.TextBox
        Friend WithEvents CreatedDateTextBox As System.Windows.Forms.TextBox
        Friend WithEvents ModifiedDateTextBox As System.Windows.Forms.TextBox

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
