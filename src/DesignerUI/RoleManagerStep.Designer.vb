Namespace DesignerUI
Partial Class RoleManagerStep
#Region " Windows Form Designer generated code "

    Friend WithEvents StepImages As System.Windows.Forms.ImageList
    Friend WithEvents DefaultProviderTip As InfoIconControl

    Friend WithEvents AddProviderButton As System.Windows.Forms.Button
    Friend WithEvents EditProviderButton2 As System.Windows.Forms.Button
    Friend WithEvents DeleteProviderButton As System.Windows.Forms.Button
    Friend WithEvents DefaultProviderButton As System.Windows.Forms.Button
    Friend WithEvents PerformanceTuningTip As InfoIconControl
    Friend WithEvents PerformanceTuningButton As System.Windows.Forms.Button
    Friend WithEvents ConnectionStringsHeader As System.Windows.Forms.Label
    Friend WithEvents ConnectionStringsList As System.Windows.Forms.ListBox
    Friend WithEvents RolesConnectionStringsTip As InfoIconControl
    Friend WithEvents AddRoleButton As System.Windows.Forms.Button
    Friend WithEvents EditRoleButton As System.Windows.Forms.Button
    Friend WithEvents DeleteRoleButton As System.Windows.Forms.Button
    Friend WithEvents RolesHeader As System.Windows.Forms.Label
    Friend WithEvents RolesList As System.Windows.Forms.ListBox
    Friend Components As System.ComponentModel.IContainer
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
#End Region

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.Components Is Nothing) Then
                Me.Components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
