Option Strict On
Option Explicit On

#Region " Imports "

Imports System.ComponentModel

#End Region

Namespace DesignerUI
Partial Friend Class PropertiesPanel
    Inherits RefreshableControlBase

    Friend _components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (Me._components Is Nothing)) Then
                Me._components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents infoHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents nameColumnLabel As System.Windows.Forms.Label
    Friend WithEvents valueColumnLabel As System.Windows.Forms.Label
    Friend WithEvents typeColumnLabel As System.Windows.Forms.Label
    Friend WithEvents propertiesPanel As System.Windows.Forms.Panel
    Friend WithEvents inactivePanel As System.Windows.Forms.Panel
    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents infoTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents NoPropertiesLabel As System.Windows.Forms.Label
    Friend WithEvents UnbindableLabel As System.Windows.Forms.Label
    Friend WithEvents helpLink As System.Windows.Forms.LinkLabel



    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.infoHeaderLabel = New System.Windows.Forms.Label()
        Me.nameColumnLabel = New System.Windows.Forms.Label()
        Me.valueColumnLabel = New System.Windows.Forms.Label()
        Me.typeColumnLabel = New System.Windows.Forms.Label()
        Me.propertiesPanel = New System.Windows.Forms.Panel()
        Me.inactivePanel = New System.Windows.Forms.Panel()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.infoTip = New GalvaVik.DesignerUI.InfoIconControl()
        Me.NoPropertiesLabel = New System.Windows.Forms.Label()
        Me.UnbindableLabel = New System.Windows.Forms.Label()
        Me.helpLink = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        '
        'infoHeaderLabel
        '
        Me.infoHeaderLabel.Name = "infoHeaderLabel"
        Me.infoHeaderLabel.Location = New System.Drawing.Point(8, 8)
        Me.infoHeaderLabel.Size = New System.Drawing.Size(320, 20)
        Me.infoHeaderLabel.TabIndex = 0
        Me.infoHeaderLabel.Text = "Info Header"
        Me.Controls.Add(Me.infoHeaderLabel)
        '
        'nameColumnLabel
        '
        Me.nameColumnLabel.Name = "nameColumnLabel"
        Me.nameColumnLabel.Location = New System.Drawing.Point(8, 34)
        Me.nameColumnLabel.Size = New System.Drawing.Size(320, 20)
        Me.nameColumnLabel.TabIndex = 1
        Me.nameColumnLabel.Text = "Name Column"
        Me.Controls.Add(Me.nameColumnLabel)
        '
        'valueColumnLabel
        '
        Me.valueColumnLabel.Name = "valueColumnLabel"
        Me.valueColumnLabel.Location = New System.Drawing.Point(8, 60)
        Me.valueColumnLabel.Size = New System.Drawing.Size(320, 20)
        Me.valueColumnLabel.TabIndex = 2
        Me.valueColumnLabel.Text = "Value Column"
        Me.Controls.Add(Me.valueColumnLabel)
        '
        'typeColumnLabel
        '
        Me.typeColumnLabel.Name = "typeColumnLabel"
        Me.typeColumnLabel.Location = New System.Drawing.Point(8, 86)
        Me.typeColumnLabel.Size = New System.Drawing.Size(320, 20)
        Me.typeColumnLabel.TabIndex = 3
        Me.typeColumnLabel.Text = "Type Column"
        Me.Controls.Add(Me.typeColumnLabel)
        '
        'propertiesPanel
        '
        Me.propertiesPanel.Name = "propertiesPanel"
        Me.propertiesPanel.Location = New System.Drawing.Point(8, 112)
        Me.propertiesPanel.Size = New System.Drawing.Size(320, 96)
        Me.propertiesPanel.TabIndex = 4
        Me.Controls.Add(Me.propertiesPanel)
        '
        'inactivePanel
        '
        Me.inactivePanel.Name = "inactivePanel"
        Me.inactivePanel.Location = New System.Drawing.Point(8, 214)
        Me.inactivePanel.Size = New System.Drawing.Size(320, 96)
        Me.inactivePanel.TabIndex = 5
        Me.Controls.Add(Me.inactivePanel)
        '
        'headerPanel
        '
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Location = New System.Drawing.Point(8, 316)
        Me.headerPanel.Size = New System.Drawing.Size(320, 96)
        Me.headerPanel.TabIndex = 6
        Me.Controls.Add(Me.headerPanel)
        '
        'infoTip
        '
        Me.infoTip.Name = "infoTip"
        Me.infoTip.Location = New System.Drawing.Point(8, 418)
        Me.infoTip.Size = New System.Drawing.Size(16, 16)
        Me.infoTip.TabIndex = 7
        Me.Controls.Add(Me.infoTip)
        '
        'NoPropertiesLabel
        '
        Me.NoPropertiesLabel.Name = "NoPropertiesLabel"
        Me.NoPropertiesLabel.Location = New System.Drawing.Point(8, 440)
        Me.NoPropertiesLabel.Size = New System.Drawing.Size(320, 20)
        Me.NoPropertiesLabel.TabIndex = 8
        Me.NoPropertiesLabel.Text = "No Properties"
        Me.Controls.Add(Me.NoPropertiesLabel)
        '
        'UnbindableLabel
        '
        Me.UnbindableLabel.Name = "UnbindableLabel"
        Me.UnbindableLabel.Location = New System.Drawing.Point(8, 466)
        Me.UnbindableLabel.Size = New System.Drawing.Size(320, 20)
        Me.UnbindableLabel.TabIndex = 9
        Me.UnbindableLabel.Text = "Unbindable"
        Me.Controls.Add(Me.UnbindableLabel)
        '
        'helpLink
        '
        Me.helpLink.Name = "helpLink"
        Me.helpLink.Location = New System.Drawing.Point(8, 492)
        Me.helpLink.Size = New System.Drawing.Size(320, 20)
        Me.helpLink.TabIndex = 10
        Me.helpLink.Text = "Help"
        Me.Controls.Add(Me.helpLink)
        '
        'PropertiesPanel
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 526)
        Me.Name = "PropertiesPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
