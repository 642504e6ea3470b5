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
End Class
End Namespace
