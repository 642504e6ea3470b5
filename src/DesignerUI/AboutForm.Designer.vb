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


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Components = New System.ComponentModel.Container()
            Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
            Me.OkButton = New System.Windows.Forms.Button()
            Me.EditionLabel = New System.Windows.Forms.Label()
            Me.VersionLabel = New System.Windows.Forms.Label()
            Me.CopyrightLabel = New System.Windows.Forms.Label()
            Me.GalvaVikLabel = New System.Windows.Forms.Label()
            Me.SupportLink = New System.Windows.Forms.LinkLabel()
            Me.SalesLabel = New System.Windows.Forms.Label()
            Me.SupportLabel = New System.Windows.Forms.Label()
            Me.AllRightsReservedLabel = New System.Windows.Forms.Label()
            Me.SalesEmailLabel = New System.Windows.Forms.Label()
            Me.LicenseKeyLabel = New System.Windows.Forms.Label()
            Me.GalvaVikUrlLink = New System.Windows.Forms.LinkLabel()
            Me.LicenseKeyTextBox = New System.Windows.Forms.TextBox()
            Me.MsStatementLabel = New System.Windows.Forms.Label()
            Me.SuspendLayout()
            '
            'LogoPictureBox
            '
            Me.LogoPictureBox.Name = "LogoPictureBox"
            Me.LogoPictureBox.Location = New System.Drawing.Point(12, 12)
            Me.LogoPictureBox.Size = New System.Drawing.Size(32, 32)
            Me.LogoPictureBox.TabIndex = 0
            Me.Controls.Add(Me.LogoPictureBox)
            '
            'OkButton
            '
            Me.OkButton.Name = "OkButton"
            Me.OkButton.Location = New System.Drawing.Point(333, 274)
            Me.OkButton.Size = New System.Drawing.Size(75, 24)
            Me.OkButton.TabIndex = 1
            Me.OkButton.Text = "OK"
            Me.Controls.Add(Me.OkButton)
            '
            'EditionLabel
            '
            Me.EditionLabel.Name = "EditionLabel"
            Me.EditionLabel.Location = New System.Drawing.Point(56, 32)
            Me.EditionLabel.Size = New System.Drawing.Size(352, 20)
            Me.EditionLabel.TabIndex = 2
            Me.EditionLabel.Text = ""
            Me.Controls.Add(Me.EditionLabel)
            '
            'VersionLabel
            '
            Me.VersionLabel.Name = "VersionLabel"
            Me.VersionLabel.Location = New System.Drawing.Point(56, 52)
            Me.VersionLabel.Size = New System.Drawing.Size(352, 20)
            Me.VersionLabel.TabIndex = 3
            Me.VersionLabel.Text = "Version"
            Me.Controls.Add(Me.VersionLabel)
            '
            'CopyrightLabel
            '
            Me.CopyrightLabel.Name = "CopyrightLabel"
            Me.CopyrightLabel.Location = New System.Drawing.Point(12, 84)
            Me.CopyrightLabel.Size = New System.Drawing.Size(396, 20)
            Me.CopyrightLabel.TabIndex = 4
            Me.CopyrightLabel.Text = "Copyright © GalvaVik."
            Me.Controls.Add(Me.CopyrightLabel)
            '
            'GalvaVikLabel
            '
            Me.GalvaVikLabel.Name = "GalvaVikLabel"
            Me.GalvaVikLabel.Location = New System.Drawing.Point(56, 12)
            Me.GalvaVikLabel.Size = New System.Drawing.Size(352, 20)
            Me.GalvaVikLabel.TabIndex = 5
            Me.GalvaVikLabel.Text = "GalvaVik Designer"
            Me.Controls.Add(Me.GalvaVikLabel)
            '
            'SupportLink
            '
            Me.SupportLink.Name = "SupportLink"
            Me.SupportLink.Location = New System.Drawing.Point(90, 180)
            Me.SupportLink.Size = New System.Drawing.Size(318, 20)
            Me.SupportLink.TabIndex = 6
            Me.SupportLink.Text = "www.galvavik.example/support"
            Me.Controls.Add(Me.SupportLink)
            '
            'SalesLabel
            '
            Me.SalesLabel.Name = "SalesLabel"
            Me.SalesLabel.Location = New System.Drawing.Point(12, 156)
            Me.SalesLabel.Size = New System.Drawing.Size(78, 20)
            Me.SalesLabel.TabIndex = 7
            Me.SalesLabel.Text = "Sales:"
            Me.Controls.Add(Me.SalesLabel)
            '
            'SupportLabel
            '
            Me.SupportLabel.Name = "SupportLabel"
            Me.SupportLabel.Location = New System.Drawing.Point(12, 180)
            Me.SupportLabel.Size = New System.Drawing.Size(78, 20)
            Me.SupportLabel.TabIndex = 8
            Me.SupportLabel.Text = "Support:"
            Me.Controls.Add(Me.SupportLabel)
            '
            'AllRightsReservedLabel
            '
            Me.AllRightsReservedLabel.Name = "AllRightsReservedLabel"
            Me.AllRightsReservedLabel.Location = New System.Drawing.Point(12, 104)
            Me.AllRightsReservedLabel.Size = New System.Drawing.Size(396, 20)
            Me.AllRightsReservedLabel.TabIndex = 9
            Me.AllRightsReservedLabel.Text = "All rights reserved."
            Me.Controls.Add(Me.AllRightsReservedLabel)
            '
            'SalesEmailLabel
            '
            Me.SalesEmailLabel.Name = "SalesEmailLabel"
            Me.SalesEmailLabel.Location = New System.Drawing.Point(90, 156)
            Me.SalesEmailLabel.Size = New System.Drawing.Size(318, 20)
            Me.SalesEmailLabel.TabIndex = 10
            Me.SalesEmailLabel.Text = "sales@galvavik.example"
            Me.Controls.Add(Me.SalesEmailLabel)
            '
            'LicenseKeyLabel
            '
            Me.LicenseKeyLabel.Name = "LicenseKeyLabel"
            Me.LicenseKeyLabel.Location = New System.Drawing.Point(12, 208)
            Me.LicenseKeyLabel.Size = New System.Drawing.Size(78, 20)
            Me.LicenseKeyLabel.TabIndex = 11
            Me.LicenseKeyLabel.Text = "Product key:"
            Me.Controls.Add(Me.LicenseKeyLabel)
            '
            'GalvaVikUrlLink
            '
            Me.GalvaVikUrlLink.Name = "GalvaVikUrlLink"
            Me.GalvaVikUrlLink.Location = New System.Drawing.Point(12, 128)
            Me.GalvaVikUrlLink.Size = New System.Drawing.Size(396, 20)
            Me.GalvaVikUrlLink.TabIndex = 12
            Me.GalvaVikUrlLink.Text = "www.galvavik.example"
            Me.Controls.Add(Me.GalvaVikUrlLink)
            '
            'LicenseKeyTextBox
            '
            Me.LicenseKeyTextBox.Name = "LicenseKeyTextBox"
            Me.LicenseKeyTextBox.Location = New System.Drawing.Point(90, 206)
            Me.LicenseKeyTextBox.Size = New System.Drawing.Size(318, 20)
            Me.LicenseKeyTextBox.TabIndex = 13
            Me.Controls.Add(Me.LicenseKeyTextBox)
            '
            'MsStatementLabel
            '
            Me.MsStatementLabel.Name = "MsStatementLabel"
            Me.MsStatementLabel.Location = New System.Drawing.Point(12, 236)
            Me.MsStatementLabel.Size = New System.Drawing.Size(396, 30)
            Me.MsStatementLabel.TabIndex = 14
            Me.MsStatementLabel.Text = "Microsoft, Windows, Visual Studio and ASP.NET are trademarks or registered trademarks of Microsoft Corporation."
            Me.Controls.Add(Me.MsStatementLabel)
            '
            'AboutForm
            '
            Me.ClientSize = New System.Drawing.Size(420, 310)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Name = "AboutForm"
            Me.Text = "About GalvaVik Designer"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
