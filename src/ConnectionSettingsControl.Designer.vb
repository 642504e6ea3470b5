Partial Friend Class ConnectionSettingsControl
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents InfoTipDatabase As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents cmbDatabase As GalvaVik.Designer.DropDownTooltipComboBox
    Friend WithEvents lblDatabase As System.Windows.Forms.Label
    Friend WithEvents InfoTipTable As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents cmbTable As GalvaVik.Designer.DropDownTooltipComboBox
    Friend WithEvents lblTable As System.Windows.Forms.Label
    Friend WithEvents btnMore As System.Windows.Forms.Button
    Friend WithEvents InfoTipServer As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents cmbServers As GalvaVik.Designer.DropDownTooltipComboBox
    Friend WithEvents lblServers As System.Windows.Forms.Label


    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.InfoTipDatabase = New GalvaVik.DesignerUI.InfoIconControl()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.InfoTipTable = New GalvaVik.DesignerUI.InfoIconControl()
        Me.lblTable = New System.Windows.Forms.Label()
        Me.btnMore = New System.Windows.Forms.Button()
        Me.InfoTipServer = New GalvaVik.DesignerUI.InfoIconControl()
        Me.lblServers = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'InfoTipDatabase
        '
        Me.InfoTipDatabase.Name = "InfoTipDatabase"
        Me.InfoTipDatabase.Location = New System.Drawing.Point(4, 32)
        Me.InfoTipDatabase.Size = New System.Drawing.Size(16, 16)
        Me.InfoTipDatabase.TabIndex = 0
        Me.Controls.Add(Me.InfoTipDatabase)
        '
        'lblDatabase
        '
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Location = New System.Drawing.Point(24, 31)
        Me.lblDatabase.Size = New System.Drawing.Size(76, 20)
        Me.lblDatabase.TabIndex = 1
        Me.lblDatabase.Text = "Database"
        Me.Controls.Add(Me.lblDatabase)
        '
        'InfoTipTable
        '
        Me.InfoTipTable.Name = "InfoTipTable"
        Me.InfoTipTable.Location = New System.Drawing.Point(4, 59)
        Me.InfoTipTable.Size = New System.Drawing.Size(16, 16)
        Me.InfoTipTable.TabIndex = 2
        Me.Controls.Add(Me.InfoTipTable)
        '
        'lblTable
        '
        Me.lblTable.Name = "lblTable"
        Me.lblTable.Location = New System.Drawing.Point(24, 58)
        Me.lblTable.Size = New System.Drawing.Size(76, 20)
        Me.lblTable.TabIndex = 3
        Me.lblTable.Text = "Table"
        Me.Controls.Add(Me.lblTable)
        '
        'btnMore
        '
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Location = New System.Drawing.Point(326, 55)
        Me.btnMore.Size = New System.Drawing.Size(60, 23)
        Me.btnMore.TabIndex = 4
        Me.btnMore.Text = "More"
        Me.Controls.Add(Me.btnMore)
        '
        'InfoTipServer
        '
        Me.InfoTipServer.Name = "InfoTipServer"
        Me.InfoTipServer.Location = New System.Drawing.Point(4, 5)
        Me.InfoTipServer.Size = New System.Drawing.Size(16, 16)
        Me.InfoTipServer.TabIndex = 5
        Me.Controls.Add(Me.InfoTipServer)
        '
        'lblServers
        '
        Me.lblServers.Name = "lblServers"
        Me.lblServers.Location = New System.Drawing.Point(24, 4)
        Me.lblServers.Size = New System.Drawing.Size(76, 20)
        Me.lblServers.TabIndex = 6
        Me.lblServers.Text = "Server"
        Me.Controls.Add(Me.lblServers)
        '
        'ConnectionSettingsControl
        '
        Me.cmbDatabase = New GalvaVik.Designer.DropDownTooltipComboBox()
        Me.cmbDatabase.Name = "cmbDatabase"
        Me.cmbDatabase.Location = New System.Drawing.Point(100, 29)
        Me.cmbDatabase.Size = New System.Drawing.Size(220, 21)
        Me.Controls.Add(Me.cmbDatabase)
        Me.cmbTable = New GalvaVik.Designer.DropDownTooltipComboBox()
        Me.cmbTable.Name = "cmbTable"
        Me.cmbTable.Location = New System.Drawing.Point(100, 56)
        Me.cmbTable.Size = New System.Drawing.Size(220, 21)
        Me.Controls.Add(Me.cmbTable)
        Me.cmbServers = New GalvaVik.Designer.DropDownTooltipComboBox()
        Me.cmbServers.Name = "cmbServers"
        Me.cmbServers.Location = New System.Drawing.Point(100, 2)
        Me.cmbServers.Size = New System.Drawing.Size(220, 21)
        Me.Controls.Add(Me.cmbServers)
        Me.AutoScroll = False
        Me.Size = New System.Drawing.Size(400, 84)
        Me.Name = "ConnectionSettingsControl"
        Me.ResumeLayout(False)
    End Sub
End Class
