Namespace DesignerUI
    Partial Friend Class CredentialsStep

        ''' <summary>
        ''' WithEvents lets handlers in this class attach to these controls' events through Handles
        ''' clauses.
        ''' </summary>
        Friend WithEvents usrInfoTipRoleID As InfoIconControl
        Friend WithEvents RoleIdComboField As System.Windows.Forms.ComboBox
        Friend WithEvents RoleIdLabelField As System.Windows.Forms.Label
        Friend WithEvents UserInfoTipField As InfoIconControl

    End Class
End Namespace
