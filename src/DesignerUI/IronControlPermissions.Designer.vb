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


        'Required by the Windows Form Designer: creates the controls the class uses.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.OpenAccessRadioButton = New System.Windows.Forms.RadioButton()
            Me.UnrestrictedAccessRadioButton = New System.Windows.Forms.RadioButton()
            Me.SpecificGroupsRadioButton = New System.Windows.Forms.RadioButton()
            Me.UserAppAccessRadioButton = New System.Windows.Forms.RadioButton()
            Me.DenyAllAccessRadioButton = New System.Windows.Forms.RadioButton()
            Me.ProprietorySecurityGroupBox = New GalvaVik.CSharpUtilities.CustomControls.TreeViewMultiSelectVer2()
            Me.SuspendLayout()
            '
            'OpenAccessRadioButton
            '
            Me.OpenAccessRadioButton.Name = "OpenAccessRadioButton"
            Me.OpenAccessRadioButton.Location = New System.Drawing.Point(8, 8)
            Me.OpenAccessRadioButton.Size = New System.Drawing.Size(320, 20)
            Me.OpenAccessRadioButton.TabIndex = 0
            Me.OpenAccessRadioButton.Text = "Open Access Radio"
            Me.Controls.Add(Me.OpenAccessRadioButton)
            '
            'UnrestrictedAccessRadioButton
            '
            Me.UnrestrictedAccessRadioButton.Name = "UnrestrictedAccessRadioButton"
            Me.UnrestrictedAccessRadioButton.Location = New System.Drawing.Point(8, 34)
            Me.UnrestrictedAccessRadioButton.Size = New System.Drawing.Size(320, 20)
            Me.UnrestrictedAccessRadioButton.TabIndex = 1
            Me.UnrestrictedAccessRadioButton.Text = "Unrestricted Access Radio"
            Me.Controls.Add(Me.UnrestrictedAccessRadioButton)
            '
            'SpecificGroupsRadioButton
            '
            Me.SpecificGroupsRadioButton.Name = "SpecificGroupsRadioButton"
            Me.SpecificGroupsRadioButton.Location = New System.Drawing.Point(8, 60)
            Me.SpecificGroupsRadioButton.Size = New System.Drawing.Size(320, 20)
            Me.SpecificGroupsRadioButton.TabIndex = 2
            Me.SpecificGroupsRadioButton.Text = "Specific Groups Radio"
            Me.Controls.Add(Me.SpecificGroupsRadioButton)
            '
            'UserAppAccessRadioButton
            '
            Me.UserAppAccessRadioButton.Name = "UserAppAccessRadioButton"
            Me.UserAppAccessRadioButton.Location = New System.Drawing.Point(8, 86)
            Me.UserAppAccessRadioButton.Size = New System.Drawing.Size(320, 20)
            Me.UserAppAccessRadioButton.TabIndex = 3
            Me.UserAppAccessRadioButton.Text = "User App Access Radio"
            Me.Controls.Add(Me.UserAppAccessRadioButton)
            '
            'DenyAllAccessRadioButton
            '
            Me.DenyAllAccessRadioButton.Name = "DenyAllAccessRadioButton"
            Me.DenyAllAccessRadioButton.Location = New System.Drawing.Point(8, 112)
            Me.DenyAllAccessRadioButton.Size = New System.Drawing.Size(320, 20)
            Me.DenyAllAccessRadioButton.TabIndex = 4
            Me.DenyAllAccessRadioButton.Text = "Deny All Access Radio"
            Me.Controls.Add(Me.DenyAllAccessRadioButton)
            '
            'ProprietorySecurityGroupBox
            '
            Me.ProprietorySecurityGroupBox.Name = "ProprietorySecurityGroupBox"
            Me.ProprietorySecurityGroupBox.Location = New System.Drawing.Point(8, 138)
            Me.ProprietorySecurityGroupBox.Size = New System.Drawing.Size(320, 96)
            Me.ProprietorySecurityGroupBox.TabIndex = 5
            Me.Controls.Add(Me.ProprietorySecurityGroupBox)
            '
            'IronControlPermissions
            '
            Me.AutoScroll = True
            Me.Size = New System.Drawing.Size(480, 248)
            Me.Name = "IronControlPermissions"
            Me.ResumeLayout(False)
        End Sub
    End Class

End Namespace
