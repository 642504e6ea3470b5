Namespace DesignerUI
Partial Friend Class DatabaseServerDialog
    Inherits PanelWizardStep

    'Component overrides dispose to clean up the component list. 
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer 
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _serverSelector As DatabaseServerSelection

    Friend WithEvents _userDescriptionTip As InfoIconControl


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me._userDescriptionTip = New InfoIconControl()
        Me.SuspendLayout()
        '
        '_userDescriptionTip
        '
        Me._userDescriptionTip.Name = "_userDescriptionTip"
        Me._userDescriptionTip.Location = New System.Drawing.Point(8, 8)
        Me._userDescriptionTip.Size = New System.Drawing.Size(16, 16)
        Me._userDescriptionTip.TabIndex = 0
        Me.Controls.Add(Me._userDescriptionTip)
        '
        'DatabaseServerDialog
        '
        Me._serverSelector = New DatabaseServerSelection()
        Me._serverSelector.Name = "_serverSelector"
        Me._serverSelector.Location = New System.Drawing.Point(8, 30)
        Me._serverSelector.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me._serverSelector)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 120)
        Me.Name = "DatabaseServerDialog"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
