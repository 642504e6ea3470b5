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


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.StepImages = New System.Windows.Forms.ImageList(Me.Components)
        Me.DefaultProviderTip = New InfoIconControl()
        Me.AddProviderButton = New System.Windows.Forms.Button()
        Me.EditProviderButton2 = New System.Windows.Forms.Button()
        Me.DeleteProviderButton = New System.Windows.Forms.Button()
        Me.DefaultProviderButton = New System.Windows.Forms.Button()
        Me.PerformanceTuningTip = New InfoIconControl()
        Me.PerformanceTuningButton = New System.Windows.Forms.Button()
        Me.ConnectionStringsHeader = New System.Windows.Forms.Label()
        Me.ConnectionStringsList = New System.Windows.Forms.ListBox()
        Me.RolesConnectionStringsTip = New InfoIconControl()
        Me.AddRoleButton = New System.Windows.Forms.Button()
        Me.EditRoleButton = New System.Windows.Forms.Button()
        Me.DeleteRoleButton = New System.Windows.Forms.Button()
        Me.RolesHeader = New System.Windows.Forms.Label()
        Me.RolesList = New System.Windows.Forms.ListBox()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.Components)
        Me.SuspendLayout()
        '
        'DefaultProviderTip
        '
        Me.DefaultProviderTip.Name = "DefaultProviderTip"
        Me.DefaultProviderTip.Location = New System.Drawing.Point(8, 8)
        Me.DefaultProviderTip.Size = New System.Drawing.Size(16, 16)
        Me.DefaultProviderTip.TabIndex = 0
        Me.Controls.Add(Me.DefaultProviderTip)
        '
        'AddProviderButton
        '
        Me.AddProviderButton.Name = "AddProviderButton"
        Me.AddProviderButton.Location = New System.Drawing.Point(8, 30)
        Me.AddProviderButton.Size = New System.Drawing.Size(90, 24)
        Me.AddProviderButton.TabIndex = 1
        Me.AddProviderButton.Text = "Add Provider"
        Me.Controls.Add(Me.AddProviderButton)
        '
        'EditProviderButton2
        '
        Me.EditProviderButton2.Name = "EditProviderButton2"
        Me.EditProviderButton2.Location = New System.Drawing.Point(8, 60)
        Me.EditProviderButton2.Size = New System.Drawing.Size(90, 24)
        Me.EditProviderButton2.TabIndex = 2
        Me.EditProviderButton2.Text = "Edit Provider Button2"
        Me.Controls.Add(Me.EditProviderButton2)
        '
        'DeleteProviderButton
        '
        Me.DeleteProviderButton.Name = "DeleteProviderButton"
        Me.DeleteProviderButton.Location = New System.Drawing.Point(8, 90)
        Me.DeleteProviderButton.Size = New System.Drawing.Size(90, 24)
        Me.DeleteProviderButton.TabIndex = 3
        Me.DeleteProviderButton.Text = "Delete Provider"
        Me.Controls.Add(Me.DeleteProviderButton)
        '
        'DefaultProviderButton
        '
        Me.DefaultProviderButton.Name = "DefaultProviderButton"
        Me.DefaultProviderButton.Location = New System.Drawing.Point(8, 120)
        Me.DefaultProviderButton.Size = New System.Drawing.Size(90, 24)
        Me.DefaultProviderButton.TabIndex = 4
        Me.DefaultProviderButton.Text = "Default Provider"
        Me.Controls.Add(Me.DefaultProviderButton)
        '
        'PerformanceTuningTip
        '
        Me.PerformanceTuningTip.Name = "PerformanceTuningTip"
        Me.PerformanceTuningTip.Location = New System.Drawing.Point(8, 150)
        Me.PerformanceTuningTip.Size = New System.Drawing.Size(16, 16)
        Me.PerformanceTuningTip.TabIndex = 5
        Me.Controls.Add(Me.PerformanceTuningTip)
        '
        'PerformanceTuningButton
        '
        Me.PerformanceTuningButton.Name = "PerformanceTuningButton"
        Me.PerformanceTuningButton.Location = New System.Drawing.Point(8, 172)
        Me.PerformanceTuningButton.Size = New System.Drawing.Size(90, 24)
        Me.PerformanceTuningButton.TabIndex = 6
        Me.PerformanceTuningButton.Text = "Performance Tuning"
        Me.Controls.Add(Me.PerformanceTuningButton)
        '
        'ConnectionStringsHeader
        '
        Me.ConnectionStringsHeader.Name = "ConnectionStringsHeader"
        Me.ConnectionStringsHeader.Location = New System.Drawing.Point(8, 202)
        Me.ConnectionStringsHeader.Size = New System.Drawing.Size(320, 20)
        Me.ConnectionStringsHeader.TabIndex = 7
        Me.ConnectionStringsHeader.Text = "Connection Strings Header"
        Me.Controls.Add(Me.ConnectionStringsHeader)
        '
        'ConnectionStringsList
        '
        Me.ConnectionStringsList.Name = "ConnectionStringsList"
        Me.ConnectionStringsList.Location = New System.Drawing.Point(8, 228)
        Me.ConnectionStringsList.Size = New System.Drawing.Size(320, 96)
        Me.ConnectionStringsList.TabIndex = 8
        Me.Controls.Add(Me.ConnectionStringsList)
        '
        'RolesConnectionStringsTip
        '
        Me.RolesConnectionStringsTip.Name = "RolesConnectionStringsTip"
        Me.RolesConnectionStringsTip.Location = New System.Drawing.Point(8, 330)
        Me.RolesConnectionStringsTip.Size = New System.Drawing.Size(16, 16)
        Me.RolesConnectionStringsTip.TabIndex = 9
        Me.Controls.Add(Me.RolesConnectionStringsTip)
        '
        'AddRoleButton
        '
        Me.AddRoleButton.Name = "AddRoleButton"
        Me.AddRoleButton.Location = New System.Drawing.Point(8, 352)
        Me.AddRoleButton.Size = New System.Drawing.Size(90, 24)
        Me.AddRoleButton.TabIndex = 10
        Me.AddRoleButton.Text = "Add Role"
        Me.Controls.Add(Me.AddRoleButton)
        '
        'EditRoleButton
        '
        Me.EditRoleButton.Name = "EditRoleButton"
        Me.EditRoleButton.Location = New System.Drawing.Point(8, 382)
        Me.EditRoleButton.Size = New System.Drawing.Size(90, 24)
        Me.EditRoleButton.TabIndex = 11
        Me.EditRoleButton.Text = "Edit Role"
        Me.Controls.Add(Me.EditRoleButton)
        '
        'DeleteRoleButton
        '
        Me.DeleteRoleButton.Name = "DeleteRoleButton"
        Me.DeleteRoleButton.Location = New System.Drawing.Point(8, 412)
        Me.DeleteRoleButton.Size = New System.Drawing.Size(90, 24)
        Me.DeleteRoleButton.TabIndex = 12
        Me.DeleteRoleButton.Text = "Delete Role"
        Me.Controls.Add(Me.DeleteRoleButton)
        '
        'RolesHeader
        '
        Me.RolesHeader.Name = "RolesHeader"
        Me.RolesHeader.Location = New System.Drawing.Point(8, 442)
        Me.RolesHeader.Size = New System.Drawing.Size(320, 20)
        Me.RolesHeader.TabIndex = 13
        Me.RolesHeader.Text = "Roles Header"
        Me.Controls.Add(Me.RolesHeader)
        '
        'RolesList
        '
        Me.RolesList.Name = "RolesList"
        Me.RolesList.Location = New System.Drawing.Point(8, 468)
        Me.RolesList.Size = New System.Drawing.Size(320, 96)
        Me.RolesList.TabIndex = 14
        Me.Controls.Add(Me.RolesList)
        '
        'RoleManagerStep
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 578)
        Me.Name = "RoleManagerStep"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
