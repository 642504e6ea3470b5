#Region "Imports statements"

Imports System.Data.OleDb
Imports System.ComponentModel
Imports BaseClasses.Utils.StringUtils

Imports DotNetMagic.Common
Imports DotNetMagic.Controls

#End Region

Namespace DesignerUI

   Partial Friend Class TableSortOptionsDialog

      Inherits TagBinderBase

      Friend _components As System.ComponentModel.IContainer

      Protected Overrides Sub Dispose(ByVal disposing As Boolean)
         If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
         End If
         MyBase.Dispose(disposing)
      End Sub

      ' Designer-generated code
      Friend WithEvents _tablePropertiesPanel As Panel
      Friend WithEvents _secondarySortOrderCombo As ComboBox
      Friend WithEvents _sortOrderCombo As ComboBox
      Friend WithEvents _secondarySortOrderLabel As Label
      Friend WithEvents _defaultSortOrderLabel As Label
      Friend WithEvents _defaultTableSizeLabel As Label
      Friend WithEvents _tablePropertiesGroup As LineEditorControl
      Friend WithEvents _sortByOrderPanel As System.Windows.Forms.Panel
      Friend WithEvents _sortByAscendingRadio As System.Windows.Forms.RadioButton
      Friend WithEvents _sortByDescendingRadio As System.Windows.Forms.RadioButton
      Friend WithEvents _alwaysSortByOrderPanel As System.Windows.Forms.Panel
      Friend WithEvents _alwaysSortByDescendingRadio As System.Windows.Forms.RadioButton
      Friend WithEvents _alwaysSortByAscendingRadio As System.Windows.Forms.RadioButton
      Friend WithEvents _pageSizeTextBox As Global.NumericTextBox
      Friend WithEvents _primaryKeyDescriptionLabel As System.Windows.Forms.Label

      'Required by the Windows Form Designer: creates the controls the class uses.
      <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
          Me._components = New System.ComponentModel.Container()
          Me._tablePropertiesPanel = New Panel()
          Me._secondarySortOrderCombo = New ComboBox()
          Me._sortOrderCombo = New ComboBox()
          Me._secondarySortOrderLabel = New Label()
          Me._defaultSortOrderLabel = New Label()
          Me._defaultTableSizeLabel = New Label()
          Me._tablePropertiesGroup = New LineEditorControl()
          Me._sortByOrderPanel = New System.Windows.Forms.Panel()
          Me._sortByAscendingRadio = New System.Windows.Forms.RadioButton()
          Me._sortByDescendingRadio = New System.Windows.Forms.RadioButton()
          Me._alwaysSortByOrderPanel = New System.Windows.Forms.Panel()
          Me._alwaysSortByDescendingRadio = New System.Windows.Forms.RadioButton()
          Me._alwaysSortByAscendingRadio = New System.Windows.Forms.RadioButton()
          Me._pageSizeTextBox = New Global.NumericTextBox()
          Me._primaryKeyDescriptionLabel = New System.Windows.Forms.Label()
          Me._queryPanelTableCombo = New ComboBox()
          Me.SuspendLayout()
          '
          '_tablePropertiesPanel
          '
          Me._tablePropertiesPanel.Name = "_tablePropertiesPanel"
          Me._tablePropertiesPanel.Location = New System.Drawing.Point(8, 8)
          Me._tablePropertiesPanel.Size = New System.Drawing.Size(320, 96)
          Me._tablePropertiesPanel.TabIndex = 0
          Me.Controls.Add(Me._tablePropertiesPanel)
          '
          '_secondarySortOrderCombo
          '
          Me._secondarySortOrderCombo.Name = "_secondarySortOrderCombo"
          Me._secondarySortOrderCombo.Location = New System.Drawing.Point(8, 110)
          Me._secondarySortOrderCombo.Size = New System.Drawing.Size(320, 20)
          Me._secondarySortOrderCombo.TabIndex = 1
          Me.Controls.Add(Me._secondarySortOrderCombo)
          '
          '_sortOrderCombo
          '
          Me._sortOrderCombo.Name = "_sortOrderCombo"
          Me._sortOrderCombo.Location = New System.Drawing.Point(8, 136)
          Me._sortOrderCombo.Size = New System.Drawing.Size(320, 20)
          Me._sortOrderCombo.TabIndex = 2
          Me.Controls.Add(Me._sortOrderCombo)
          '
          '_secondarySortOrderLabel
          '
          Me._secondarySortOrderLabel.Name = "_secondarySortOrderLabel"
          Me._secondarySortOrderLabel.Location = New System.Drawing.Point(8, 162)
          Me._secondarySortOrderLabel.Size = New System.Drawing.Size(320, 20)
          Me._secondarySortOrderLabel.TabIndex = 3
          Me._secondarySortOrderLabel.Text = "Secondary Sort Order"
          Me.Controls.Add(Me._secondarySortOrderLabel)
          '
          '_defaultSortOrderLabel
          '
          Me._defaultSortOrderLabel.Name = "_defaultSortOrderLabel"
          Me._defaultSortOrderLabel.Location = New System.Drawing.Point(8, 188)
          Me._defaultSortOrderLabel.Size = New System.Drawing.Size(320, 20)
          Me._defaultSortOrderLabel.TabIndex = 4
          Me._defaultSortOrderLabel.Text = "Default Sort Order"
          Me.Controls.Add(Me._defaultSortOrderLabel)
          '
          '_defaultTableSizeLabel
          '
          Me._defaultTableSizeLabel.Name = "_defaultTableSizeLabel"
          Me._defaultTableSizeLabel.Location = New System.Drawing.Point(8, 214)
          Me._defaultTableSizeLabel.Size = New System.Drawing.Size(320, 20)
          Me._defaultTableSizeLabel.TabIndex = 5
          Me._defaultTableSizeLabel.Text = "Default Table Size"
          Me.Controls.Add(Me._defaultTableSizeLabel)
          '
          '_tablePropertiesGroup
          '
          Me._tablePropertiesGroup.Name = "_tablePropertiesGroup"
          Me._tablePropertiesGroup.Location = New System.Drawing.Point(8, 240)
          Me._tablePropertiesGroup.Size = New System.Drawing.Size(320, 96)
          Me._tablePropertiesGroup.TabIndex = 6
          Me.Controls.Add(Me._tablePropertiesGroup)
          '
          '_sortByOrderPanel
          '
          Me._sortByOrderPanel.Name = "_sortByOrderPanel"
          Me._sortByOrderPanel.Location = New System.Drawing.Point(8, 342)
          Me._sortByOrderPanel.Size = New System.Drawing.Size(320, 96)
          Me._sortByOrderPanel.TabIndex = 7
          Me.Controls.Add(Me._sortByOrderPanel)
          '
          '_sortByAscendingRadio
          '
          Me._sortByAscendingRadio.Name = "_sortByAscendingRadio"
          Me._sortByAscendingRadio.Location = New System.Drawing.Point(8, 444)
          Me._sortByAscendingRadio.Size = New System.Drawing.Size(320, 20)
          Me._sortByAscendingRadio.TabIndex = 8
          Me._sortByAscendingRadio.Text = "Sort By Ascending"
          Me.Controls.Add(Me._sortByAscendingRadio)
          '
          '_sortByDescendingRadio
          '
          Me._sortByDescendingRadio.Name = "_sortByDescendingRadio"
          Me._sortByDescendingRadio.Location = New System.Drawing.Point(8, 470)
          Me._sortByDescendingRadio.Size = New System.Drawing.Size(320, 20)
          Me._sortByDescendingRadio.TabIndex = 9
          Me._sortByDescendingRadio.Text = "Sort By Descending"
          Me.Controls.Add(Me._sortByDescendingRadio)
          '
          '_alwaysSortByOrderPanel
          '
          Me._alwaysSortByOrderPanel.Name = "_alwaysSortByOrderPanel"
          Me._alwaysSortByOrderPanel.Location = New System.Drawing.Point(8, 496)
          Me._alwaysSortByOrderPanel.Size = New System.Drawing.Size(320, 96)
          Me._alwaysSortByOrderPanel.TabIndex = 10
          Me.Controls.Add(Me._alwaysSortByOrderPanel)
          '
          '_alwaysSortByDescendingRadio
          '
          Me._alwaysSortByDescendingRadio.Name = "_alwaysSortByDescendingRadio"
          Me._alwaysSortByDescendingRadio.Location = New System.Drawing.Point(8, 598)
          Me._alwaysSortByDescendingRadio.Size = New System.Drawing.Size(320, 20)
          Me._alwaysSortByDescendingRadio.TabIndex = 11
          Me._alwaysSortByDescendingRadio.Text = "Always Sort By Descending"
          Me.Controls.Add(Me._alwaysSortByDescendingRadio)
          '
          '_alwaysSortByAscendingRadio
          '
          Me._alwaysSortByAscendingRadio.Name = "_alwaysSortByAscendingRadio"
          Me._alwaysSortByAscendingRadio.Location = New System.Drawing.Point(8, 624)
          Me._alwaysSortByAscendingRadio.Size = New System.Drawing.Size(320, 20)
          Me._alwaysSortByAscendingRadio.TabIndex = 12
          Me._alwaysSortByAscendingRadio.Text = "Always Sort By Ascending"
          Me.Controls.Add(Me._alwaysSortByAscendingRadio)
          '
          '_pageSizeTextBox
          '
          Me._pageSizeTextBox.Name = "_pageSizeTextBox"
          Me._pageSizeTextBox.Location = New System.Drawing.Point(8, 650)
          Me._pageSizeTextBox.Size = New System.Drawing.Size(320, 20)
          Me._pageSizeTextBox.TabIndex = 13
          Me.Controls.Add(Me._pageSizeTextBox)
          '
          '_primaryKeyDescriptionLabel
          '
          Me._primaryKeyDescriptionLabel.Name = "_primaryKeyDescriptionLabel"
          Me._primaryKeyDescriptionLabel.Location = New System.Drawing.Point(8, 676)
          Me._primaryKeyDescriptionLabel.Size = New System.Drawing.Size(320, 20)
          Me._primaryKeyDescriptionLabel.TabIndex = 14
          Me._primaryKeyDescriptionLabel.Text = "Primary Key Description"
          Me.Controls.Add(Me._primaryKeyDescriptionLabel)
          '
          '_queryPanelTableCombo
          '
          Me._queryPanelTableCombo.Name = "_queryPanelTableCombo"
          Me._queryPanelTableCombo.Location = New System.Drawing.Point(8, 702)
          Me._queryPanelTableCombo.Size = New System.Drawing.Size(320, 20)
          Me._queryPanelTableCombo.TabIndex = 15
          Me.Controls.Add(Me._queryPanelTableCombo)
          '
          'TableSortOptionsDialog
          '
          Me.AutoScroll = True
          Me.Size = New System.Drawing.Size(480, 640)
          Me.Name = "TableSortOptionsDialog"
          Me.ResumeLayout(False)
      End Sub

   End Class


   Partial Friend Class TextInputPanel

      Inherits TagBinderBase

      Friend _components As System.ComponentModel.IContainer

      Protected Overrides Sub Dispose(ByVal disposing As Boolean)
         If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
         End If
         MyBase.Dispose(disposing)
      End Sub

      ' Designer-generated code
      Friend WithEvents _textBoxLabel As System.Windows.Forms.Label
      Friend WithEvents _uiGroup As LineEditorControl
      Friend WithEvents _inputTextBox As System.Windows.Forms.TextBox


      'Required by the Windows Form Designer: creates the controls the class uses.
      <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
          Me._components = New System.ComponentModel.Container()
          Me._textBoxLabel = New System.Windows.Forms.Label()
          Me._uiGroup = New LineEditorControl()
          Me._inputTextBox = New System.Windows.Forms.TextBox()
          Me.SuspendLayout()
          '
          '_textBoxLabel
          '
          Me._textBoxLabel.Name = "_textBoxLabel"
          Me._textBoxLabel.Location = New System.Drawing.Point(8, 8)
          Me._textBoxLabel.Size = New System.Drawing.Size(320, 20)
          Me._textBoxLabel.TabIndex = 0
          Me._textBoxLabel.Text = "Text Box"
          Me.Controls.Add(Me._textBoxLabel)
          '
          '_uiGroup
          '
          Me._uiGroup.Name = "_uiGroup"
          Me._uiGroup.Location = New System.Drawing.Point(8, 34)
          Me._uiGroup.Size = New System.Drawing.Size(320, 96)
          Me._uiGroup.TabIndex = 1
          Me.Controls.Add(Me._uiGroup)
          '
          '_inputTextBox
          '
          Me._inputTextBox.Name = "_inputTextBox"
          Me._inputTextBox.Location = New System.Drawing.Point(8, 136)
          Me._inputTextBox.Size = New System.Drawing.Size(320, 20)
          Me._inputTextBox.TabIndex = 2
          Me.Controls.Add(Me._inputTextBox)
          '
          'TextInputPanel
          '
          Me.AutoScroll = True
          Me.Size = New System.Drawing.Size(480, 170)
          Me.Name = "TextInputPanel"
          Me.ResumeLayout(False)
      End Sub

   End Class


   Partial Friend Class ValueSourceDialog

      Inherits TagBinderBase

      Friend _components As System.ComponentModel.IContainer

      Protected Overrides Sub Dispose(ByVal disposing As Boolean)
         If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
         End If
         MyBase.Dispose(disposing)
      End Sub

      ' Designer-generated code
      Friend WithEvents _valueTextBox As System.Windows.Forms.TextBox
      Friend WithEvents _valueGroup As LineEditorControl
      Friend WithEvents _resourcePicker As ResourceListControl
      Friend WithEvents _useTextRadio As System.Windows.Forms.RadioButton

      Friend WithEvents _useResourceRadio As System.Windows.Forms.RadioButton


      'Required by the Windows Form Designer: creates the controls the class uses.
      <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
          Me._components = New System.ComponentModel.Container()
          Me._valueTextBox = New System.Windows.Forms.TextBox()
          Me._valueGroup = New LineEditorControl()
          Me._resourcePicker = New ResourceListControl()
          Me._useTextRadio = New System.Windows.Forms.RadioButton()
          Me._useResourceRadio = New System.Windows.Forms.RadioButton()
          Me.SuspendLayout()
          '
          '_valueTextBox
          '
          Me._valueTextBox.Name = "_valueTextBox"
          Me._valueTextBox.Location = New System.Drawing.Point(8, 8)
          Me._valueTextBox.Size = New System.Drawing.Size(320, 20)
          Me._valueTextBox.TabIndex = 0
          Me.Controls.Add(Me._valueTextBox)
          '
          '_valueGroup
          '
          Me._valueGroup.Name = "_valueGroup"
          Me._valueGroup.Location = New System.Drawing.Point(8, 34)
          Me._valueGroup.Size = New System.Drawing.Size(320, 96)
          Me._valueGroup.TabIndex = 1
          Me.Controls.Add(Me._valueGroup)
          '
          '_resourcePicker
          '
          Me._resourcePicker.Name = "_resourcePicker"
          Me._resourcePicker.Location = New System.Drawing.Point(8, 136)
          Me._resourcePicker.Size = New System.Drawing.Size(320, 96)
          Me._resourcePicker.TabIndex = 2
          Me.Controls.Add(Me._resourcePicker)
          '
          '_useTextRadio
          '
          Me._useTextRadio.Name = "_useTextRadio"
          Me._useTextRadio.Location = New System.Drawing.Point(8, 238)
          Me._useTextRadio.Size = New System.Drawing.Size(320, 20)
          Me._useTextRadio.TabIndex = 3
          Me._useTextRadio.Text = "Use Text"
          Me.Controls.Add(Me._useTextRadio)
          '
          '_useResourceRadio
          '
          Me._useResourceRadio.Name = "_useResourceRadio"
          Me._useResourceRadio.Location = New System.Drawing.Point(8, 264)
          Me._useResourceRadio.Size = New System.Drawing.Size(320, 20)
          Me._useResourceRadio.TabIndex = 4
          Me._useResourceRadio.Text = "Use Resource"
          Me.Controls.Add(Me._useResourceRadio)
          '
          'ValueSourceDialog
          '
          Me.AutoScroll = True
          Me.Size = New System.Drawing.Size(480, 298)
          Me.Name = "ValueSourceDialog"
          Me.ResumeLayout(False)
      End Sub

   End Class


End Namespace
