Partial Friend Class PageItemControl
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Components Is Nothing) Then
                Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents lblThemeName As System.Windows.Forms.Label
    Friend WithEvents pbxThemeImage As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTheme As System.Windows.Forms.Panel

    Friend WithEvents imgFreeEdition As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents imgProEdition As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents imgEnterpriseEdition As GalvaVik.DesignerUI.InfoIconControl

    Friend WithEvents pnlImages As System.Windows.Forms.Panel
    Friend WithEvents lblFiller As System.Windows.Forms.Label

End Class
