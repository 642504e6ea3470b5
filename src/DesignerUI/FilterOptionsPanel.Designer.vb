Namespace DesignerUI
Partial Friend Class FilterOptionsPanel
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

    Friend WithEvents _headerLabel As System.Windows.Forms.Label
    Friend WithEvents _secondInfoTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents _sortableAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _titleLabel As System.Windows.Forms.Label
    Friend WithEvents _fieldRowsPanel As System.Windows.Forms.Panel
    Friend WithEvents _contentPanel As System.Windows.Forms.Panel
    Friend WithEvents _secondLabel As System.Windows.Forms.Label
    Friend WithEvents _aboveColumnTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents _aboveTableTip As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents _outerScrollPanel As System.Windows.Forms.Panel
    Friend WithEvents _filterableAllColumnCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents _aboveTableLabel As System.Windows.Forms.Label
    Friend WithEvents _aboveColumnLabel As System.Windows.Forms.Label
    Friend WithEvents _filterableAllTableCheckBox As System.Windows.Forms.CheckBox

    Friend WithEvents _enableStepsPanel As Panel
    Friend WithEvents _enableStepCheckBox As CheckBox
    Friend WithEvents _firstInfoTip As InfoIconControl


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me._headerLabel = New System.Windows.Forms.Label()
        Me._secondInfoTip = New GalvaVik.DesignerUI.InfoIconControl()
        Me._sortableAllCheckBox = New System.Windows.Forms.CheckBox()
        Me._titleLabel = New System.Windows.Forms.Label()
        Me._fieldRowsPanel = New System.Windows.Forms.Panel()
        Me._contentPanel = New System.Windows.Forms.Panel()
        Me._secondLabel = New System.Windows.Forms.Label()
        Me._aboveColumnTip = New GalvaVik.DesignerUI.InfoIconControl()
        Me._aboveTableTip = New GalvaVik.DesignerUI.InfoIconControl()
        Me._outerScrollPanel = New System.Windows.Forms.Panel()
        Me._filterableAllColumnCheckBox = New System.Windows.Forms.CheckBox()
        Me._aboveTableLabel = New System.Windows.Forms.Label()
        Me._aboveColumnLabel = New System.Windows.Forms.Label()
        Me._filterableAllTableCheckBox = New System.Windows.Forms.CheckBox()
        Me._enableStepsPanel = New Panel()
        Me._enableStepCheckBox = New CheckBox()
        Me._firstInfoTip = New InfoIconControl()
        Me.SuspendLayout()
        '
        '_headerLabel
        '
        Me._headerLabel.Name = "_headerLabel"
        Me._headerLabel.Location = New System.Drawing.Point(8, 112)
        Me._headerLabel.Size = New System.Drawing.Size(320, 20)
        Me._headerLabel.TabIndex = 4
        Me._headerLabel.Text = "Header"
        Me.Controls.Add(Me._headerLabel)
        '
        '_secondInfoTip
        '
        Me._secondInfoTip.Name = "_secondInfoTip"
        Me._secondInfoTip.Location = New System.Drawing.Point(8, 138)
        Me._secondInfoTip.Size = New System.Drawing.Size(16, 16)
        Me._secondInfoTip.TabIndex = 5
        Me.Controls.Add(Me._secondInfoTip)
        '
        '_sortableAllCheckBox
        '
        Me._sortableAllCheckBox.Name = "_sortableAllCheckBox"
        Me._sortableAllCheckBox.Location = New System.Drawing.Point(8, 160)
        Me._sortableAllCheckBox.Size = New System.Drawing.Size(320, 20)
        Me._sortableAllCheckBox.TabIndex = 6
        Me._sortableAllCheckBox.Text = "Sortable All"
        Me.Controls.Add(Me._sortableAllCheckBox)
        '
        '_titleLabel
        '
        Me._titleLabel.Name = "_titleLabel"
        Me._titleLabel.Location = New System.Drawing.Point(8, 186)
        Me._titleLabel.Size = New System.Drawing.Size(320, 20)
        Me._titleLabel.TabIndex = 7
        Me._titleLabel.Text = "Title"
        Me.Controls.Add(Me._titleLabel)
        '
        '_fieldRowsPanel
        '
        Me._fieldRowsPanel.Name = "_fieldRowsPanel"
        Me._fieldRowsPanel.Location = New System.Drawing.Point(8, 212)
        Me._fieldRowsPanel.Size = New System.Drawing.Size(320, 96)
        Me._fieldRowsPanel.TabIndex = 8
        Me.Controls.Add(Me._fieldRowsPanel)
        '
        '_contentPanel
        '
        Me._contentPanel.Name = "_contentPanel"
        Me._contentPanel.Location = New System.Drawing.Point(8, 314)
        Me._contentPanel.Size = New System.Drawing.Size(320, 96)
        Me._contentPanel.TabIndex = 9
        Me.Controls.Add(Me._contentPanel)
        '
        '_secondLabel
        '
        Me._secondLabel.Name = "_secondLabel"
        Me._secondLabel.Location = New System.Drawing.Point(8, 416)
        Me._secondLabel.Size = New System.Drawing.Size(320, 20)
        Me._secondLabel.TabIndex = 10
        Me._secondLabel.Text = "Second"
        Me.Controls.Add(Me._secondLabel)
        '
        '_aboveColumnTip
        '
        Me._aboveColumnTip.Name = "_aboveColumnTip"
        Me._aboveColumnTip.Location = New System.Drawing.Point(8, 442)
        Me._aboveColumnTip.Size = New System.Drawing.Size(16, 16)
        Me._aboveColumnTip.TabIndex = 11
        Me.Controls.Add(Me._aboveColumnTip)
        '
        '_aboveTableTip
        '
        Me._aboveTableTip.Name = "_aboveTableTip"
        Me._aboveTableTip.Location = New System.Drawing.Point(8, 464)
        Me._aboveTableTip.Size = New System.Drawing.Size(16, 16)
        Me._aboveTableTip.TabIndex = 12
        Me.Controls.Add(Me._aboveTableTip)
        '
        '_outerScrollPanel
        '
        Me._outerScrollPanel.Name = "_outerScrollPanel"
        Me._outerScrollPanel.Location = New System.Drawing.Point(8, 486)
        Me._outerScrollPanel.Size = New System.Drawing.Size(320, 96)
        Me._outerScrollPanel.TabIndex = 13
        Me.Controls.Add(Me._outerScrollPanel)
        '
        '_filterableAllColumnCheckBox
        '
        Me._filterableAllColumnCheckBox.Name = "_filterableAllColumnCheckBox"
        Me._filterableAllColumnCheckBox.Location = New System.Drawing.Point(8, 588)
        Me._filterableAllColumnCheckBox.Size = New System.Drawing.Size(320, 20)
        Me._filterableAllColumnCheckBox.TabIndex = 14
        Me._filterableAllColumnCheckBox.Text = "Filterable All Column"
        Me.Controls.Add(Me._filterableAllColumnCheckBox)
        '
        '_aboveTableLabel
        '
        Me._aboveTableLabel.Name = "_aboveTableLabel"
        Me._aboveTableLabel.Location = New System.Drawing.Point(8, 614)
        Me._aboveTableLabel.Size = New System.Drawing.Size(320, 20)
        Me._aboveTableLabel.TabIndex = 15
        Me._aboveTableLabel.Text = "Above Table"
        Me.Controls.Add(Me._aboveTableLabel)
        '
        '_aboveColumnLabel
        '
        Me._aboveColumnLabel.Name = "_aboveColumnLabel"
        Me._aboveColumnLabel.Location = New System.Drawing.Point(8, 640)
        Me._aboveColumnLabel.Size = New System.Drawing.Size(320, 20)
        Me._aboveColumnLabel.TabIndex = 16
        Me._aboveColumnLabel.Text = "Above Column"
        Me.Controls.Add(Me._aboveColumnLabel)
        '
        '_filterableAllTableCheckBox
        '
        Me._filterableAllTableCheckBox.Name = "_filterableAllTableCheckBox"
        Me._filterableAllTableCheckBox.Location = New System.Drawing.Point(8, 666)
        Me._filterableAllTableCheckBox.Size = New System.Drawing.Size(320, 20)
        Me._filterableAllTableCheckBox.TabIndex = 17
        Me._filterableAllTableCheckBox.Text = "Filterable All Table"
        Me.Controls.Add(Me._filterableAllTableCheckBox)
        '
        '_enableStepsPanel
        '
        Me._enableStepsPanel.Name = "_enableStepsPanel"
        Me._enableStepsPanel.Location = New System.Drawing.Point(8, 692)
        Me._enableStepsPanel.Size = New System.Drawing.Size(320, 96)
        Me._enableStepsPanel.TabIndex = 18
        Me.Controls.Add(Me._enableStepsPanel)
        '
        '_enableStepCheckBox
        '
        Me._enableStepCheckBox.Name = "_enableStepCheckBox"
        Me._enableStepCheckBox.Location = New System.Drawing.Point(8, 794)
        Me._enableStepCheckBox.Size = New System.Drawing.Size(320, 20)
        Me._enableStepCheckBox.TabIndex = 19
        Me._enableStepCheckBox.Text = "Enable Step"
        Me.Controls.Add(Me._enableStepCheckBox)
        '
        '_firstInfoTip
        '
        Me._firstInfoTip.Name = "_firstInfoTip"
        Me._firstInfoTip.Location = New System.Drawing.Point(8, 820)
        Me._firstInfoTip.Size = New System.Drawing.Size(16, 16)
        Me._firstInfoTip.TabIndex = 20
        Me.Controls.Add(Me._firstInfoTip)
        '
        'FilterOptionsPanel
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "FilterOptionsPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
