' Defines the serializable settings objects the designer keeps for field labels, field values,
' filters, grand totals and header or footer areas, plus plain holders for column details, parsed
' foreign keys and project settings. Nearly every property is a direct get and set over a field
' whose initializer supplies the default. Each control class has a CopyFrom that overlays a source
' instance onto this one, field by field, and leaves a value alone only when the source string is
' Nothing. FieldValueControl.InitializeFromPanel instead builds its state from a schema column and
' page definition, and resolves generated control names through the page. ProjectSettings derives
' its directory, name and output path from the source path on demand.
Imports System.ComponentModel
Imports System.IO

Namespace Designer
''' <summary>
''' Describes a label shown for a field. Strings start empty rather than Nothing, Index starts at 0,
''' Hyperlink at True and InsideItemTemplate at False, so a new instance can be copied or serialized
''' without null checks on its strings.
''' </summary>
<Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class FieldLabelControl
    
    Private fieldNameField As String = ""
    
    Private nameField As String = ""
    
    Private indexField As Integer = 0
    
    Private parentNameField As String = ""
    
    Private tableNameField As String = ""
    
    Private hyperlinkField As Boolean = True
    
    Private nestedPanelNameField As String = ""
    
	Private insideItemTemplateField As Boolean = False
    
    Public Property FieldName() As String
        Get
            Return Me.fieldNameField
        End Get
        Set(ByVal value As String)
            Me.fieldNameField = value
        End Set
    End Property
    
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property
    
    Public Property Index() As Integer
        Get
            Return Me.indexField
        End Get
        Set(ByVal value As Integer)
            Me.indexField = value
        End Set
    End Property
    
    Public Property ParentName() As String
        Get
            Return Me.parentNameField
        End Get
        Set(ByVal value As String)
            Me.parentNameField = value
        End Set
    End Property
    
    Public Property TableName() As String
        Get
            Return Me.tableNameField
        End Get
        Set(ByVal value As String)
            Me.tableNameField = value
        End Set
    End Property
    
    Public Property Hyperlink() As Boolean
        Get
            Return Me.hyperlinkField
        End Get
        Set(ByVal value As Boolean)
            Me.hyperlinkField = value
        End Set
    End Property

	Public Property NestedPanelName() As String
		Get
			Return Me.nestedPanelNameField
		End Get
		Set(ByVal value As String)
			Me.nestedPanelNameField = value
		End Set
	End Property
    
	Public Property InsideItemTemplate() As Boolean
		Get
			Return Me.insideItemTemplateField
		End Get
		Set(ByVal value As Boolean)
			Me.insideItemTemplateField = value
		End Set
	End Property

	''' <summary>
	''' Overlays src onto this label. A Nothing src is ignored, and each string is copied only when
	''' the source's value is not Nothing: a source string of Nothing keeps the target's value,
	''' while an empty string still overwrites it. FieldName, Hyperlink, Index, Name, ParentName and
	''' TableName are copied; NestedPanelName and InsideItemTemplate keep the target's own values.
	''' </summary>
	Friend Sub CopyFrom(ByVal src As FieldLabelControl)

		If IsNothing(src) Then Return

		Dim stringVal As String = src.FieldName
		If Not IsNothing(stringVal) Then
			Me.FieldName = stringVal
		End If

		Dim booleanVal As Boolean = src.Hyperlink
		' IsNothing boxes the Boolean and returns False for any boxed value type, so Hyperlink is
		' always copied; the same holds for Index below.
		If Not IsNothing(booleanVal) Then
			Me.Hyperlink = booleanVal
		End If

		Dim intVal As Integer = src.Index
		If Not IsNothing(intVal) Then
			Me.Index = intVal
		End If

		stringVal = src.Name
		If Not IsNothing(stringVal) Then
			Me.Name = stringVal
		End If

		stringVal = src.ParentName
		If Not IsNothing(stringVal) Then
			Me.ParentName = stringVal
		End If

		stringVal = src.TableName
		If Not IsNothing(stringVal) Then
			Me.TableName = stringVal
		End If
	End Sub

End Class


<Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.ComponentModel.DesignerCategoryAttribute("code")> _
Partial Public Class FieldValueControl
    
    ''' <summary>
    ''' Settings for the control that shows or edits a field's value. As on the label, most strings
    ''' start empty, but several start at the literal "default" and InsideItemTemplate starts True.
    ''' ImageField and QuickAddButton have no initializer and stay Nothing until assigned.
    ''' </summary>
    Private fieldNameField As String = ""
    
    Private nameField As String = ""
    
    Private indexField As Integer = 0
    
    Private parentNameField As String = ""
    
    Private tableNameField As String = ""
    
    Private fieldColumnTypeField As String = ""
    
    Private fieldValueStyleField As String = ""
    
    Private insideItemTemplateField As Boolean = True
    
    ''' <summary>
    ''' The literal "default" is also the starting value of popupDisplayField and
    ''' fieldMaxLengthField; FieldMaxLength is typed String, so it can hold this word.
    ''' </summary>
    Private defaultAlignmentField As String = "default"
    
	Private linkBtnRedirectURLField As String = ""

    ''' <summary>
    ''' When this is True, InitializeFromPanel sets the Name of quickAddButtonField, so the button
    ''' object must already be assigned by the time that step runs.
    ''' </summary>
    Private hasQuickAddButtonField As Boolean = False
    Private quickAddButtonField As ButtonControl
    ''' <summary>
    ''' Controls whether InitializeFromPanel assigns ImageField; while it is False, ImageField keeps
    ''' its Nothing starting value unless set elsewhere.
    ''' </summary>
    Private hasImageField As Boolean = False
    Private imageFieldField As String
    Private controlToUpdateField As String = ""
    Private popupDisplayField As String = "default"
    Private fieldMaxLengthField As String = "default"
    Private nestedPanelNameField As String = ""
	Private isWideFieldField As Boolean = False
	Private fileCompanionFldNameField As String = ""

    Public Property FieldName() As String
        Get
            Return Me.fieldNameField
        End Get
        Set(ByVal value As String)
            Me.fieldNameField = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Return Me.indexField
        End Get
        Set(ByVal value As Integer)
            Me.indexField = value
        End Set
    End Property

    Public Property ParentName() As String
        Get
            Return Me.parentNameField
        End Get
        Set(ByVal value As String)
            Me.parentNameField = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return Me.tableNameField
        End Get
        Set(ByVal value As String)
            Me.tableNameField = value
        End Set
    End Property

    Public Property FieldColumnType() As String
        Get
            Return Me.fieldColumnTypeField
        End Get
        Set(ByVal value As String)
            Me.fieldColumnTypeField = value
        End Set
    End Property

    Public Property FieldValueStyle() As String
        Get
            Return Me.fieldValueStyleField
        End Get
        Set(ByVal value As String)
            Me.fieldValueStyleField = value
        End Set
    End Property

    Public Property InsideItemTemplate() As Boolean
        Get
            Return Me.insideItemTemplateField
        End Get
        Set(ByVal value As Boolean)
            Me.insideItemTemplateField = value
        End Set
    End Property

    Public Property DefaultAlignment() As String
        Get
            Return Me.defaultAlignmentField
        End Get
        Set(ByVal value As String)
            Me.defaultAlignmentField = value
        End Set
    End Property

	Public Property LinkBtnRedirectURL() As String
		Get
			Return Me.linkBtnRedirectURLField
		End Get
		Set(ByVal value As String)
			Me.linkBtnRedirectURLField = value
		End Set
    End Property

    Public Property HasQuickAddButton() As Boolean
        Get
            Return Me.hasQuickAddButtonField
        End Get
        Set(ByVal value As Boolean)
            Me.hasQuickAddButtonField = value
        End Set
    End Property
    Public Property QuickAddButton() As ButtonControl
        Get
            Return Me.quickAddButtonField
        End Get
        Set(ByVal value As ButtonControl)
            Me.quickAddButtonField = value
        End Set
    End Property
    Public Property HasImage() As Boolean
        Get
            Return Me.hasImageField
        End Get
        Set(ByVal value As Boolean)
            Me.hasImageField = value
        End Set
    End Property

    Public Property ImageField() As String
        Get
            Return Me.imageFieldField
        End Get
        Set(ByVal value As String)
            Me.imageFieldField = value
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValueAttribute matches the field initializer, so serializers that honour it, such
    ''' as XmlSerializer, leave ControlToUpdate out while it is still empty. PopupDisplay,
    ''' FieldMaxLength, IsWideField and FileCompanionFldName use the same pairing.
    ''' </summary>
    <DefaultValueAttribute("")> _
    Public Property ControlToUpdate() As String
        Get
            Return Me.controlToUpdateField
        End Get
        Set(ByVal value As String)
            Me.controlToUpdateField = value
        End Set
    End Property

    <DefaultValueAttribute("default")> _
    Public Property PopupDisplay() As String
        Get
            Return Me.popupDisplayField
        End Get
        Set(ByVal value As String)
            Me.popupDisplayField = value
        End Set
    End Property

    <DefaultValueAttribute("default")> _
    Public Property FieldMaxLength() As String
        Get
            Return Me.fieldMaxLengthField
        End Get
        Set(ByVal value As String)
            Me.fieldMaxLengthField = value
        End Set
    End Property

	Public Property NestedPanelName() As String
		Get
			Return Me.nestedPanelNameField
		End Get
		Set(ByVal value As String)
			Me.nestedPanelNameField = value
		End Set
	End Property

	<DefaultValue(False)> _
	Public Property IsWideField() As Boolean
		Get
			Return Me.isWideFieldField
		End Get
		Set(ByVal value As Boolean)
			Me.isWideFieldField = value
		End Set
	End Property

	<DefaultValue("")> _
	Public Property FileCompanionFldName() As String
		Get
			Return Me.fileCompanionFldNameField
		End Get
		Set(ByVal value As String)
			Me.fileCompanionFldNameField = value
		End Set
	End Property

    ''' <summary>
    ''' Fills this control from a schema column on a panel, and the order of steps matters. Name is
    ''' resolved first. The column-based CopyFrom overload runs next with the same panel, template
    ''' control, ByRef list of already added fields and alignment flag. Only then are the quick-add
    ''' link and image names derived, and the link name is built from Name. reserveFieldControlName
    ''' applies only to the main Name; the derived names always pass True to ResolveText.
    ''' </summary>
    Friend Sub InitializeFromPanel(ByVal column As Schema.ColumnDefinition, _
                    ByVal gridObj As PanelControl, _
                    ByVal pageDef As PageDefinition, _
                    ByVal fieldValueControlNew As FieldValueControl, _
                    ByRef alreadyAddedFields As ArrayList, _
                    Optional ByVal initDefaultAlignment As Boolean = True, _
					Optional ByVal reserveFieldControlName As Boolean = True)

        ' if (e.g. we have a FK control) the field control to add is not the column itself (like for a dropdown),
        ' but an emulated field
        If Not (gridObj.ID = 4 AndAlso column.GetForeignKeys(False, Schema.ColumnInfo.ForeignKeyType.Explicit).Count > 0) Then
            ' Not reached when the panel's ID equals 4 and the column has at least one explicit
            ' foreign key; Name then keeps its current value into the CopyFrom call and the
            ' quick-add name below. Otherwise GetVbName turns the column's field name into a VB
            ' identifier, which the page then resolves.
            Name = pageDef.ResolveText(BaseClasses.Data.BaseColumn.GetVbName(column.FieldName), reserveFieldControlName)
        End If
        ' HasQuickAddButton and HasImage are read only after this call returns.
        CopyFrom(column, gridObj, fieldValueControlNew, alreadyAddedFields, initDefaultAlignment)
        If HasQuickAddButton Then
            ' The link name extends the resolved control name: a Name of CustomerId yields
            ' CustomerIdAddRecordLink before ResolveText. QuickAddButton must not be Nothing here.
            Me.QuickAddButton.Name = pageDef.ResolveText(Name & "AddRecordLink", True)
        End If

        ' an image field may be shown in addition to the control of the lookup field
        If Me.HasImage Then
            ' The image name starts from the column's raw field name, not from Name: a FieldName
            ' of Photo gives PhotoImage, which goes through GetVbName and then ResolveText.
            Me.ImageField = pageDef.ResolveText(BaseClasses.Data.BaseColumn.GetVbName(column.FieldName & "Image"), True)
        End If
    End Sub

	''' <summary>
	''' Overlays src onto this control under the same rules as the label version: a Nothing src is
	''' ignored and Nothing strings are skipped. Twelve settings are copied, from DefaultAlignment
	''' through FieldMaxLength. The quick-add flag and button, image flag and field,
	''' ControlToUpdate, NestedPanelName, IsWideField and FileCompanionFldName stay as they are on
	''' the target.
	''' </summary>
	Friend Sub CopyFrom(ByVal src As FieldValueControl)

		If IsNothing(src) Then Return

		Dim stringVal As String = src.DefaultAlignment
		If Not IsNothing(stringVal) Then
			Me.DefaultAlignment = stringVal
		End If

		stringVal = src.FieldColumnType
		If Not IsNothing(stringVal) Then
			Me.FieldColumnType = stringVal
		End If

		stringVal = src.FieldName
		If Not IsNothing(stringVal) Then
			Me.FieldName = stringVal
		End If

		stringVal = src.FieldValueStyle
		If Not IsNothing(stringVal) Then
			Me.FieldValueStyle = stringVal
		End If

		Dim intVal As Integer = src.Index
		If Not IsNothing(intVal) Then
			Me.Index = intVal
		End If

		' The Boolean here and the Integer above are boxed for IsNothing, which returns False, so
		' Index and InsideItemTemplate are always overwritten, including when a source's True
		' default replaces a False target.
		Dim booleanVal As Boolean = src.InsideItemTemplate
		If Not IsNothing(booleanVal) Then
			Me.InsideItemTemplate = booleanVal
		End If

		stringVal = src.LinkBtnRedirectURL
		If Not IsNothing(stringVal) Then
			Me.LinkBtnRedirectURL = stringVal
		End If

		stringVal = src.Name
		If Not IsNothing(stringVal) Then
			Me.Name = stringVal
		End If

		stringVal = src.ParentName
		If Not IsNothing(stringVal) Then
			Me.ParentName = stringVal
		End If

		stringVal = src.TableName
		If Not IsNothing(stringVal) Then
			Me.TableName = stringVal
		End If

		stringVal = src.PopupDisplay
		If Not IsNothing(stringVal) Then
			Me.PopupDisplay = stringVal
		End If

		stringVal = src.FieldMaxLength
		If Not IsNothing(stringVal) Then
			Me.FieldMaxLength = stringVal
		End If

	End Sub

  End Class


''' <summary>
''' Settings for a filter control bound to a field. A new instance starts as a field filter drawn as
''' a drop-down list, with operator "=", single list-box mode and no range. Format has no
''' initializer and starts at the default of FilterFormatType.
''' </summary>
<Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class FilterControl

    Private fieldNameField As String = ""

    Private nameField As String = ""

    Private indexField As Integer = 0

    Private parentNameField As String = ""

    Private tableNameField As String = ""

    Private aboveColumnFilterButtonNameField As String = ""

    Private filterLabelField As String = ""

    Private filterTypeField As String = "FieldFilter"

    Private filterStyleField As String = "DropDownList"

    Private formatField As FilterFormatType

    ''' <summary>
    ''' FromFilterName, RangeFilterText and ToFilterName sit alongside IsRangeFilter and start
    ''' empty; this class does not check them against each other or against the range flag.
    ''' </summary>
    Private fromFilterNameField As String = ""

    Private rangeFilterTextField As String = ""

    Private toFilterNameField As String = ""

    Private isRangeFilterField As Boolean = False

    Private operatorField As String = "="

    Private listBoxModeField As String = "Single"

    Public Property FieldName() As String
        Get
            Return Me.fieldNameField
        End Get
        Set(ByVal value As String)
            Me.fieldNameField = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property Index() As Integer
        Get
            Return Me.indexField
        End Get
        Set(ByVal value As Integer)
            Me.indexField = value
        End Set
    End Property

    Public Property ParentName() As String
        Get
            Return Me.parentNameField
        End Get
        Set(ByVal value As String)
            Me.parentNameField = value
        End Set
    End Property

    Public Property TableName() As String
        Get
            Return Me.tableNameField
        End Get
        Set(ByVal value As String)
            Me.tableNameField = value
        End Set
    End Property

    Public Property AboveColumnFilterButtonName() As String
        Get
            Return Me.aboveColumnFilterButtonNameField
        End Get
        Set(ByVal value As String)
            Me.aboveColumnFilterButtonNameField = value
        End Set
    End Property

    Public Property FilterLabel() As String
        Get
            Return Me.filterLabelField
        End Get
        Set(ByVal value As String)
            Me.filterLabelField = value
        End Set
    End Property

    Public Property FilterType() As String
        Get
            Return Me.filterTypeField
        End Get
        Set(ByVal value As String)
            Me.filterTypeField = value
        End Set
    End Property

    Public Property FilterStyle() As String
        Get
            Return Me.filterStyleField
        End Get
        Set(ByVal value As String)
            Me.filterStyleField = value
        End Set
    End Property

    Public Property Format() As FilterFormatType
        Get
            Return Me.formatField
        End Get
        Set(ByVal value As FilterFormatType)
            Me.formatField = value
        End Set
    End Property

    Public Property FromFilterName() As String
        Get
            Return Me.fromFilterNameField
        End Get
        Set(ByVal value As String)
            Me.fromFilterNameField = value
        End Set
    End Property

    Public Property RangeFilterText() As String
        Get
            Return Me.rangeFilterTextField
        End Get
        Set(ByVal value As String)
            Me.rangeFilterTextField = value
        End Set
    End Property

    Public Property ToFilterName() As String
        Get
            Return Me.toFilterNameField
        End Get
        Set(ByVal value As String)
            Me.toFilterNameField = value
        End Set
    End Property

    Public Property IsRangeFilter() As Boolean
        Get
            Return Me.isRangeFilterField
        End Get
        Set(ByVal value As Boolean)
            Me.isRangeFilterField = value
        End Set
    End Property

    ''' <summary>
    ''' The brackets are needed because Operator is a reserved word in Visual Basic.
    ''' </summary>
    Public Property [Operator]() As String
        Get
            Return Me.operatorField
        End Get
        Set(ByVal value As String)
            Me.operatorField = value
        End Set
    End Property

    Public Property ListBoxMode() As String
        Get
            Return Me.listBoxModeField
        End Get
        Set(ByVal value As String)
            Me.listBoxModeField = value
        End Set
    End Property

    ''' <summary>
    ''' Overlays src onto this filter: a Nothing src is ignored and Nothing strings are skipped.
    ''' Fourteen settings are copied; Operator and ListBoxMode are not, so a copy keeps the target's
    ''' own operator and list-box mode.
    ''' </summary>
    Friend Sub CopyFrom(ByVal src As FilterControl)

        If IsNothing(src) Then Return

        Dim stringVal As String = src.AboveColumnFilterButtonName
        If Not IsNothing(stringVal) Then
            Me.AboveColumnFilterButtonName = stringVal
        End If

        stringVal = src.FieldName
        If Not IsNothing(stringVal) Then
            Me.FieldName = stringVal
        End If

        stringVal = src.FilterLabel
        If Not IsNothing(stringVal) Then
            Me.FilterLabel = stringVal
        End If

        stringVal = src.FilterStyle
        If Not IsNothing(stringVal) Then
            Me.FilterStyle = stringVal
        End If

        stringVal = src.FilterType
        If Not IsNothing(stringVal) Then
            Me.FilterType = stringVal
        End If

        Dim filterTypeVal As FilterFormatType = src.Format
        ' Format is copied unless IsNothing reports it as Nothing; for a value type that never
        ' happens, so the copy is then unconditional.
        If Not IsNothing(filterTypeVal) Then
            Me.Format = filterTypeVal
        End If

        stringVal = src.FromFilterName
        If Not IsNothing(stringVal) Then
            Me.FromFilterName = stringVal
        End If

        Dim intVal As Integer = src.Index
        If Not IsNothing(intVal) Then
            Me.Index = intVal
        End If

        ' IsRangeFilter, like Index above, is a boxed value type for IsNothing, so both are always
        ' copied.
        Dim booleanVal As Boolean = src.IsRangeFilter
        If Not IsNothing(booleanVal) Then
            Me.IsRangeFilter = booleanVal
        End If

        stringVal = src.Name
        If Not IsNothing(stringVal) Then
            Me.Name = stringVal
        End If

        stringVal = src.ParentName
        If Not IsNothing(stringVal) Then
            Me.ParentName = stringVal
        End If

        stringVal = src.RangeFilterText
        If Not IsNothing(stringVal) Then
            Me.RangeFilterText = stringVal
        End If

        stringVal = src.TableName
        If Not IsNothing(stringVal) Then
            Me.TableName = stringVal
        End If

        stringVal = src.ToFilterName
        If Not IsNothing(stringVal) Then
            Me.ToFilterName = stringVal
        End If

    End Sub

 End Class


''' <summary>
''' Plain holder for one column's names, caption, description, alias and table type. The backing
''' fields are Friend too, so assembly code can bypass the properties, and the strings start as
''' Nothing, not empty. This is Designer.ColumnInfo, distinct from the Schema.ColumnInfo whose
''' ForeignKeyType is used elsewhere in this file.
''' </summary>
Friend Class ColumnInfo
    Friend _columnName As String
    Friend _displayName As String
    Friend _caption As String
    Friend _description As String
    Friend _alias As String
    Friend _tableType As TableDefinition2.TABLETYPES

    Friend Property ColumnName() As String
        Get
            Return Me._columnName
        End Get
        Set(ByVal value As String)
            Me._columnName = value
        End Set
    End Property

    Friend Property DisplayName() As String
        Get
            Return Me._displayName
        End Get
        Set(ByVal value As String)
            Me._displayName = value
        End Set
    End Property

    Friend Property Caption() As String
        Get
            Return Me._caption
        End Get
        Set(ByVal value As String)
            Me._caption = value
        End Set
    End Property

    Friend Property Description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            Me._description = value
        End Set
    End Property

    Friend Property [Alias]() As String
        Get
            Return Me._alias
        End Get
        Set(ByVal value As String)
            Me._alias = value
        End Set
    End Property

    Friend Property TableType() As TableDefinition2.TABLETYPES
        Get
            Return Me._tableType
        End Get
        Set(ByVal value As TableDefinition2.TABLETYPES)
            Me._tableType = value
        End Set
    End Property
End Class


''' <summary>
''' Names the field, control and table of a grand total; all three start empty.
''' </summary>
<Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class GrandTotalControl

	Private fieldNameField As String = ""

	Private nameField As String = ""

	Private tableNameField As String = ""

	Public Property FieldName() As String
		Get
			Return Me.fieldNameField
		End Get
		Set(ByVal value As String)
			Me.fieldNameField = value
		End Set
	End Property

	Public Property Name() As String
		Get
			Return Me.nameField
		End Get
		Set(ByVal value As String)
			Me.nameField = value
		End Set
	End Property

	Public Property TableName() As String
		Get
			Return Me.tableNameField
		End Get
		Set(ByVal value As String)
			Me.tableNameField = value
		End Set
	End Property

	''' <summary>
	''' Copies all three settings from src, skipping any that are Nothing, and does nothing when src
	''' itself is Nothing.
	''' </summary>
	Friend Sub CopyFrom(ByVal src As GrandTotalControl)

		If IsNothing(src) Then Return

		Dim stringVal As String = src.FieldName
		If Not IsNothing(stringVal) Then
			Me.FieldName = stringVal
		End If

		stringVal = src.Name
		If Not IsNothing(stringVal) Then
			Me.Name = stringVal
		End If

		stringVal = src.TableName
		If Not IsNothing(stringVal) Then
			Me.TableName = stringVal
		End If

	End Sub

End Class


''' <summary>
''' Holds the parsed parts of one foreign key: whether it is enabled, its target, its kind, a value,
''' a label and text. The Friend fields have no initializers, so the strings and the object start as
''' Nothing, the flag as False and the kind at its enum default.
''' </summary>
Friend Class ForeignKeyInfo
	Friend _isEnabled As Boolean
	Friend _target As String
	Friend _kind As Schema.ColumnInfo.ForeignKeyType
	''' <summary>
	''' Stored as Object although Value only accepts and returns String. Reading Value converts with
	''' CStr, so anything placed straight into this field must be convertible by CStr, or the read
	''' throws InvalidCastException.
	''' </summary>
	Friend _rawValue As Object
	Friend _label As String
	Friend _text As String
#Region " Parsed FK Properites "

	Friend Property IsEnabled() As Boolean
		Get
			Return Me._isEnabled
		End Get
		Set(ByVal value As Boolean)
			Me._isEnabled = value
		End Set
	End Property

	Friend Property Target() As String
		Get
			Return Me._target
		End Get
		Set(ByVal value As String)
			Me._target = value
		End Set
	End Property

	Friend Property Kind() As Schema.ColumnInfo.ForeignKeyType
		Get
			Return Me._kind
		End Get
		Set(ByVal value As Schema.ColumnInfo.ForeignKeyType)
			Me._kind = value
		End Set
	End Property

	Friend Property Value() As String
		Get
			Return CStr(Me._rawValue)
		End Get
		Set(ByVal value As String)
			Me._rawValue = value
		End Set
	End Property

	Friend Property Label() As String
		Get
			Return Me._label
		End Get
		Set(ByVal value As String)
			Me._label = value
		End Set
	End Property

	Friend Property Text() As String
		Get
			Return Me._text
		End Get
		Set(ByVal value As String)
			Me._text = value
		End Set
	End Property

#End Region

End Class


''' <summary>
''' Name and layout of a header or footer area, filled either by CopyFrom or by LoadHeader and
''' LoadFooter from a component definition.
''' </summary>
<Serializable(), System.Diagnostics.DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class HeaderFooterControl

	Private nameField As String = ""

	Private layoutField As String = ""

	Public Property Name() As String
		Get
			Return Me.nameField
		End Get
		Set(ByVal value As String)
			Me.nameField = value
		End Set
	End Property

	Public Property Layout() As String
		Get
			Return Me.layoutField
		End Get
		Set(ByVal value As String)
			Me.layoutField = value
		End Set
	End Property

	''' <summary>
	''' Copies Layout, then Name, from src, each only when not Nothing; a Nothing src changes
	''' nothing.
	''' </summary>
	Friend Sub CopyFrom(ByVal src As HeaderFooterControl)

		If IsNothing(src) Then Return

		Dim stringVal As String = src.Layout
		If Not IsNothing(stringVal) Then
			Me.Layout = stringVal
		End If		

		stringVal = src.Name
		If Not IsNothing(stringVal) Then
			Me.Name = stringVal
		End If

	End Sub

    ''' <summary>
    ''' Clears Name to an empty string, then scans the definition's compositors for the first whose
    ''' Type attribute equals Header, ignoring case, and takes its Name and Layout. When compDef is
    ''' Nothing or no compositor matches, Name stays empty and Layout keeps its earlier value, so
    ''' Name is the reliable sign of whether a header was found.
    ''' </summary>
    Public Sub LoadHeader(ByVal compDef As ComponentDefinitions.ComponentDefinition)

		Name = ""

		If Not IsNothing(compDef) Then

			Dim compositor As ComponentDefinitions.ComponentAttributeGroup
			For Each compositor In compDef.GetCompositors
				' AndAlso stops before GetAttribute when the compositor has no Type attribute, so
				' such compositors are skipped rather than read.
				If compositor.IsAttributePresent("Type") AndAlso compositor.GetAttribute("Type").Equals("Header", StringComparison.InvariantCultureIgnoreCase) Then
					Name = compositor.GetAttribute("Name")
					Layout = compositor.GetAttribute("Layout")
					' Exit For keeps the first match; any later Header compositor is ignored.
					Exit For
				End If
			Next
        End If

    End Sub
    ''' <summary>
    ''' Same search as LoadHeader with Footer as the Type, including the reset of Name and the
    ''' untouched Layout when nothing matches.
    ''' </summary>
    Public Sub LoadFooter(ByVal compDef As ComponentDefinitions.ComponentDefinition)

        Name = ""

        If Not IsNothing(compDef) Then

            Dim compositor As ComponentDefinitions.ComponentAttributeGroup
            For Each compositor In compDef.GetCompositors
                If compositor.IsAttributePresent("Type") AndAlso compositor.GetAttribute("Type").Equals("Footer", StringComparison.InvariantCultureIgnoreCase) Then
                    Name = compositor.GetAttribute("Name")
                    Layout = compositor.GetAttribute("Layout")
                    Exit For
                End If
            Next
        End If

    End Sub

End Class


''' <summary>
''' In-memory project settings. IsLoaded starts True and IsDirty False, and none of the setters
''' change IsDirty. ProjectDirectory and ProjectName are filled lazily from SourcePath, and
''' OutputPath follows SourcePath until it is given a different value.
''' </summary>
Friend Class ProjectSettings

	Friend Const TextFieldName As String = "Text"
	Friend Const ValueFieldName As String = "Value"

	Friend _isLoaded As Boolean = True
	Friend _isDirty As Boolean = False
	Friend _contentPath As String = ""
	Friend _titleText As String = ""
	Friend _projectDirectory As String = ""
	Friend _projectName As String = ""
	''' <summary>
	''' Both paths start as Nothing, which the OutputPath getter treats as unset. Both setters turn
	''' Nothing into an empty string, so after any assignment neither field is Nothing again.
	''' </summary>
	Friend _sourcePathValue As String
	Friend _outputPathValue As String
	Friend _prefixValue As String = ""
	Friend _suffixValue As String = ""
	Friend _culture As String = ""
	Friend _isVisible As Boolean = True
	Friend _author As String
	Friend _revision As String
	Friend _comment As String
	Friend _isReadOnly As Boolean = False
	Friend _isDebug As Boolean = False

	''' <summary>
	''' Not stored; SharedUtils is asked again on every read.
	''' </summary>
	Friend ReadOnly Property AppDirectory() As String
		Get
			Return SharedUtils.GetApplicationDirectory()
		End Get
	End Property

	Friend Property IsLoaded() As Boolean
		Get
			Return Me._isLoaded
		End Get
		Set(ByVal value As Boolean)
			Me._isLoaded = value
		End Set
	End Property

	Friend Property IsDirty() As Boolean
		Get
			Return Me._isDirty
		End Get
		Set(ByVal value As Boolean)
			Me._isDirty = value
		End Set
	End Property

	''' <summary>
	''' Has no setter, so _contentPath changes only through the Friend field and stays empty
	''' otherwise.
	''' </summary>
	Friend ReadOnly Property ContentPath() As String
		Get
			Return Me._contentPath
		End Get
	End Property

	Friend Property TitleText() As String
		Get
			Return Me._titleText
		End Get
		Set(ByVal value As String)
			Me._titleText = value
		End Set
	End Property

	''' <summary>
	''' When nothing is stored, the first read computes the name of the folder holding SourcePath:
	''' C:\Work\Shop\Shop.proj gives Shop. The result is cached, so a later SourcePath change shows
	''' only after this value is set to empty or Nothing. With no source path it returns the stored
	''' Nothing or empty value.
	''' </summary>
	Friend Property ProjectDirectory() As String
		Get
			If Me._projectDirectory Is Nothing OrElse Me._projectDirectory = "" Then
				If Me._sourcePathValue IsNot Nothing AndAlso Me._sourcePathValue <> "" Then
					Me._projectDirectory = Path.GetFileName(Path.GetDirectoryName(Me.SourcePath))
				End If
			End If
			Return Me._projectDirectory
		End Get
		Set(ByVal value As String)
			Me._projectDirectory = value
		End Set
	End Property

	''' <summary>
	''' Uses the same lazy, cached pattern as ProjectDirectory, taking the file name without its
	''' extension: C:\Work\Shop\Shop.proj gives Shop, and Orders.v2.proj gives Orders.v2.
	''' </summary>
	Friend Property ProjectName() As String
		Get
			If Me._projectName Is Nothing OrElse Me._projectName = "" Then
				If Me._sourcePathValue IsNot Nothing AndAlso Me._sourcePathValue <> "" Then
					Me._projectName = Path.GetFileNameWithoutExtension(Me.SourcePath)
				End If
			End If
			Return Me._projectName
		End Get
		Set(ByVal value As String)
			Me._projectName = value
		End Set
	End Property

	Friend Property SourcePath() As String
		Get
			Return Me._sourcePathValue
		End Get
		Set(ByVal value As String)
			' Nothing is stored as an empty string, both here and for the output path.
			Dim newValue As String = ""
			If value IsNot Nothing Then
				newValue = value
			End If
			' Compared before the new value is stored, so the test sees the old source path.
			' OutputPath is Nothing only when both paths are unset, because its getter falls back
			' to SourcePath. Example: with source A and output A, setting source to B makes the
			' output B; with output set to D, the output stays D.
			If Me.OutputPath Is Nothing OrElse Me.SourcePath = Me.OutputPath Then
				Me.OutputPath = newValue
			End If
			Me._sourcePathValue = newValue
		End Set
	End Property

	Friend Property OutputPath() As String
		Get
			' Nothing means the output path was never assigned, so it mirrors SourcePath.
			' Assigning Nothing through the setter stores an empty string instead, which ends this
			' fallback.
			If Me._outputPathValue Is Nothing Then
				Return Me.SourcePath
			End If
			Return Me._outputPathValue
		End Get
		Set(ByVal value As String)
			Dim newValue As String = ""
			If value IsNot Nothing Then
				newValue = value
			End If
			Me._outputPathValue = newValue
		End Set
	End Property

	Friend Property Prefix() As String
		Get
			Return Me._prefixValue
		End Get
		Set(ByVal value As String)
			Me._prefixValue = value
		End Set
	End Property

	Friend Property Suffix() As String
		Get
			Return Me._suffixValue
		End Get
		Set(ByVal value As String)
			Me._suffixValue = value
		End Set
	End Property

	Friend Property Culture() As String
		Get
			Return Me._culture
		End Get
		Set(ByVal value As String)
			Me._culture = value
		End Set
	End Property

	Friend Property IsVisible() As Boolean
		Get
			Return Me._isVisible
		End Get
		Set(ByVal value As Boolean)
			Me._isVisible = value
		End Set
	End Property

	Friend Property Author() As String
		Get
			Return Me._author
		End Get
		Set(ByVal value As String)
			Me._author = value
		End Set
	End Property

	Friend Property Revision() As String
		Get
			Return Me._revision
		End Get
		Set(ByVal value As String)
			Me._revision = value
		End Set
	End Property

	Friend Property Comment() As String
		Get
			Return Me._comment
		End Get
		Set(ByVal value As String)
			Me._comment = value
		End Set
	End Property

	Friend Property IsReadOnly() As Boolean
		Get
			Return Me._isReadOnly
		End Get
		Set(ByVal value As Boolean)
			Me._isReadOnly = value
		End Set
	End Property

	Friend Property IsDebug() As Boolean
		Get
			Return Me._isDebug
		End Get
		Set(ByVal value As Boolean)
			Me._isDebug = value
		End Set
	End Property

End Class
End Namespace
