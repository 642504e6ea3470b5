Namespace DesignerUI

    Partial Class IronControlPermissions
        Inherits IronSecurityPermissionsBase

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents OpenAccessRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents UnrestrictedAccessRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents SpecificGroupsRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents UserAppAccessRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents DenyAllAccessRadioButton As System.Windows.Forms.RadioButton
        Friend WithEvents ProprietorySecurityGroupBox As GalvaVik.CSharpUtilities.CustomControls.TreeViewMultiSelectVer2

    End Class

End Namespace
