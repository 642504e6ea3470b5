Option Explicit On 

Namespace DesignerUI

Partial Friend Class PageTemplateItem
    Inherits System.Windows.Forms.UserControl

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    Private _components As System.ComponentModel.IContainer

    Friend WithEvents pnlContent As System.Windows.Forms.Panel
    Friend WithEvents lblTemplateName As System.Windows.Forms.Label
    Friend WithEvents pbxThumbnail As System.Windows.Forms.PictureBox
    Friend WithEvents pbxLarge As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblUnderPicture As System.Windows.Forms.Label

#End Region

End Class

End Namespace
