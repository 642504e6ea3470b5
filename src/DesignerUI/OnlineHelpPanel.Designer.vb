Namespace DesignerUI
Partial Friend Class OnlineHelpPanel
    Inherits CodeEditorStep

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PictureBoxPanelField As System.Windows.Forms.Panel
    Friend WithEvents PictureBoxField As System.Windows.Forms.PictureBox
    Friend WithEvents HyperLinkPanelField As System.Windows.Forms.Panel
    Friend WithEvents ViewOnlineLinkField As System.Windows.Forms.LinkLabel

End Class
End Namespace
