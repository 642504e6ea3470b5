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

   End Class


End Namespace
