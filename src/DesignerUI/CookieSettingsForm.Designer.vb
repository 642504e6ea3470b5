Namespace DesignerUI
Partial Friend Class CookieSettingsForm
    Inherits System.Windows.Forms.Form

    Friend Components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents roleInfoTipDomain As InfoIconControl
    Friend WithEvents roleInfoTipMaxCachedResults As InfoIconControl
    Friend WithEvents tbxMaxCachedResults As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxCachedResults As System.Windows.Forms.Label
    Friend WithEvents roleInfoTipCookiePath As InfoIconControl
    Friend WithEvents roleInfoTipRequireSSL As InfoIconControl
    Friend WithEvents roleInfoTipCookieSlidingExpiration As InfoIconControl
    Friend WithEvents cbxCookieRequireSSL As System.Windows.Forms.ComboBox
    Friend WithEvents roleInfoTipCookieProtection As InfoIconControl
    Friend WithEvents lblCookieRequireSSL As System.Windows.Forms.Label
    Friend WithEvents roleInfoTipCreatePersistentCookie As InfoIconControl
    Friend WithEvents cbxCookieSlidingExpiration As System.Windows.Forms.ComboBox
    Friend WithEvents lblCookieTimeout As System.Windows.Forms.Label
    Friend WithEvents lblCookieSlidingExpiration As System.Windows.Forms.Label
    Friend WithEvents cbxCreatePersistentCookie As System.Windows.Forms.ComboBox
    Friend WithEvents tbxCookieTimeout As System.Windows.Forms.TextBox
    Friend WithEvents lblCreatePersistentCookie As System.Windows.Forms.Label
    Friend WithEvents roleInfoTipCookieTimeout As InfoIconControl
    Friend WithEvents lblCacheRolesInCookie As System.Windows.Forms.Label
    Friend WithEvents cbxCacheRolesInCookie As System.Windows.Forms.ComboBox
    Friend WithEvents roleInfoTipCacheRolesInCookie As InfoIconControl
    Friend WithEvents tbxDomain As System.Windows.Forms.TextBox
    Friend WithEvents lblCookieName As System.Windows.Forms.Label
    Friend WithEvents lblDomain As System.Windows.Forms.Label
    Friend WithEvents tbxCookieName As System.Windows.Forms.TextBox
    Friend WithEvents roleInfoTipCookieName As InfoIconControl
    Friend WithEvents lblCookiePath As System.Windows.Forms.Label
    Friend WithEvents tbxCookiePath As System.Windows.Forms.TextBox
    Friend WithEvents cbxCookieProtection As System.Windows.Forms.ComboBox
    Friend WithEvents lblCookieProtection As System.Windows.Forms.Label

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.roleInfoTipDomain = New InfoIconControl()
        Me.roleInfoTipMaxCachedResults = New InfoIconControl()
        Me.tbxMaxCachedResults = New System.Windows.Forms.TextBox()
        Me.lblMaxCachedResults = New System.Windows.Forms.Label()
        Me.roleInfoTipCookiePath = New InfoIconControl()
        Me.roleInfoTipRequireSSL = New InfoIconControl()
        Me.roleInfoTipCookieSlidingExpiration = New InfoIconControl()
        Me.cbxCookieRequireSSL = New System.Windows.Forms.ComboBox()
        Me.roleInfoTipCookieProtection = New InfoIconControl()
        Me.lblCookieRequireSSL = New System.Windows.Forms.Label()
        Me.roleInfoTipCreatePersistentCookie = New InfoIconControl()
        Me.cbxCookieSlidingExpiration = New System.Windows.Forms.ComboBox()
        Me.lblCookieTimeout = New System.Windows.Forms.Label()
        Me.lblCookieSlidingExpiration = New System.Windows.Forms.Label()
        Me.cbxCreatePersistentCookie = New System.Windows.Forms.ComboBox()
        Me.tbxCookieTimeout = New System.Windows.Forms.TextBox()
        Me.lblCreatePersistentCookie = New System.Windows.Forms.Label()
        Me.roleInfoTipCookieTimeout = New InfoIconControl()
        Me.lblCacheRolesInCookie = New System.Windows.Forms.Label()
        Me.cbxCacheRolesInCookie = New System.Windows.Forms.ComboBox()
        Me.roleInfoTipCacheRolesInCookie = New InfoIconControl()
        Me.tbxDomain = New System.Windows.Forms.TextBox()
        Me.lblCookieName = New System.Windows.Forms.Label()
        Me.lblDomain = New System.Windows.Forms.Label()
        Me.tbxCookieName = New System.Windows.Forms.TextBox()
        Me.roleInfoTipCookieName = New InfoIconControl()
        Me.lblCookiePath = New System.Windows.Forms.Label()
        Me.tbxCookiePath = New System.Windows.Forms.TextBox()
        Me.cbxCookieProtection = New System.Windows.Forms.ComboBox()
        Me.lblCookieProtection = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Location = New System.Drawing.Point(8, 8)
        Me.btnCancel.Size = New System.Drawing.Size(90, 24)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.Controls.Add(Me.btnCancel)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Location = New System.Drawing.Point(8, 38)
        Me.btnOK.Size = New System.Drawing.Size(90, 24)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.Controls.Add(Me.btnOK)
        '
        'roleInfoTipDomain
        '
        Me.roleInfoTipDomain.Name = "roleInfoTipDomain"
        Me.roleInfoTipDomain.Location = New System.Drawing.Point(8, 68)
        Me.roleInfoTipDomain.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipDomain.TabIndex = 2
        Me.Controls.Add(Me.roleInfoTipDomain)
        '
        'roleInfoTipMaxCachedResults
        '
        Me.roleInfoTipMaxCachedResults.Name = "roleInfoTipMaxCachedResults"
        Me.roleInfoTipMaxCachedResults.Location = New System.Drawing.Point(8, 90)
        Me.roleInfoTipMaxCachedResults.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipMaxCachedResults.TabIndex = 3
        Me.Controls.Add(Me.roleInfoTipMaxCachedResults)
        '
        'tbxMaxCachedResults
        '
        Me.tbxMaxCachedResults.Name = "tbxMaxCachedResults"
        Me.tbxMaxCachedResults.Location = New System.Drawing.Point(8, 112)
        Me.tbxMaxCachedResults.Size = New System.Drawing.Size(320, 20)
        Me.tbxMaxCachedResults.TabIndex = 4
        Me.Controls.Add(Me.tbxMaxCachedResults)
        '
        'lblMaxCachedResults
        '
        Me.lblMaxCachedResults.Name = "lblMaxCachedResults"
        Me.lblMaxCachedResults.Location = New System.Drawing.Point(8, 138)
        Me.lblMaxCachedResults.Size = New System.Drawing.Size(320, 20)
        Me.lblMaxCachedResults.TabIndex = 5
        Me.lblMaxCachedResults.Text = "Max Cached Results"
        Me.Controls.Add(Me.lblMaxCachedResults)
        '
        'roleInfoTipCookiePath
        '
        Me.roleInfoTipCookiePath.Name = "roleInfoTipCookiePath"
        Me.roleInfoTipCookiePath.Location = New System.Drawing.Point(8, 164)
        Me.roleInfoTipCookiePath.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipCookiePath.TabIndex = 6
        Me.Controls.Add(Me.roleInfoTipCookiePath)
        '
        'roleInfoTipRequireSSL
        '
        Me.roleInfoTipRequireSSL.Name = "roleInfoTipRequireSSL"
        Me.roleInfoTipRequireSSL.Location = New System.Drawing.Point(8, 186)
        Me.roleInfoTipRequireSSL.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipRequireSSL.TabIndex = 7
        Me.Controls.Add(Me.roleInfoTipRequireSSL)
        '
        'roleInfoTipCookieSlidingExpiration
        '
        Me.roleInfoTipCookieSlidingExpiration.Name = "roleInfoTipCookieSlidingExpiration"
        Me.roleInfoTipCookieSlidingExpiration.Location = New System.Drawing.Point(8, 208)
        Me.roleInfoTipCookieSlidingExpiration.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipCookieSlidingExpiration.TabIndex = 8
        Me.Controls.Add(Me.roleInfoTipCookieSlidingExpiration)
        '
        'cbxCookieRequireSSL
        '
        Me.cbxCookieRequireSSL.Name = "cbxCookieRequireSSL"
        Me.cbxCookieRequireSSL.Location = New System.Drawing.Point(8, 230)
        Me.cbxCookieRequireSSL.Size = New System.Drawing.Size(320, 21)
        Me.cbxCookieRequireSSL.TabIndex = 9
        Me.Controls.Add(Me.cbxCookieRequireSSL)
        '
        'roleInfoTipCookieProtection
        '
        Me.roleInfoTipCookieProtection.Name = "roleInfoTipCookieProtection"
        Me.roleInfoTipCookieProtection.Location = New System.Drawing.Point(8, 257)
        Me.roleInfoTipCookieProtection.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipCookieProtection.TabIndex = 10
        Me.Controls.Add(Me.roleInfoTipCookieProtection)
        '
        'lblCookieRequireSSL
        '
        Me.lblCookieRequireSSL.Name = "lblCookieRequireSSL"
        Me.lblCookieRequireSSL.Location = New System.Drawing.Point(8, 279)
        Me.lblCookieRequireSSL.Size = New System.Drawing.Size(320, 20)
        Me.lblCookieRequireSSL.TabIndex = 11
        Me.lblCookieRequireSSL.Text = "Cookie Require SSL"
        Me.Controls.Add(Me.lblCookieRequireSSL)
        '
        'roleInfoTipCreatePersistentCookie
        '
        Me.roleInfoTipCreatePersistentCookie.Name = "roleInfoTipCreatePersistentCookie"
        Me.roleInfoTipCreatePersistentCookie.Location = New System.Drawing.Point(8, 305)
        Me.roleInfoTipCreatePersistentCookie.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipCreatePersistentCookie.TabIndex = 12
        Me.Controls.Add(Me.roleInfoTipCreatePersistentCookie)
        '
        'cbxCookieSlidingExpiration
        '
        Me.cbxCookieSlidingExpiration.Name = "cbxCookieSlidingExpiration"
        Me.cbxCookieSlidingExpiration.Location = New System.Drawing.Point(8, 327)
        Me.cbxCookieSlidingExpiration.Size = New System.Drawing.Size(320, 21)
        Me.cbxCookieSlidingExpiration.TabIndex = 13
        Me.Controls.Add(Me.cbxCookieSlidingExpiration)
        '
        'lblCookieTimeout
        '
        Me.lblCookieTimeout.Name = "lblCookieTimeout"
        Me.lblCookieTimeout.Location = New System.Drawing.Point(8, 354)
        Me.lblCookieTimeout.Size = New System.Drawing.Size(320, 20)
        Me.lblCookieTimeout.TabIndex = 14
        Me.lblCookieTimeout.Text = "Cookie Timeout"
        Me.Controls.Add(Me.lblCookieTimeout)
        '
        'lblCookieSlidingExpiration
        '
        Me.lblCookieSlidingExpiration.Name = "lblCookieSlidingExpiration"
        Me.lblCookieSlidingExpiration.Location = New System.Drawing.Point(8, 380)
        Me.lblCookieSlidingExpiration.Size = New System.Drawing.Size(320, 20)
        Me.lblCookieSlidingExpiration.TabIndex = 15
        Me.lblCookieSlidingExpiration.Text = "Cookie Sliding Expiration"
        Me.Controls.Add(Me.lblCookieSlidingExpiration)
        '
        'cbxCreatePersistentCookie
        '
        Me.cbxCreatePersistentCookie.Name = "cbxCreatePersistentCookie"
        Me.cbxCreatePersistentCookie.Location = New System.Drawing.Point(8, 406)
        Me.cbxCreatePersistentCookie.Size = New System.Drawing.Size(320, 21)
        Me.cbxCreatePersistentCookie.TabIndex = 16
        Me.Controls.Add(Me.cbxCreatePersistentCookie)
        '
        'tbxCookieTimeout
        '
        Me.tbxCookieTimeout.Name = "tbxCookieTimeout"
        Me.tbxCookieTimeout.Location = New System.Drawing.Point(8, 433)
        Me.tbxCookieTimeout.Size = New System.Drawing.Size(320, 20)
        Me.tbxCookieTimeout.TabIndex = 17
        Me.Controls.Add(Me.tbxCookieTimeout)
        '
        'lblCreatePersistentCookie
        '
        Me.lblCreatePersistentCookie.Name = "lblCreatePersistentCookie"
        Me.lblCreatePersistentCookie.Location = New System.Drawing.Point(8, 459)
        Me.lblCreatePersistentCookie.Size = New System.Drawing.Size(320, 20)
        Me.lblCreatePersistentCookie.TabIndex = 18
        Me.lblCreatePersistentCookie.Text = "Create Persistent Cookie"
        Me.Controls.Add(Me.lblCreatePersistentCookie)
        '
        'roleInfoTipCookieTimeout
        '
        Me.roleInfoTipCookieTimeout.Name = "roleInfoTipCookieTimeout"
        Me.roleInfoTipCookieTimeout.Location = New System.Drawing.Point(8, 485)
        Me.roleInfoTipCookieTimeout.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipCookieTimeout.TabIndex = 19
        Me.Controls.Add(Me.roleInfoTipCookieTimeout)
        '
        'lblCacheRolesInCookie
        '
        Me.lblCacheRolesInCookie.Name = "lblCacheRolesInCookie"
        Me.lblCacheRolesInCookie.Location = New System.Drawing.Point(8, 507)
        Me.lblCacheRolesInCookie.Size = New System.Drawing.Size(320, 20)
        Me.lblCacheRolesInCookie.TabIndex = 20
        Me.lblCacheRolesInCookie.Text = "Cache Roles In Cookie"
        Me.Controls.Add(Me.lblCacheRolesInCookie)
        '
        'cbxCacheRolesInCookie
        '
        Me.cbxCacheRolesInCookie.Name = "cbxCacheRolesInCookie"
        Me.cbxCacheRolesInCookie.Location = New System.Drawing.Point(8, 533)
        Me.cbxCacheRolesInCookie.Size = New System.Drawing.Size(320, 21)
        Me.cbxCacheRolesInCookie.TabIndex = 21
        Me.Controls.Add(Me.cbxCacheRolesInCookie)
        '
        'roleInfoTipCacheRolesInCookie
        '
        Me.roleInfoTipCacheRolesInCookie.Name = "roleInfoTipCacheRolesInCookie"
        Me.roleInfoTipCacheRolesInCookie.Location = New System.Drawing.Point(8, 560)
        Me.roleInfoTipCacheRolesInCookie.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipCacheRolesInCookie.TabIndex = 22
        Me.Controls.Add(Me.roleInfoTipCacheRolesInCookie)
        '
        'tbxDomain
        '
        Me.tbxDomain.Name = "tbxDomain"
        Me.tbxDomain.Location = New System.Drawing.Point(8, 582)
        Me.tbxDomain.Size = New System.Drawing.Size(320, 20)
        Me.tbxDomain.TabIndex = 23
        Me.Controls.Add(Me.tbxDomain)
        '
        'lblCookieName
        '
        Me.lblCookieName.Name = "lblCookieName"
        Me.lblCookieName.Location = New System.Drawing.Point(8, 608)
        Me.lblCookieName.Size = New System.Drawing.Size(320, 20)
        Me.lblCookieName.TabIndex = 24
        Me.lblCookieName.Text = "Cookie Name"
        Me.Controls.Add(Me.lblCookieName)
        '
        'lblDomain
        '
        Me.lblDomain.Name = "lblDomain"
        Me.lblDomain.Location = New System.Drawing.Point(8, 634)
        Me.lblDomain.Size = New System.Drawing.Size(320, 20)
        Me.lblDomain.TabIndex = 25
        Me.lblDomain.Text = "Domain"
        Me.Controls.Add(Me.lblDomain)
        '
        'tbxCookieName
        '
        Me.tbxCookieName.Name = "tbxCookieName"
        Me.tbxCookieName.Location = New System.Drawing.Point(8, 660)
        Me.tbxCookieName.Size = New System.Drawing.Size(320, 20)
        Me.tbxCookieName.TabIndex = 26
        Me.Controls.Add(Me.tbxCookieName)
        '
        'roleInfoTipCookieName
        '
        Me.roleInfoTipCookieName.Name = "roleInfoTipCookieName"
        Me.roleInfoTipCookieName.Location = New System.Drawing.Point(8, 686)
        Me.roleInfoTipCookieName.Size = New System.Drawing.Size(16, 16)
        Me.roleInfoTipCookieName.TabIndex = 27
        Me.Controls.Add(Me.roleInfoTipCookieName)
        '
        'lblCookiePath
        '
        Me.lblCookiePath.Name = "lblCookiePath"
        Me.lblCookiePath.Location = New System.Drawing.Point(8, 708)
        Me.lblCookiePath.Size = New System.Drawing.Size(320, 20)
        Me.lblCookiePath.TabIndex = 28
        Me.lblCookiePath.Text = "Cookie Path"
        Me.Controls.Add(Me.lblCookiePath)
        '
        'tbxCookiePath
        '
        Me.tbxCookiePath.Name = "tbxCookiePath"
        Me.tbxCookiePath.Location = New System.Drawing.Point(8, 734)
        Me.tbxCookiePath.Size = New System.Drawing.Size(320, 20)
        Me.tbxCookiePath.TabIndex = 29
        Me.Controls.Add(Me.tbxCookiePath)
        '
        'cbxCookieProtection
        '
        Me.cbxCookieProtection.Name = "cbxCookieProtection"
        Me.cbxCookieProtection.Location = New System.Drawing.Point(8, 760)
        Me.cbxCookieProtection.Size = New System.Drawing.Size(320, 21)
        Me.cbxCookieProtection.TabIndex = 30
        Me.Controls.Add(Me.cbxCookieProtection)
        '
        'lblCookieProtection
        '
        Me.lblCookieProtection.Name = "lblCookieProtection"
        Me.lblCookieProtection.Location = New System.Drawing.Point(8, 787)
        Me.lblCookieProtection.Size = New System.Drawing.Size(320, 20)
        Me.lblCookieProtection.TabIndex = 31
        Me.lblCookieProtection.Text = "Cookie Protection"
        Me.Controls.Add(Me.lblCookieProtection)
        '
        'CookieSettingsForm
        '
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 640)
        Me.Name = "CookieSettingsForm"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
