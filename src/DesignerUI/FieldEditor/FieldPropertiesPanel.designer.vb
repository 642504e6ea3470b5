Namespace DesignerUI.FieldEditor
Partial Friend Class FieldPropertiesPanel

    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents ViewPropertiesSourceAreaControl As System.Windows.Forms.Panel

    Friend WithEvents ShortcutToWebPagePanelControl As PageToolbarControl
    Friend WithEvents ViewSourceTextBoxControl As System.Windows.Forms.RichTextBox
    Friend WithEvents EditButtonControl As System.Windows.Forms.Button
    Friend WithEvents UIVirtualForeignKeysLabelControl As System.Windows.Forms.Label
    Friend WithEvents UICaseConversionValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UICaseConversionLabelControl As System.Windows.Forms.Label
    Friend WithEvents UITrimSpacesValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UITrimSpacesLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIStorageFormatValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIStorageFormatLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIDisplayFormatValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIDisplayFormatLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIVirtualPrimaryKeyValueLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIVirtualPrimaryKeyLabelControl As System.Windows.Forms.Label
    Friend WithEvents UIValidationTypeValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIValidationTypeLabel As System.Windows.Forms.Label
    Friend WithEvents UIDFKAValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIDFKALabel As System.Windows.Forms.Label
    Friend WithEvents UIDefaultValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIDefaultLabel As System.Windows.Forms.Label
    Friend WithEvents UIVisibleWidthValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIVisibleWidthLabel As System.Windows.Forms.Label
    Friend WithEvents UIDisplayNameValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIDisplayNameLabel As System.Windows.Forms.Label
    Friend WithEvents DBDefaultValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBDefaultLabel As System.Windows.Forms.Label
    Friend WithEvents DBForeignKeysLabel As System.Windows.Forms.Label
    Friend WithEvents DBComputedInDBValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBComputedInDBLabel As System.Windows.Forms.Label
    Friend WithEvents DBNotNullValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBNotNullLabel As System.Windows.Forms.Label
    Friend WithEvents DBIndexValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBIndexLabel As System.Windows.Forms.Label
    Friend WithEvents DBPrimaryKeyLabel As System.Windows.Forms.Label
    Friend WithEvents DBLengthValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBLengthLabel As System.Windows.Forms.Label
    Friend WithEvents DBDataTypeValueLabel As System.Windows.Forms.Label
    Friend WithEvents DBDataTypeLabel As System.Windows.Forms.Label
    Friend WithEvents FieldsListBoxControl As System.Windows.Forms.ListBox
    Friend WithEvents DBPrimaryKeyValueLabel As System.Windows.Forms.Label
    Friend WithEvents ForeignKeysPanelControl As System.Windows.Forms.Panel
    Friend WithEvents UIConstraintValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIConstraintLabel As System.Windows.Forms.Label
    Friend WithEvents VirtualForeignKeysPanelControl As System.Windows.Forms.Panel
    Friend WithEvents FirstLabel As System.Windows.Forms.Label
    Friend WithEvents SecondLabel As System.Windows.Forms.Label
    Friend WithEvents ThirdLabel As System.Windows.Forms.Label
    Friend WithEvents FourthLabel As System.Windows.Forms.Label
    Friend WithEvents FifthLabel As System.Windows.Forms.Label
    Friend WithEvents SixthLabel As System.Windows.Forms.Label
    Friend WithEvents DBNameLabel As System.Windows.Forms.Label
    Friend WithEvents DBNameValueLabel As System.Windows.Forms.Label
    Friend WithEvents MainToolTipControl As InfoIconControl
    Friend WithEvents IncludeCheckBoxControl As System.Windows.Forms.CheckBox
    Friend WithEvents UpgradeFootnoteLabel As System.Windows.Forms.Label
    Friend WithEvents UIPanelControl As System.Windows.Forms.Panel
    Friend WithEvents StatusMessageLabel As System.Windows.Forms.Label
    Friend WithEvents FieldsPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldContentsPanel As System.Windows.Forms.Panel
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents UIRequiredValueLabel As System.Windows.Forms.Label
    Friend WithEvents UIRequiredLabel As System.Windows.Forms.Label
    Friend WithEvents ReturnToTreeButtonControl As System.Windows.Forms.Button
    Friend WithEvents ReturnToTreeButton2Control As System.Windows.Forms.Button
    Friend WithEvents DBPanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateableCheckBoxControl As System.Windows.Forms.CheckBox
    Friend WithEvents FieldContentsTopPanel As System.Windows.Forms.Panel
    Friend WithEvents FieldContentsSplitterControl As System.Windows.Forms.Splitter
    Friend WithEvents MainSplitterControl As System.Windows.Forms.Splitter
    Friend WithEvents DisplayPropertiesLabel As System.Windows.Forms.Label
    Friend WithEvents DatabaseSchemaLabel As System.Windows.Forms.Label
    Friend WithEvents DBUsesDBSequenceLabel As System.Windows.Forms.Label

    Friend WithEvents DBUsesDbSequenceComboBoxControl As System.Windows.Forms.ComboBox
    Friend WithEvents QueryButton As System.Windows.Forms.Button
    Friend WithEvents RenameButtonControl As System.Windows.Forms.Button

    Friend WithEvents RenameToolTipControl As InfoIconControl
    Friend WithEvents TableGroupBoxControl As System.Windows.Forms.GroupBox


    'Required by the Windows Form Designer: creates the controls the class uses.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Components = New System.ComponentModel.Container()
        Me.ViewPropertiesSourceAreaControl = New System.Windows.Forms.Panel()
        Me.ViewSourceTextBoxControl = New System.Windows.Forms.RichTextBox()
        Me.EditButtonControl = New System.Windows.Forms.Button()
        Me.UIVirtualForeignKeysLabelControl = New System.Windows.Forms.Label()
        Me.UICaseConversionValueLabelControl = New System.Windows.Forms.Label()
        Me.UICaseConversionLabelControl = New System.Windows.Forms.Label()
        Me.UITrimSpacesValueLabelControl = New System.Windows.Forms.Label()
        Me.UITrimSpacesLabelControl = New System.Windows.Forms.Label()
        Me.UIStorageFormatValueLabelControl = New System.Windows.Forms.Label()
        Me.UIStorageFormatLabelControl = New System.Windows.Forms.Label()
        Me.UIDisplayFormatValueLabelControl = New System.Windows.Forms.Label()
        Me.UIDisplayFormatLabelControl = New System.Windows.Forms.Label()
        Me.UIVirtualPrimaryKeyValueLabelControl = New System.Windows.Forms.Label()
        Me.UIVirtualPrimaryKeyLabelControl = New System.Windows.Forms.Label()
        Me.UIValidationTypeValueLabel = New System.Windows.Forms.Label()
        Me.UIValidationTypeLabel = New System.Windows.Forms.Label()
        Me.UIDFKAValueLabel = New System.Windows.Forms.Label()
        Me.UIDFKALabel = New System.Windows.Forms.Label()
        Me.UIDefaultValueLabel = New System.Windows.Forms.Label()
        Me.UIDefaultLabel = New System.Windows.Forms.Label()
        Me.UIVisibleWidthValueLabel = New System.Windows.Forms.Label()
        Me.UIVisibleWidthLabel = New System.Windows.Forms.Label()
        Me.UIDisplayNameValueLabel = New System.Windows.Forms.Label()
        Me.UIDisplayNameLabel = New System.Windows.Forms.Label()
        Me.DBDefaultValueLabel = New System.Windows.Forms.Label()
        Me.DBDefaultLabel = New System.Windows.Forms.Label()
        Me.DBForeignKeysLabel = New System.Windows.Forms.Label()
        Me.DBComputedInDBValueLabel = New System.Windows.Forms.Label()
        Me.DBComputedInDBLabel = New System.Windows.Forms.Label()
        Me.DBNotNullValueLabel = New System.Windows.Forms.Label()
        Me.DBNotNullLabel = New System.Windows.Forms.Label()
        Me.DBIndexValueLabel = New System.Windows.Forms.Label()
        Me.DBIndexLabel = New System.Windows.Forms.Label()
        Me.DBPrimaryKeyLabel = New System.Windows.Forms.Label()
        Me.DBLengthValueLabel = New System.Windows.Forms.Label()
        Me.DBLengthLabel = New System.Windows.Forms.Label()
        Me.DBDataTypeValueLabel = New System.Windows.Forms.Label()
        Me.DBDataTypeLabel = New System.Windows.Forms.Label()
        Me.FieldsListBoxControl = New System.Windows.Forms.ListBox()
        Me.DBPrimaryKeyValueLabel = New System.Windows.Forms.Label()
        Me.ForeignKeysPanelControl = New System.Windows.Forms.Panel()
        Me.UIConstraintValueLabel = New System.Windows.Forms.Label()
        Me.UIConstraintLabel = New System.Windows.Forms.Label()
        Me.VirtualForeignKeysPanelControl = New System.Windows.Forms.Panel()
        Me.FirstLabel = New System.Windows.Forms.Label()
        Me.SecondLabel = New System.Windows.Forms.Label()
        Me.ThirdLabel = New System.Windows.Forms.Label()
        Me.FourthLabel = New System.Windows.Forms.Label()
        Me.FifthLabel = New System.Windows.Forms.Label()
        Me.SixthLabel = New System.Windows.Forms.Label()
        Me.DBNameLabel = New System.Windows.Forms.Label()
        Me.DBNameValueLabel = New System.Windows.Forms.Label()
        Me.MainToolTipControl = New InfoIconControl()
        Me.IncludeCheckBoxControl = New System.Windows.Forms.CheckBox()
        Me.UpgradeFootnoteLabel = New System.Windows.Forms.Label()
        Me.UIPanelControl = New System.Windows.Forms.Panel()
        Me.StatusMessageLabel = New System.Windows.Forms.Label()
        Me.FieldsPanel = New System.Windows.Forms.Panel()
        Me.FieldContentsPanel = New System.Windows.Forms.Panel()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.UIRequiredValueLabel = New System.Windows.Forms.Label()
        Me.UIRequiredLabel = New System.Windows.Forms.Label()
        Me.ReturnToTreeButtonControl = New System.Windows.Forms.Button()
        Me.ReturnToTreeButton2Control = New System.Windows.Forms.Button()
        Me.DBPanel = New System.Windows.Forms.Panel()
        Me.UpdateableCheckBoxControl = New System.Windows.Forms.CheckBox()
        Me.FieldContentsTopPanel = New System.Windows.Forms.Panel()
        Me.FieldContentsSplitterControl = New System.Windows.Forms.Splitter()
        Me.MainSplitterControl = New System.Windows.Forms.Splitter()
        Me.DisplayPropertiesLabel = New System.Windows.Forms.Label()
        Me.DatabaseSchemaLabel = New System.Windows.Forms.Label()
        Me.DBUsesDBSequenceLabel = New System.Windows.Forms.Label()
        Me.DBUsesDbSequenceComboBoxControl = New System.Windows.Forms.ComboBox()
        Me.QueryButton = New System.Windows.Forms.Button()
        Me.RenameButtonControl = New System.Windows.Forms.Button()
        Me.RenameToolTipControl = New InfoIconControl()
        Me.TableGroupBoxControl = New System.Windows.Forms.GroupBox()
        Me.ParentControl = New System.Windows.Forms.UserControl()
        Me.SuspendLayout()
        '
        'ViewPropertiesSourceAreaControl
        '
        Me.ViewPropertiesSourceAreaControl.Name = "ViewPropertiesSourceAreaControl"
        Me.ViewPropertiesSourceAreaControl.Location = New System.Drawing.Point(8, 8)
        Me.ViewPropertiesSourceAreaControl.Size = New System.Drawing.Size(320, 96)
        Me.ViewPropertiesSourceAreaControl.TabIndex = 0
        Me.Controls.Add(Me.ViewPropertiesSourceAreaControl)
        '
        'ViewSourceTextBoxControl
        '
        Me.ViewSourceTextBoxControl.Name = "ViewSourceTextBoxControl"
        Me.ViewSourceTextBoxControl.Location = New System.Drawing.Point(8, 110)
        Me.ViewSourceTextBoxControl.Size = New System.Drawing.Size(320, 96)
        Me.ViewSourceTextBoxControl.TabIndex = 1
        Me.Controls.Add(Me.ViewSourceTextBoxControl)
        '
        'EditButtonControl
        '
        Me.EditButtonControl.Name = "EditButtonControl"
        Me.EditButtonControl.Location = New System.Drawing.Point(8, 212)
        Me.EditButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.EditButtonControl.TabIndex = 2
        Me.EditButtonControl.Text = "Edit Button"
        Me.Controls.Add(Me.EditButtonControl)
        '
        'UIVirtualForeignKeysLabelControl
        '
        Me.UIVirtualForeignKeysLabelControl.Name = "UIVirtualForeignKeysLabelControl"
        Me.UIVirtualForeignKeysLabelControl.Location = New System.Drawing.Point(8, 242)
        Me.UIVirtualForeignKeysLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UIVirtualForeignKeysLabelControl.TabIndex = 3
        Me.UIVirtualForeignKeysLabelControl.Text = "UIVirtual Foreign Keys Label"
        Me.Controls.Add(Me.UIVirtualForeignKeysLabelControl)
        '
        'UICaseConversionValueLabelControl
        '
        Me.UICaseConversionValueLabelControl.Name = "UICaseConversionValueLabelControl"
        Me.UICaseConversionValueLabelControl.Location = New System.Drawing.Point(8, 268)
        Me.UICaseConversionValueLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UICaseConversionValueLabelControl.TabIndex = 4
        Me.UICaseConversionValueLabelControl.Text = "UICase Conversion Value Label"
        Me.Controls.Add(Me.UICaseConversionValueLabelControl)
        '
        'UICaseConversionLabelControl
        '
        Me.UICaseConversionLabelControl.Name = "UICaseConversionLabelControl"
        Me.UICaseConversionLabelControl.Location = New System.Drawing.Point(8, 294)
        Me.UICaseConversionLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UICaseConversionLabelControl.TabIndex = 5
        Me.UICaseConversionLabelControl.Text = "UICase Conversion Label"
        Me.Controls.Add(Me.UICaseConversionLabelControl)
        '
        'UITrimSpacesValueLabelControl
        '
        Me.UITrimSpacesValueLabelControl.Name = "UITrimSpacesValueLabelControl"
        Me.UITrimSpacesValueLabelControl.Location = New System.Drawing.Point(8, 320)
        Me.UITrimSpacesValueLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UITrimSpacesValueLabelControl.TabIndex = 6
        Me.UITrimSpacesValueLabelControl.Text = "UITrim Spaces Value Label"
        Me.Controls.Add(Me.UITrimSpacesValueLabelControl)
        '
        'UITrimSpacesLabelControl
        '
        Me.UITrimSpacesLabelControl.Name = "UITrimSpacesLabelControl"
        Me.UITrimSpacesLabelControl.Location = New System.Drawing.Point(8, 346)
        Me.UITrimSpacesLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UITrimSpacesLabelControl.TabIndex = 7
        Me.UITrimSpacesLabelControl.Text = "UITrim Spaces Label"
        Me.Controls.Add(Me.UITrimSpacesLabelControl)
        '
        'UIStorageFormatValueLabelControl
        '
        Me.UIStorageFormatValueLabelControl.Name = "UIStorageFormatValueLabelControl"
        Me.UIStorageFormatValueLabelControl.Location = New System.Drawing.Point(8, 372)
        Me.UIStorageFormatValueLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UIStorageFormatValueLabelControl.TabIndex = 8
        Me.UIStorageFormatValueLabelControl.Text = "UIStorage Format Value Label"
        Me.Controls.Add(Me.UIStorageFormatValueLabelControl)
        '
        'UIStorageFormatLabelControl
        '
        Me.UIStorageFormatLabelControl.Name = "UIStorageFormatLabelControl"
        Me.UIStorageFormatLabelControl.Location = New System.Drawing.Point(8, 398)
        Me.UIStorageFormatLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UIStorageFormatLabelControl.TabIndex = 9
        Me.UIStorageFormatLabelControl.Text = "UIStorage Format Label"
        Me.Controls.Add(Me.UIStorageFormatLabelControl)
        '
        'UIDisplayFormatValueLabelControl
        '
        Me.UIDisplayFormatValueLabelControl.Name = "UIDisplayFormatValueLabelControl"
        Me.UIDisplayFormatValueLabelControl.Location = New System.Drawing.Point(8, 424)
        Me.UIDisplayFormatValueLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UIDisplayFormatValueLabelControl.TabIndex = 10
        Me.UIDisplayFormatValueLabelControl.Text = "UIDisplay Format Value Label"
        Me.Controls.Add(Me.UIDisplayFormatValueLabelControl)
        '
        'UIDisplayFormatLabelControl
        '
        Me.UIDisplayFormatLabelControl.Name = "UIDisplayFormatLabelControl"
        Me.UIDisplayFormatLabelControl.Location = New System.Drawing.Point(8, 450)
        Me.UIDisplayFormatLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UIDisplayFormatLabelControl.TabIndex = 11
        Me.UIDisplayFormatLabelControl.Text = "UIDisplay Format Label"
        Me.Controls.Add(Me.UIDisplayFormatLabelControl)
        '
        'UIVirtualPrimaryKeyValueLabelControl
        '
        Me.UIVirtualPrimaryKeyValueLabelControl.Name = "UIVirtualPrimaryKeyValueLabelControl"
        Me.UIVirtualPrimaryKeyValueLabelControl.Location = New System.Drawing.Point(8, 476)
        Me.UIVirtualPrimaryKeyValueLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UIVirtualPrimaryKeyValueLabelControl.TabIndex = 12
        Me.UIVirtualPrimaryKeyValueLabelControl.Text = "UIVirtual Primary Key Value Label"
        Me.Controls.Add(Me.UIVirtualPrimaryKeyValueLabelControl)
        '
        'UIVirtualPrimaryKeyLabelControl
        '
        Me.UIVirtualPrimaryKeyLabelControl.Name = "UIVirtualPrimaryKeyLabelControl"
        Me.UIVirtualPrimaryKeyLabelControl.Location = New System.Drawing.Point(8, 502)
        Me.UIVirtualPrimaryKeyLabelControl.Size = New System.Drawing.Size(320, 20)
        Me.UIVirtualPrimaryKeyLabelControl.TabIndex = 13
        Me.UIVirtualPrimaryKeyLabelControl.Text = "UIVirtual Primary Key Label"
        Me.Controls.Add(Me.UIVirtualPrimaryKeyLabelControl)
        '
        'UIValidationTypeValueLabel
        '
        Me.UIValidationTypeValueLabel.Name = "UIValidationTypeValueLabel"
        Me.UIValidationTypeValueLabel.Location = New System.Drawing.Point(8, 528)
        Me.UIValidationTypeValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIValidationTypeValueLabel.TabIndex = 14
        Me.UIValidationTypeValueLabel.Text = "UIValidation Type Value"
        Me.Controls.Add(Me.UIValidationTypeValueLabel)
        '
        'UIValidationTypeLabel
        '
        Me.UIValidationTypeLabel.Name = "UIValidationTypeLabel"
        Me.UIValidationTypeLabel.Location = New System.Drawing.Point(8, 554)
        Me.UIValidationTypeLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIValidationTypeLabel.TabIndex = 15
        Me.UIValidationTypeLabel.Text = "UIValidation Type"
        Me.Controls.Add(Me.UIValidationTypeLabel)
        '
        'UIDFKAValueLabel
        '
        Me.UIDFKAValueLabel.Name = "UIDFKAValueLabel"
        Me.UIDFKAValueLabel.Location = New System.Drawing.Point(8, 580)
        Me.UIDFKAValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIDFKAValueLabel.TabIndex = 16
        Me.UIDFKAValueLabel.Text = "UIDFKAValue"
        Me.Controls.Add(Me.UIDFKAValueLabel)
        '
        'UIDFKALabel
        '
        Me.UIDFKALabel.Name = "UIDFKALabel"
        Me.UIDFKALabel.Location = New System.Drawing.Point(8, 606)
        Me.UIDFKALabel.Size = New System.Drawing.Size(320, 20)
        Me.UIDFKALabel.TabIndex = 17
        Me.UIDFKALabel.Text = "UIDFKA"
        Me.Controls.Add(Me.UIDFKALabel)
        '
        'UIDefaultValueLabel
        '
        Me.UIDefaultValueLabel.Name = "UIDefaultValueLabel"
        Me.UIDefaultValueLabel.Location = New System.Drawing.Point(8, 632)
        Me.UIDefaultValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIDefaultValueLabel.TabIndex = 18
        Me.UIDefaultValueLabel.Text = "UIDefault Value"
        Me.Controls.Add(Me.UIDefaultValueLabel)
        '
        'UIDefaultLabel
        '
        Me.UIDefaultLabel.Name = "UIDefaultLabel"
        Me.UIDefaultLabel.Location = New System.Drawing.Point(8, 658)
        Me.UIDefaultLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIDefaultLabel.TabIndex = 19
        Me.UIDefaultLabel.Text = "UIDefault"
        Me.Controls.Add(Me.UIDefaultLabel)
        '
        'UIVisibleWidthValueLabel
        '
        Me.UIVisibleWidthValueLabel.Name = "UIVisibleWidthValueLabel"
        Me.UIVisibleWidthValueLabel.Location = New System.Drawing.Point(8, 684)
        Me.UIVisibleWidthValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIVisibleWidthValueLabel.TabIndex = 20
        Me.UIVisibleWidthValueLabel.Text = "UIVisible Width Value"
        Me.Controls.Add(Me.UIVisibleWidthValueLabel)
        '
        'UIVisibleWidthLabel
        '
        Me.UIVisibleWidthLabel.Name = "UIVisibleWidthLabel"
        Me.UIVisibleWidthLabel.Location = New System.Drawing.Point(8, 710)
        Me.UIVisibleWidthLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIVisibleWidthLabel.TabIndex = 21
        Me.UIVisibleWidthLabel.Text = "UIVisible Width"
        Me.Controls.Add(Me.UIVisibleWidthLabel)
        '
        'UIDisplayNameValueLabel
        '
        Me.UIDisplayNameValueLabel.Name = "UIDisplayNameValueLabel"
        Me.UIDisplayNameValueLabel.Location = New System.Drawing.Point(8, 736)
        Me.UIDisplayNameValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIDisplayNameValueLabel.TabIndex = 22
        Me.UIDisplayNameValueLabel.Text = "UIDisplay Name Value"
        Me.Controls.Add(Me.UIDisplayNameValueLabel)
        '
        'UIDisplayNameLabel
        '
        Me.UIDisplayNameLabel.Name = "UIDisplayNameLabel"
        Me.UIDisplayNameLabel.Location = New System.Drawing.Point(8, 762)
        Me.UIDisplayNameLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIDisplayNameLabel.TabIndex = 23
        Me.UIDisplayNameLabel.Text = "UIDisplay Name"
        Me.Controls.Add(Me.UIDisplayNameLabel)
        '
        'DBDefaultValueLabel
        '
        Me.DBDefaultValueLabel.Name = "DBDefaultValueLabel"
        Me.DBDefaultValueLabel.Location = New System.Drawing.Point(8, 788)
        Me.DBDefaultValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBDefaultValueLabel.TabIndex = 24
        Me.DBDefaultValueLabel.Text = "DBDefault Value"
        Me.Controls.Add(Me.DBDefaultValueLabel)
        '
        'DBDefaultLabel
        '
        Me.DBDefaultLabel.Name = "DBDefaultLabel"
        Me.DBDefaultLabel.Location = New System.Drawing.Point(8, 814)
        Me.DBDefaultLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBDefaultLabel.TabIndex = 25
        Me.DBDefaultLabel.Text = "DBDefault"
        Me.Controls.Add(Me.DBDefaultLabel)
        '
        'DBForeignKeysLabel
        '
        Me.DBForeignKeysLabel.Name = "DBForeignKeysLabel"
        Me.DBForeignKeysLabel.Location = New System.Drawing.Point(8, 840)
        Me.DBForeignKeysLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBForeignKeysLabel.TabIndex = 26
        Me.DBForeignKeysLabel.Text = "DBForeign Keys"
        Me.Controls.Add(Me.DBForeignKeysLabel)
        '
        'DBComputedInDBValueLabel
        '
        Me.DBComputedInDBValueLabel.Name = "DBComputedInDBValueLabel"
        Me.DBComputedInDBValueLabel.Location = New System.Drawing.Point(8, 866)
        Me.DBComputedInDBValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBComputedInDBValueLabel.TabIndex = 27
        Me.DBComputedInDBValueLabel.Text = "DBComputed In DBValue"
        Me.Controls.Add(Me.DBComputedInDBValueLabel)
        '
        'DBComputedInDBLabel
        '
        Me.DBComputedInDBLabel.Name = "DBComputedInDBLabel"
        Me.DBComputedInDBLabel.Location = New System.Drawing.Point(8, 892)
        Me.DBComputedInDBLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBComputedInDBLabel.TabIndex = 28
        Me.DBComputedInDBLabel.Text = "DBComputed In DB"
        Me.Controls.Add(Me.DBComputedInDBLabel)
        '
        'DBNotNullValueLabel
        '
        Me.DBNotNullValueLabel.Name = "DBNotNullValueLabel"
        Me.DBNotNullValueLabel.Location = New System.Drawing.Point(8, 918)
        Me.DBNotNullValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBNotNullValueLabel.TabIndex = 29
        Me.DBNotNullValueLabel.Text = "DBNot Null Value"
        Me.Controls.Add(Me.DBNotNullValueLabel)
        '
        'DBNotNullLabel
        '
        Me.DBNotNullLabel.Name = "DBNotNullLabel"
        Me.DBNotNullLabel.Location = New System.Drawing.Point(8, 944)
        Me.DBNotNullLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBNotNullLabel.TabIndex = 30
        Me.DBNotNullLabel.Text = "DBNot Null"
        Me.Controls.Add(Me.DBNotNullLabel)
        '
        'DBIndexValueLabel
        '
        Me.DBIndexValueLabel.Name = "DBIndexValueLabel"
        Me.DBIndexValueLabel.Location = New System.Drawing.Point(8, 970)
        Me.DBIndexValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBIndexValueLabel.TabIndex = 31
        Me.DBIndexValueLabel.Text = "DBIndex Value"
        Me.Controls.Add(Me.DBIndexValueLabel)
        '
        'DBIndexLabel
        '
        Me.DBIndexLabel.Name = "DBIndexLabel"
        Me.DBIndexLabel.Location = New System.Drawing.Point(8, 996)
        Me.DBIndexLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBIndexLabel.TabIndex = 32
        Me.DBIndexLabel.Text = "DBIndex"
        Me.Controls.Add(Me.DBIndexLabel)
        '
        'DBPrimaryKeyLabel
        '
        Me.DBPrimaryKeyLabel.Name = "DBPrimaryKeyLabel"
        Me.DBPrimaryKeyLabel.Location = New System.Drawing.Point(8, 1022)
        Me.DBPrimaryKeyLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBPrimaryKeyLabel.TabIndex = 33
        Me.DBPrimaryKeyLabel.Text = "DBPrimary Key"
        Me.Controls.Add(Me.DBPrimaryKeyLabel)
        '
        'DBLengthValueLabel
        '
        Me.DBLengthValueLabel.Name = "DBLengthValueLabel"
        Me.DBLengthValueLabel.Location = New System.Drawing.Point(8, 1048)
        Me.DBLengthValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBLengthValueLabel.TabIndex = 34
        Me.DBLengthValueLabel.Text = "DBLength Value"
        Me.Controls.Add(Me.DBLengthValueLabel)
        '
        'DBLengthLabel
        '
        Me.DBLengthLabel.Name = "DBLengthLabel"
        Me.DBLengthLabel.Location = New System.Drawing.Point(8, 1074)
        Me.DBLengthLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBLengthLabel.TabIndex = 35
        Me.DBLengthLabel.Text = "DBLength"
        Me.Controls.Add(Me.DBLengthLabel)
        '
        'DBDataTypeValueLabel
        '
        Me.DBDataTypeValueLabel.Name = "DBDataTypeValueLabel"
        Me.DBDataTypeValueLabel.Location = New System.Drawing.Point(8, 1100)
        Me.DBDataTypeValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBDataTypeValueLabel.TabIndex = 36
        Me.DBDataTypeValueLabel.Text = "DBData Type Value"
        Me.Controls.Add(Me.DBDataTypeValueLabel)
        '
        'DBDataTypeLabel
        '
        Me.DBDataTypeLabel.Name = "DBDataTypeLabel"
        Me.DBDataTypeLabel.Location = New System.Drawing.Point(8, 1126)
        Me.DBDataTypeLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBDataTypeLabel.TabIndex = 37
        Me.DBDataTypeLabel.Text = "DBData Type"
        Me.Controls.Add(Me.DBDataTypeLabel)
        '
        'FieldsListBoxControl
        '
        Me.FieldsListBoxControl.Name = "FieldsListBoxControl"
        Me.FieldsListBoxControl.Location = New System.Drawing.Point(8, 1152)
        Me.FieldsListBoxControl.Size = New System.Drawing.Size(320, 96)
        Me.FieldsListBoxControl.TabIndex = 38
        Me.Controls.Add(Me.FieldsListBoxControl)
        '
        'DBPrimaryKeyValueLabel
        '
        Me.DBPrimaryKeyValueLabel.Name = "DBPrimaryKeyValueLabel"
        Me.DBPrimaryKeyValueLabel.Location = New System.Drawing.Point(8, 1254)
        Me.DBPrimaryKeyValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBPrimaryKeyValueLabel.TabIndex = 39
        Me.DBPrimaryKeyValueLabel.Text = "DBPrimary Key Value"
        Me.Controls.Add(Me.DBPrimaryKeyValueLabel)
        '
        'ForeignKeysPanelControl
        '
        Me.ForeignKeysPanelControl.Name = "ForeignKeysPanelControl"
        Me.ForeignKeysPanelControl.Location = New System.Drawing.Point(8, 1280)
        Me.ForeignKeysPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.ForeignKeysPanelControl.TabIndex = 40
        Me.Controls.Add(Me.ForeignKeysPanelControl)
        '
        'UIConstraintValueLabel
        '
        Me.UIConstraintValueLabel.Name = "UIConstraintValueLabel"
        Me.UIConstraintValueLabel.Location = New System.Drawing.Point(8, 1382)
        Me.UIConstraintValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIConstraintValueLabel.TabIndex = 41
        Me.UIConstraintValueLabel.Text = "UIConstraint Value"
        Me.Controls.Add(Me.UIConstraintValueLabel)
        '
        'UIConstraintLabel
        '
        Me.UIConstraintLabel.Name = "UIConstraintLabel"
        Me.UIConstraintLabel.Location = New System.Drawing.Point(8, 1408)
        Me.UIConstraintLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIConstraintLabel.TabIndex = 42
        Me.UIConstraintLabel.Text = "UIConstraint"
        Me.Controls.Add(Me.UIConstraintLabel)
        '
        'VirtualForeignKeysPanelControl
        '
        Me.VirtualForeignKeysPanelControl.Name = "VirtualForeignKeysPanelControl"
        Me.VirtualForeignKeysPanelControl.Location = New System.Drawing.Point(8, 1434)
        Me.VirtualForeignKeysPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.VirtualForeignKeysPanelControl.TabIndex = 43
        Me.Controls.Add(Me.VirtualForeignKeysPanelControl)
        '
        'FirstLabel
        '
        Me.FirstLabel.Name = "FirstLabel"
        Me.FirstLabel.Location = New System.Drawing.Point(8, 1536)
        Me.FirstLabel.Size = New System.Drawing.Size(320, 20)
        Me.FirstLabel.TabIndex = 44
        Me.FirstLabel.Text = "First"
        Me.Controls.Add(Me.FirstLabel)
        '
        'SecondLabel
        '
        Me.SecondLabel.Name = "SecondLabel"
        Me.SecondLabel.Location = New System.Drawing.Point(8, 1562)
        Me.SecondLabel.Size = New System.Drawing.Size(320, 20)
        Me.SecondLabel.TabIndex = 45
        Me.SecondLabel.Text = "Second"
        Me.Controls.Add(Me.SecondLabel)
        '
        'ThirdLabel
        '
        Me.ThirdLabel.Name = "ThirdLabel"
        Me.ThirdLabel.Location = New System.Drawing.Point(8, 1588)
        Me.ThirdLabel.Size = New System.Drawing.Size(320, 20)
        Me.ThirdLabel.TabIndex = 46
        Me.ThirdLabel.Text = "Third"
        Me.Controls.Add(Me.ThirdLabel)
        '
        'FourthLabel
        '
        Me.FourthLabel.Name = "FourthLabel"
        Me.FourthLabel.Location = New System.Drawing.Point(8, 1614)
        Me.FourthLabel.Size = New System.Drawing.Size(320, 20)
        Me.FourthLabel.TabIndex = 47
        Me.FourthLabel.Text = "Fourth"
        Me.Controls.Add(Me.FourthLabel)
        '
        'FifthLabel
        '
        Me.FifthLabel.Name = "FifthLabel"
        Me.FifthLabel.Location = New System.Drawing.Point(8, 1640)
        Me.FifthLabel.Size = New System.Drawing.Size(320, 20)
        Me.FifthLabel.TabIndex = 48
        Me.FifthLabel.Text = "Fifth"
        Me.Controls.Add(Me.FifthLabel)
        '
        'SixthLabel
        '
        Me.SixthLabel.Name = "SixthLabel"
        Me.SixthLabel.Location = New System.Drawing.Point(8, 1666)
        Me.SixthLabel.Size = New System.Drawing.Size(320, 20)
        Me.SixthLabel.TabIndex = 49
        Me.SixthLabel.Text = "Sixth"
        Me.Controls.Add(Me.SixthLabel)
        '
        'DBNameLabel
        '
        Me.DBNameLabel.Name = "DBNameLabel"
        Me.DBNameLabel.Location = New System.Drawing.Point(8, 1692)
        Me.DBNameLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBNameLabel.TabIndex = 50
        Me.DBNameLabel.Text = "DBName"
        Me.Controls.Add(Me.DBNameLabel)
        '
        'DBNameValueLabel
        '
        Me.DBNameValueLabel.Name = "DBNameValueLabel"
        Me.DBNameValueLabel.Location = New System.Drawing.Point(8, 1718)
        Me.DBNameValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBNameValueLabel.TabIndex = 51
        Me.DBNameValueLabel.Text = "DBName Value"
        Me.Controls.Add(Me.DBNameValueLabel)
        '
        'MainToolTipControl
        '
        Me.MainToolTipControl.Name = "MainToolTipControl"
        Me.MainToolTipControl.Location = New System.Drawing.Point(8, 1744)
        Me.MainToolTipControl.Size = New System.Drawing.Size(16, 16)
        Me.MainToolTipControl.TabIndex = 52
        Me.Controls.Add(Me.MainToolTipControl)
        '
        'IncludeCheckBoxControl
        '
        Me.IncludeCheckBoxControl.Name = "IncludeCheckBoxControl"
        Me.IncludeCheckBoxControl.Location = New System.Drawing.Point(8, 1766)
        Me.IncludeCheckBoxControl.Size = New System.Drawing.Size(320, 20)
        Me.IncludeCheckBoxControl.TabIndex = 53
        Me.IncludeCheckBoxControl.Text = "Include Check Box"
        Me.Controls.Add(Me.IncludeCheckBoxControl)
        '
        'UpgradeFootnoteLabel
        '
        Me.UpgradeFootnoteLabel.Name = "UpgradeFootnoteLabel"
        Me.UpgradeFootnoteLabel.Location = New System.Drawing.Point(8, 1792)
        Me.UpgradeFootnoteLabel.Size = New System.Drawing.Size(320, 20)
        Me.UpgradeFootnoteLabel.TabIndex = 54
        Me.UpgradeFootnoteLabel.Text = "Upgrade Footnote"
        Me.Controls.Add(Me.UpgradeFootnoteLabel)
        '
        'UIPanelControl
        '
        Me.UIPanelControl.Name = "UIPanelControl"
        Me.UIPanelControl.Location = New System.Drawing.Point(8, 1818)
        Me.UIPanelControl.Size = New System.Drawing.Size(320, 96)
        Me.UIPanelControl.TabIndex = 55
        Me.Controls.Add(Me.UIPanelControl)
        '
        'StatusMessageLabel
        '
        Me.StatusMessageLabel.Name = "StatusMessageLabel"
        Me.StatusMessageLabel.Location = New System.Drawing.Point(8, 1920)
        Me.StatusMessageLabel.Size = New System.Drawing.Size(320, 20)
        Me.StatusMessageLabel.TabIndex = 56
        Me.StatusMessageLabel.Text = "Status Message"
        Me.Controls.Add(Me.StatusMessageLabel)
        '
        'FieldsPanel
        '
        Me.FieldsPanel.Name = "FieldsPanel"
        Me.FieldsPanel.Location = New System.Drawing.Point(8, 1946)
        Me.FieldsPanel.Size = New System.Drawing.Size(320, 96)
        Me.FieldsPanel.TabIndex = 57
        Me.Controls.Add(Me.FieldsPanel)
        '
        'FieldContentsPanel
        '
        Me.FieldContentsPanel.Name = "FieldContentsPanel"
        Me.FieldContentsPanel.Location = New System.Drawing.Point(8, 2048)
        Me.FieldContentsPanel.Size = New System.Drawing.Size(320, 96)
        Me.FieldContentsPanel.TabIndex = 58
        Me.Controls.Add(Me.FieldContentsPanel)
        '
        'MainPanel
        '
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Location = New System.Drawing.Point(8, 2150)
        Me.MainPanel.Size = New System.Drawing.Size(320, 96)
        Me.MainPanel.TabIndex = 59
        Me.Controls.Add(Me.MainPanel)
        '
        'TopPanel
        '
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Location = New System.Drawing.Point(8, 2252)
        Me.TopPanel.Size = New System.Drawing.Size(320, 96)
        Me.TopPanel.TabIndex = 60
        Me.Controls.Add(Me.TopPanel)
        '
        'BottomPanel
        '
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Location = New System.Drawing.Point(8, 2354)
        Me.BottomPanel.Size = New System.Drawing.Size(320, 96)
        Me.BottomPanel.TabIndex = 61
        Me.Controls.Add(Me.BottomPanel)
        '
        'UIRequiredValueLabel
        '
        Me.UIRequiredValueLabel.Name = "UIRequiredValueLabel"
        Me.UIRequiredValueLabel.Location = New System.Drawing.Point(8, 2456)
        Me.UIRequiredValueLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIRequiredValueLabel.TabIndex = 62
        Me.UIRequiredValueLabel.Text = "UIRequired Value"
        Me.Controls.Add(Me.UIRequiredValueLabel)
        '
        'UIRequiredLabel
        '
        Me.UIRequiredLabel.Name = "UIRequiredLabel"
        Me.UIRequiredLabel.Location = New System.Drawing.Point(8, 2482)
        Me.UIRequiredLabel.Size = New System.Drawing.Size(320, 20)
        Me.UIRequiredLabel.TabIndex = 63
        Me.UIRequiredLabel.Text = "UIRequired"
        Me.Controls.Add(Me.UIRequiredLabel)
        '
        'ReturnToTreeButtonControl
        '
        Me.ReturnToTreeButtonControl.Name = "ReturnToTreeButtonControl"
        Me.ReturnToTreeButtonControl.Location = New System.Drawing.Point(8, 2508)
        Me.ReturnToTreeButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.ReturnToTreeButtonControl.TabIndex = 64
        Me.ReturnToTreeButtonControl.Text = "Return To Tree Button"
        Me.Controls.Add(Me.ReturnToTreeButtonControl)
        '
        'ReturnToTreeButton2Control
        '
        Me.ReturnToTreeButton2Control.Name = "ReturnToTreeButton2Control"
        Me.ReturnToTreeButton2Control.Location = New System.Drawing.Point(8, 2538)
        Me.ReturnToTreeButton2Control.Size = New System.Drawing.Size(90, 24)
        Me.ReturnToTreeButton2Control.TabIndex = 65
        Me.ReturnToTreeButton2Control.Text = "Return To Tree Button2"
        Me.Controls.Add(Me.ReturnToTreeButton2Control)
        '
        'DBPanel
        '
        Me.DBPanel.Name = "DBPanel"
        Me.DBPanel.Location = New System.Drawing.Point(8, 2568)
        Me.DBPanel.Size = New System.Drawing.Size(320, 96)
        Me.DBPanel.TabIndex = 66
        Me.Controls.Add(Me.DBPanel)
        '
        'UpdateableCheckBoxControl
        '
        Me.UpdateableCheckBoxControl.Name = "UpdateableCheckBoxControl"
        Me.UpdateableCheckBoxControl.Location = New System.Drawing.Point(8, 2670)
        Me.UpdateableCheckBoxControl.Size = New System.Drawing.Size(320, 20)
        Me.UpdateableCheckBoxControl.TabIndex = 67
        Me.UpdateableCheckBoxControl.Text = "Updateable Check Box"
        Me.Controls.Add(Me.UpdateableCheckBoxControl)
        '
        'FieldContentsTopPanel
        '
        Me.FieldContentsTopPanel.Name = "FieldContentsTopPanel"
        Me.FieldContentsTopPanel.Location = New System.Drawing.Point(8, 2696)
        Me.FieldContentsTopPanel.Size = New System.Drawing.Size(320, 96)
        Me.FieldContentsTopPanel.TabIndex = 68
        Me.Controls.Add(Me.FieldContentsTopPanel)
        '
        'FieldContentsSplitterControl
        '
        Me.FieldContentsSplitterControl.Name = "FieldContentsSplitterControl"
        Me.FieldContentsSplitterControl.Location = New System.Drawing.Point(8, 2798)
        Me.FieldContentsSplitterControl.Size = New System.Drawing.Size(320, 3)
        Me.FieldContentsSplitterControl.TabIndex = 69
        Me.Controls.Add(Me.FieldContentsSplitterControl)
        '
        'MainSplitterControl
        '
        Me.MainSplitterControl.Name = "MainSplitterControl"
        Me.MainSplitterControl.Location = New System.Drawing.Point(8, 2807)
        Me.MainSplitterControl.Size = New System.Drawing.Size(320, 3)
        Me.MainSplitterControl.TabIndex = 70
        Me.Controls.Add(Me.MainSplitterControl)
        '
        'DisplayPropertiesLabel
        '
        Me.DisplayPropertiesLabel.Name = "DisplayPropertiesLabel"
        Me.DisplayPropertiesLabel.Location = New System.Drawing.Point(8, 2816)
        Me.DisplayPropertiesLabel.Size = New System.Drawing.Size(320, 20)
        Me.DisplayPropertiesLabel.TabIndex = 71
        Me.DisplayPropertiesLabel.Text = "Display Properties"
        Me.Controls.Add(Me.DisplayPropertiesLabel)
        '
        'DatabaseSchemaLabel
        '
        Me.DatabaseSchemaLabel.Name = "DatabaseSchemaLabel"
        Me.DatabaseSchemaLabel.Location = New System.Drawing.Point(8, 2842)
        Me.DatabaseSchemaLabel.Size = New System.Drawing.Size(320, 20)
        Me.DatabaseSchemaLabel.TabIndex = 72
        Me.DatabaseSchemaLabel.Text = "Database Schema"
        Me.Controls.Add(Me.DatabaseSchemaLabel)
        '
        'DBUsesDBSequenceLabel
        '
        Me.DBUsesDBSequenceLabel.Name = "DBUsesDBSequenceLabel"
        Me.DBUsesDBSequenceLabel.Location = New System.Drawing.Point(8, 2868)
        Me.DBUsesDBSequenceLabel.Size = New System.Drawing.Size(320, 20)
        Me.DBUsesDBSequenceLabel.TabIndex = 73
        Me.DBUsesDBSequenceLabel.Text = "DBUses DBSequence"
        Me.Controls.Add(Me.DBUsesDBSequenceLabel)
        '
        'DBUsesDbSequenceComboBoxControl
        '
        Me.DBUsesDbSequenceComboBoxControl.Name = "DBUsesDbSequenceComboBoxControl"
        Me.DBUsesDbSequenceComboBoxControl.Location = New System.Drawing.Point(8, 2894)
        Me.DBUsesDbSequenceComboBoxControl.Size = New System.Drawing.Size(320, 21)
        Me.DBUsesDbSequenceComboBoxControl.TabIndex = 74
        Me.Controls.Add(Me.DBUsesDbSequenceComboBoxControl)
        '
        'QueryButton
        '
        Me.QueryButton.Name = "QueryButton"
        Me.QueryButton.Location = New System.Drawing.Point(8, 2921)
        Me.QueryButton.Size = New System.Drawing.Size(90, 24)
        Me.QueryButton.TabIndex = 75
        Me.QueryButton.Text = "Query"
        Me.Controls.Add(Me.QueryButton)
        '
        'RenameButtonControl
        '
        Me.RenameButtonControl.Name = "RenameButtonControl"
        Me.RenameButtonControl.Location = New System.Drawing.Point(8, 2951)
        Me.RenameButtonControl.Size = New System.Drawing.Size(90, 24)
        Me.RenameButtonControl.TabIndex = 76
        Me.RenameButtonControl.Text = "Rename Button"
        Me.Controls.Add(Me.RenameButtonControl)
        '
        'RenameToolTipControl
        '
        Me.RenameToolTipControl.Name = "RenameToolTipControl"
        Me.RenameToolTipControl.Location = New System.Drawing.Point(8, 2981)
        Me.RenameToolTipControl.Size = New System.Drawing.Size(16, 16)
        Me.RenameToolTipControl.TabIndex = 77
        Me.Controls.Add(Me.RenameToolTipControl)
        '
        'TableGroupBoxControl
        '
        Me.TableGroupBoxControl.Name = "TableGroupBoxControl"
        Me.TableGroupBoxControl.Location = New System.Drawing.Point(8, 3003)
        Me.TableGroupBoxControl.Size = New System.Drawing.Size(320, 96)
        Me.TableGroupBoxControl.TabIndex = 78
        Me.TableGroupBoxControl.Text = "Table Group Box"
        Me.Controls.Add(Me.TableGroupBoxControl)
        '
        'ParentControl
        '
        Me.ParentControl.Name = "ParentControl"
        Me.ParentControl.Location = New System.Drawing.Point(8, 3105)
        Me.ParentControl.Size = New System.Drawing.Size(320, 96)
        Me.ParentControl.TabIndex = 79
        Me.Controls.Add(Me.ParentControl)
        '
        'FieldPropertiesPanel
        '
        Me.ShortcutToWebPagePanelControl = New PageToolbarControl()
        Me.ShortcutToWebPagePanelControl.Name = "ShortcutToWebPagePanelControl"
        Me.ShortcutToWebPagePanelControl.Location = New System.Drawing.Point(8, 3207)
        Me.ShortcutToWebPagePanelControl.Size = New System.Drawing.Size(320, 96)
        Me.Controls.Add(Me.ShortcutToWebPagePanelControl)
        Me.AutoScroll = True
        Me.Size = New System.Drawing.Size(480, 640)
        Me.Name = "FieldPropertiesPanel"
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
