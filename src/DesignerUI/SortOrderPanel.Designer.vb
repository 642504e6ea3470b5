Namespace DesignerUI
Partial Friend Class SortOrderPanel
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

    Friend WithEvents _primarySortCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _sortByAscendingButton As System.Windows.Forms.RadioButton
    Friend WithEvents _secondarySortCombo As System.Windows.Forms.ComboBox
    Friend WithEvents _secondarySortLabel As System.Windows.Forms.Label
    Friend WithEvents _warningLabel As System.Windows.Forms.Label
    Friend WithEvents _defaultSortLabel As System.Windows.Forms.Label
    Friend WithEvents _alwaysSortPanel As System.Windows.Forms.Panel
    Friend WithEvents _alwaysSortByDescendingButton As System.Windows.Forms.RadioButton
    Friend WithEvents _sortByDescendingButton As System.Windows.Forms.RadioButton
    Friend WithEvents _sortPanel As System.Windows.Forms.Panel
    Friend WithEvents _alwaysSortByAscendingButton As System.Windows.Forms.RadioButton


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me._primarySortCombo = New System.Windows.Forms.ComboBox()
        Me._sortByAscendingButton = New System.Windows.Forms.RadioButton()
        Me._secondarySortCombo = New System.Windows.Forms.ComboBox()
        Me._secondarySortLabel = New System.Windows.Forms.Label()
        Me._warningLabel = New System.Windows.Forms.Label()
        Me._defaultSortLabel = New System.Windows.Forms.Label()
        Me._alwaysSortPanel = New System.Windows.Forms.Panel()
        Me._alwaysSortByDescendingButton = New System.Windows.Forms.RadioButton()
        Me._sortByDescendingButton = New System.Windows.Forms.RadioButton()
        Me._sortPanel = New System.Windows.Forms.Panel()
        Me._alwaysSortByAscendingButton = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        '_primarySortCombo
        '
        Me._primarySortCombo.Name = "_primarySortCombo"
        Me._primarySortCombo.Location = New System.Drawing.Point(8, 8)
        Me._primarySortCombo.Size = New System.Drawing.Size(320, 21)
        Me._primarySortCombo.TabIndex = 0
        Me.Controls.Add(Me._primarySortCombo)
        '
        '_sortByAscendingButton
        '
        Me._sortByAscendingButton.Name = "_sortByAscendingButton"
        Me._sortByAscendingButton.Location = New System.Drawing.Point(8, 35)
        Me._sortByAscendingButton.Size = New System.Drawing.Size(320, 20)
        Me._sortByAscendingButton.TabIndex = 1
        Me._sortByAscendingButton.Text = "Sort By Ascending"
        Me.Controls.Add(Me._sortByAscendingButton)
        '
        '_secondarySortCombo
        '
        Me._secondarySortCombo.Name = "_secondarySortCombo"
        Me._secondarySortCombo.Location = New System.Drawing.Point(8, 61)
        Me._secondarySortCombo.Size = New System.Drawing.Size(320, 21)
        Me._secondarySortCombo.TabIndex = 2
        Me.Controls.Add(Me._secondarySortCombo)
        '
        '_secondarySortLabel
        '
        Me._secondarySortLabel.Name = "_secondarySortLabel"
        Me._secondarySortLabel.Location = New System.Drawing.Point(8, 88)
        Me._secondarySortLabel.Size = New System.Drawing.Size(320, 20)
        Me._secondarySortLabel.TabIndex = 3
        Me._secondarySortLabel.Text = "Secondary Sort"
        Me.Controls.Add(Me._secondarySortLabel)
        '
        '_warningLabel
        '
        Me._warningLabel.Name = "_warningLabel"
        Me._warningLabel.Location = New System.Drawing.Point(8, 114)
        Me._warningLabel.Size = New System.Drawing.Size(320, 20)
        Me._warningLabel.TabIndex = 4
        Me._warningLabel.Text = "Warning"
        Me.Controls.Add(Me._warningLabel)
        '
        '_defaultSortLabel
        '
        Me._defaultSortLabel.Name = "_defaultSortLabel"
        Me._defaultSortLabel.Location = New System.Drawing.Point(8, 140)
        Me._defaultSortLabel.Size = New System.Drawing.Size(320, 20)
        Me._defaultSortLabel.TabIndex = 5
        Me._defaultSortLabel.Text = "Default Sort"
        Me.Controls.Add(Me._defaultSortLabel)
        '
        '_alwaysSortPanel
        '
        Me._alwaysSortPanel.Name = "_alwaysSortPanel"
        Me._alwaysSortPanel.Location = New System.Drawing.Point(8, 166)
        Me._alwaysSortPanel.Size = New System.Drawing.Size(320, 96)
        Me._alwaysSortPanel.TabIndex = 6
        Me.Controls.Add(Me._alwaysSortPanel)
        '
        '_alwaysSortByDescendingButton
        '
        Me._alwaysSortByDescendingButton.Name = "_alwaysSortByDescendingButton"
        Me._alwaysSortByDescendingButton.Location = New System.Drawing.Point(8, 268)
        Me._alwaysSortByDescendingButton.Size = New System.Drawing.Size(320, 20)
        Me._alwaysSortByDescendingButton.TabIndex = 7
        Me._alwaysSortByDescendingButton.Text = "Always Sort By Descending"
        Me.Controls.Add(Me._alwaysSortByDescendingButton)
        '
        '_sortByDescendingButton
        '
        Me._sortByDescendingButton.Name = "_sortByDescendingButton"
        Me._sortByDescendingButton.Location = New System.Drawing.Point(8, 294)
        Me._sortByDescendingButton.Size = New System.Drawing.Size(320, 20)
        Me._sortByDescendingButton.TabIndex = 8
        Me._sortByDescendingButton.Text = "Sort By Descending"
        Me.Controls.Add(Me._sortByDescendingButton)
        '
        '_sortPanel
        '
        Me._sortPanel.Name = "_sortPanel"
        Me._sortPanel.Location = New System.Drawing.Point(8, 320)
        Me._sortPanel.Size = New System.Drawing.Size(320, 96)
        Me._sortPanel.TabIndex = 9
        Me.Controls.Add(Me._sortPanel)
        '
        '_alwaysSortByAscendingButton
        '
        Me._alwaysSortByAscendingButton.Name = "_alwaysSortByAscendingButton"
        Me._alwaysSortByAscendingButton.Location = New System.Drawing.Point(8, 422)
        Me._alwaysSortByAscendingButton.Size = New System.Drawing.Size(320, 20)
        Me._alwaysSortByAscendingButton.TabIndex = 10
        Me._alwaysSortByAscendingButton.Text = "Always Sort By Ascending"
        Me.Controls.Add(Me._alwaysSortByAscendingButton)
        '
        'SortOrderPanel
        '
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 456)
        Me.Name = "SortOrderPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
