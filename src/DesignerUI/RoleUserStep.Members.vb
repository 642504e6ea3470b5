Namespace DesignerUI
    Partial Friend Class RoleUserStep

        Friend WithEvents UserNameLabelField As System.Windows.Forms.Label
        Friend WithEvents PasswordLabelField As System.Windows.Forms.Label
        ''' <summary>
        ''' Being WithEvents, assigning another control to this field moves any Handles-clause
        ''' handlers of the class onto it. PopulateFieldList and FindLikelyUserNameField can fill
        ''' and preselect a combo like this one.
        ''' </summary>
        Friend WithEvents UserNameComboField As System.Windows.Forms.ComboBox
        ''' <summary>
        ''' FindLikelyPasswordField selects the first item whose name holds Password, then Pwd, then
        ''' Pass.
        ''' </summary>
        Friend WithEvents PasswordComboField As System.Windows.Forms.ComboBox
        Friend WithEvents UserNameInfoTipField As InfoIconControl
        Friend WithEvents PasswordInfoTipField As InfoIconControl
        Friend WithEvents UserIdInfoTipField As InfoIconControl
        Friend WithEvents WarningLabelField As System.Windows.Forms.Label

    End Class
End Namespace
