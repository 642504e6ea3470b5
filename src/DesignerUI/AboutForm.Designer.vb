Namespace DesignerUI
    Partial Friend Class AboutForm
        Inherits System.Windows.Forms.Form

        'Clean up any resources being used.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (Components Is Nothing) Then
                    Components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend Components As System.ComponentModel.IContainer
        Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
        Friend WithEvents OkButton As System.Windows.Forms.Button
        Friend WithEvents EditionLabel As System.Windows.Forms.Label
        Friend WithEvents VersionLabel As System.Windows.Forms.Label
        Friend WithEvents CopyrightLabel As System.Windows.Forms.Label
        Friend WithEvents GalvaVikLabel As System.Windows.Forms.Label
        Friend WithEvents SupportLink As System.Windows.Forms.LinkLabel
        Friend WithEvents SalesLabel As System.Windows.Forms.Label
        Friend WithEvents SupportLabel As System.Windows.Forms.Label
        Friend WithEvents AllRightsReservedLabel As System.Windows.Forms.Label
        Friend WithEvents SalesEmailLabel As System.Windows.Forms.Label
        Friend WithEvents LicenseKeyLabel As System.Windows.Forms.Label
        Friend WithEvents GalvaVikUrlLink As System.Windows.Forms.LinkLabel
        Friend WithEvents LicenseKeyTextBox As System.Windows.Forms.TextBox
        Friend WithEvents MsStatementLabel As System.Windows.Forms.Label

    End Class
End Namespace
