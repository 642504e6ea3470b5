Option Strict On
Option Explicit On 

Namespace Designer

''' <summary>
''' Per-field display and editing settings for one database column. Most settings come as a value, a
''' Visible flag and an Enabled flag. Every Boolean field starts False and Justification starts as
''' Right, so each flag of a new instance is off until set.
''' </summary>
<Serializable()> _
Friend Class TableProperties
    Implements ICloneable

    ''' <summary>
    ''' Right is listed first, so its value is 0 and an unset Justification reads as Right.
    ''' Inserting or reordering members changes which choice a stored number maps to in serialized
    ''' data.
    ''' </summary>
    Friend Enum JustificationChoices
        ''' <summary>
        ''' Left is 1 and Center is 2, so a stored 1 reads back as Left. The Justification setter
        ''' does not check its value, so an Integer cast with CType to this enum, such as 5, is
        ''' stored even though it names no member.
        ''' </summary>
        Right
        Left
        Center
    End Enum

    ''' <summary>
    ''' Each string field starts as Nothing, not as an empty string, until its setter runs.
    ''' </summary>
    Private _FieldName As String
    ''' <summary>
    ''' No fallback is kept here: if DisplayName is never set, it returns Nothing rather than
    ''' FieldName.
    ''' </summary>
    Private _DisplayName As String
    ''' <summary>
    ''' ShowField through Filter each pair with a flag of the same stem in the Visible block and in
    ''' the Enabled block, such as ShowField, ShowFieldVisible and ShowFieldEnabled.
    ''' </summary>
    Private _ShowField As Boolean
    Private _ShowLabel As Boolean
    Private _ShowNull As Boolean
    Private _Editable As Boolean
    Private _Required As Boolean
    Private _Sortable As Boolean
    Private _Categorize As Boolean
    Private _Searchable As Boolean
    Private _Filter As Boolean
    Private _Justification As JustificationChoices
    ''' <summary>
    ''' Held by reference. Clone shares this object and the list below with the copy.
    ''' </summary>
    Private _DisplayForeignKeyAsValue As ForeignKeyInfo
    ''' <summary>
    ''' Untyped list, and nothing here checks what it holds.
    ''' </summary>
    Private _DisplayForeignKeyAsValueList As ArrayList
    ''' <summary>
    ''' This flag is separate from _DisplayForeignKeyAsVisible, and setting one never changes the
    ''' other.
    ''' </summary>
    Private _DisplayForeignKeyAsValueListVisible As Boolean
    ''' <summary>
    ''' Starts at 0. It is not checked here against the size of DisplayForeignKeyAsValueList, so an
    ''' empty or shorter list does not prevent an out-of-range index.
    ''' </summary>
    Private _DisplayForeignKeySelectedValueIndex As Integer
    ''' <summary>
    ''' PageTotal and GrandTotal are independent, so setting GrandTotal leaves PageTotal as it was.
    ''' </summary>
    Private _PageTotal As Boolean
    Private _GrandTotal As Boolean
    ''' <summary>
    ''' There are fifteen Visible flags: one for each setting with a caption below, plus
    ''' DisplayForeignKeyAs. The foreign-key value list and the selected index have no Visible or
    ''' Enabled pair.
    ''' </summary>
    Private _FieldNameVisible As Boolean
    Private _DisplayNameVisible As Boolean
    Private _ShowFieldVisible As Boolean
    Private _ShowLabelVisible As Boolean
    Private _ShowNullVisible As Boolean
    Private _EditableVisible As Boolean
    Private _RequiredVisible As Boolean
    Private _SortableVisible As Boolean
    Private _CategorizeVisible As Boolean
    Private _SearchableVisible As Boolean
    Private _FilterVisible As Boolean
    Private _JustificationVisible As Boolean
    ''' <summary>
    ''' The stem here is DisplayForeignKeyAs, without Value. It covers the setting held in
    ''' _DisplayForeignKeyAsValue.
    ''' </summary>
    Private _DisplayForeignKeyAsVisible As Boolean
    Private _PageTotalVisible As Boolean
    Private _GrandTotalVisible As Boolean
    ''' <summary>
    ''' The Enabled flags repeat the fifteen stems of the Visible block. No code here links the two,
    ''' so a setting can be Enabled True while Visible is False.
    ''' </summary>
    Private _FieldNameEnabled As Boolean
    Private _DisplayNameEnabled As Boolean
    Private _ShowFieldEnabled As Boolean
    Private _ShowLabelEnabled As Boolean
    Private _ShowNullEnabled As Boolean
    Private _EditableEnabled As Boolean
    Private _RequiredEnabled As Boolean
    Private _SortableEnabled As Boolean
    Private _CategorizeEnabled As Boolean
    Private _SearchableEnabled As Boolean
    Private _FilterEnabled As Boolean
    Private _JustificationEnabled As Boolean
    Private _DisplayForeignKeyAsEnabled As Boolean
    Private _PageTotalEnabled As Boolean
    Private _GrandTotalEnabled As Boolean

    ''' <summary>
    ''' Captions paired with the settings of the same name. No caption is defined for
    ''' DisplayForeignKeyAsValue.
    ''' </summary>
    Friend Const FieldNameHeader As String = "Database Field Name"
    Friend Const DisplayNameHeader As String = "Display Name"
    Friend Const ShowFieldHeader As String = "Show Field"
    Friend Const ShowLabelHeader As String = "Show Label"
    Friend Const ShowNullHeader As String = "Show Null"
    Friend Const EditableHeader As String = "Editable"
    Friend Const RequiredHeader As String = "Required"
    Friend Const SortableHeader As String = "Sortable"
    Friend Const CategorizeHeader As String = "Categorize"
    Friend Const SearchableHeader As String = "Searchable"
    Friend Const FilterHeader As String = "Filter"
    Friend Const JustificationHeader As String = "Justification"
    ''' <summary>
    ''' The caption text differs from the property name, for example "Page Total" against PageTotal.
    ''' A caption cannot be used as a property name when looking a setting up by name.
    ''' </summary>
    Friend Const PageTotalHeader As String = "Page Total"
    Friend Const GrandTotalHeader As String = "Grand Total"

    ''' <summary>
    ''' Every property in this class stores and returns its field as given. None checks its value or
    ''' raises a change event, so a new value is seen only by code that reads it again.
    ''' </summary>
    Friend Property FieldName() As String
        Get
            Return _FieldName
        End Get
        Set(ByVal Value As String)
            ' Nothing and empty strings are both accepted, and duplicates across instances are not
            ' detected.
            _FieldName = Value
        End Set
    End Property

    Friend Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set(ByVal Value As String)
            _DisplayName = Value
        End Set
    End Property

    Friend Property ShowField() As Boolean
        Get
            Return _ShowField
        End Get
        Set(ByVal Value As Boolean)
            _ShowField = Value
        End Set
    End Property

    Friend Property ShowLabel() As Boolean
        Get
            Return _ShowLabel
        End Get
        Set(ByVal Value As Boolean)
            _ShowLabel = Value
        End Set
    End Property

    Friend Property ShowNull() As Boolean
        Get
            Return _ShowNull
        End Get
        Set(ByVal Value As Boolean)
            _ShowNull = Value
        End Set
    End Property

    Friend Property Editable() As Boolean
        Get
            Return _Editable
        End Get
        Set(ByVal Value As Boolean)
            _Editable = Value
        End Set
    End Property

    Friend Property Required() As Boolean
        Get
            Return _Required
        End Get
        Set(ByVal Value As Boolean)
            _Required = Value
        End Set
    End Property

    Friend Property Sortable() As Boolean
        Get
            Return _Sortable
        End Get
        Set(ByVal Value As Boolean)
            _Sortable = Value
        End Set
    End Property

    Friend Property Categorize() As Boolean
        Get
            Return _Categorize
        End Get
        Set(ByVal Value As Boolean)
            _Categorize = Value
        End Set
    End Property

    Friend Property Searchable() As Boolean
        Get
            Return _Searchable
        End Get
        Set(ByVal Value As Boolean)
            _Searchable = Value
        End Set
    End Property

    Friend Property Filter() As Boolean
        Get
            Return _Filter
        End Get
        Set(ByVal Value As Boolean)
            _Filter = Value
        End Set
    End Property

    Friend Property Justification() As JustificationChoices
        Get
            Return _Justification
        End Get
        Set(ByVal Value As JustificationChoices)
            ' The stored value goes through unchanged, so an out-of-range enum number is kept as
            ' it is.
            _Justification = Value
        End Set
    End Property

    Friend Property DisplayForeignKeyAsValue() As ForeignKeyInfo
        Get
            Return _DisplayForeignKeyAsValue
        End Get
        Set(ByVal Value As ForeignKeyInfo)
            ' Only the reference is stored. Later changes a caller makes to that ForeignKeyInfo
            ' object show up through this property.
            _DisplayForeignKeyAsValue = Value
        End Set
    End Property

    Friend Property DisplayForeignKeyAsValueList() As ArrayList
        Get
            Return _DisplayForeignKeyAsValueList
        End Get
        Set(ByVal Value As ArrayList)
            ' Replacing the list leaves _DisplayForeignKeySelectedValueIndex unchanged. An index
            ' chosen against the old list now refers to the same position in the new one, and
            ' Nothing is accepted as the new list.
            _DisplayForeignKeyAsValueList = Value
        End Set
    End Property

    Friend Property DisplayForeignKeyAsValueListVisible() As Boolean
        Get
            Return _DisplayForeignKeyAsValueListVisible
        End Get
        Set(ByVal Value As Boolean)
            _DisplayForeignKeyAsValueListVisible = Value
        End Set
    End Property

    Friend Property DisplayForeignKeySelectedValueIndex() As Integer
        Get
            Return _DisplayForeignKeySelectedValueIndex
        End Get
        Set(ByVal Value As Integer)
            ' Any Integer is stored, including negative values such as -1.
            _DisplayForeignKeySelectedValueIndex = Value
        End Set
    End Property

    Friend Property PageTotal() As Boolean
        Get
            Return _PageTotal
        End Get
        Set(ByVal Value As Boolean)
            _PageTotal = Value
        End Set
    End Property

    Friend Property GrandTotal() As Boolean
        Get
            Return _GrandTotal
        End Get
        Set(ByVal Value As Boolean)
            _GrandTotal = Value
        End Set
    End Property

    Friend Property FieldNameVisible() As Boolean
        Get
            Return _FieldNameVisible
        End Get
        Set(ByVal Value As Boolean)
            _FieldNameVisible = Value
        End Set
    End Property

    Friend Property DisplayNameVisible() As Boolean
        Get
            Return _DisplayNameVisible
        End Get
        Set(ByVal Value As Boolean)
            _DisplayNameVisible = Value
        End Set
    End Property

    Friend Property ShowFieldVisible() As Boolean
        Get
            Return _ShowFieldVisible
        End Get
        Set(ByVal Value As Boolean)
            _ShowFieldVisible = Value
        End Set
    End Property

    Friend Property ShowLabelVisible() As Boolean
        Get
            Return _ShowLabelVisible
        End Get
        Set(ByVal Value As Boolean)
            _ShowLabelVisible = Value
        End Set
    End Property

    Friend Property ShowNullVisible() As Boolean
        Get
            Return _ShowNullVisible
        End Get
        Set(ByVal Value As Boolean)
            _ShowNullVisible = Value
        End Set
    End Property

    Friend Property EditableVisible() As Boolean
        Get
            Return _EditableVisible
        End Get
        Set(ByVal Value As Boolean)
            _EditableVisible = Value
        End Set
    End Property

    Friend Property RequiredVisible() As Boolean
        Get
            Return _RequiredVisible
        End Get
        Set(ByVal Value As Boolean)
            _RequiredVisible = Value
        End Set
    End Property

    Friend Property SortableVisible() As Boolean
        Get
            Return _SortableVisible
        End Get
        Set(ByVal Value As Boolean)
            _SortableVisible = Value
        End Set
    End Property

    Friend Property CategorizeVisible() As Boolean
        Get
            Return _CategorizeVisible
        End Get
        Set(ByVal Value As Boolean)
            _CategorizeVisible = Value
        End Set
    End Property


    Friend Property SearchableVisible() As Boolean
        Get
            Return _SearchableVisible
        End Get
        Set(ByVal Value As Boolean)
            _SearchableVisible = Value
        End Set
    End Property

    Friend Property FilterVisible() As Boolean
        Get
            Return _FilterVisible
        End Get
        Set(ByVal Value As Boolean)
            _FilterVisible = Value
        End Set
    End Property

    Friend Property JustificationVisible() As Boolean
        Get
            Return _JustificationVisible
        End Get
        Set(ByVal Value As Boolean)
            _JustificationVisible = Value
        End Set
    End Property

    Friend Property DisplayForeignKeyAsVisible() As Boolean
        Get
            Return _DisplayForeignKeyAsVisible
        End Get
        Set(ByVal Value As Boolean)
            _DisplayForeignKeyAsVisible = Value
        End Set
    End Property

    Friend Property PageTotalVisible() As Boolean
        Get
            Return _PageTotalVisible
        End Get
        Set(ByVal Value As Boolean)
            _PageTotalVisible = Value
        End Set
    End Property

    Friend Property GrandTotalVisible() As Boolean
        Get
            Return _GrandTotalVisible
        End Get
        Set(ByVal Value As Boolean)
            _GrandTotalVisible = Value
        End Set
    End Property

    Friend Property FieldNameEnabled() As Boolean
        Get
            Return _FieldNameEnabled
        End Get
        Set(ByVal Value As Boolean)
            _FieldNameEnabled = Value
        End Set
    End Property

    Friend Property DisplayNameEnabled() As Boolean
        Get
            Return _DisplayNameEnabled
        End Get
        Set(ByVal Value As Boolean)
            _DisplayNameEnabled = Value
        End Set
    End Property

    Friend Property ShowFieldEnabled() As Boolean
        Get
            Return _ShowFieldEnabled
        End Get
        Set(ByVal Value As Boolean)
            _ShowFieldEnabled = Value
        End Set
    End Property

    Friend Property ShowLabelEnabled() As Boolean
        Get
            Return _ShowLabelEnabled
        End Get
        Set(ByVal Value As Boolean)
            _ShowLabelEnabled = Value
        End Set
    End Property

    Friend Property ShowNullEnabled() As Boolean
        Get
            Return _ShowNullEnabled
        End Get
        Set(ByVal Value As Boolean)
            _ShowNullEnabled = Value
        End Set
    End Property

    Friend Property EditableEnabled() As Boolean
        Get
            Return _EditableEnabled
        End Get
        Set(ByVal Value As Boolean)
            _EditableEnabled = Value
        End Set
    End Property

    Friend Property RequiredEnabled() As Boolean
        Get
            Return _RequiredEnabled
        End Get
        Set(ByVal Value As Boolean)
            _RequiredEnabled = Value
        End Set
    End Property

    Friend Property SortableEnabled() As Boolean
        Get
            Return _SortableEnabled
        End Get
        Set(ByVal Value As Boolean)
            _SortableEnabled = Value
        End Set
    End Property

    Friend Property CategorizeEnabled() As Boolean
        Get
            Return _CategorizeEnabled
        End Get
        Set(ByVal Value As Boolean)
            _CategorizeEnabled = Value
        End Set
    End Property

    Friend Property SearchableEnabled() As Boolean
        Get
            Return _SearchableEnabled
        End Get
        Set(ByVal Value As Boolean)
            _SearchableEnabled = Value
        End Set
    End Property

    Friend Property FilterEnabled() As Boolean
        Get
            Return _FilterEnabled
        End Get
        Set(ByVal Value As Boolean)
            _FilterEnabled = Value
        End Set
    End Property

    Friend Property JustificationEnabled() As Boolean
        Get
            Return _JustificationEnabled
        End Get
        Set(ByVal Value As Boolean)
            _JustificationEnabled = Value
        End Set
    End Property

    Friend Property DisplayForeignKeyAsEnabled() As Boolean
        Get
            Return _DisplayForeignKeyAsEnabled
        End Get
        Set(ByVal Value As Boolean)
            _DisplayForeignKeyAsEnabled = Value
        End Set
    End Property

    Friend Property PageTotalEnabled() As Boolean
        Get
            Return _PageTotalEnabled
        End Get
        Set(ByVal Value As Boolean)
            _PageTotalEnabled = Value
        End Set
    End Property

    Friend Property GrandTotalEnabled() As Boolean
        Get
            Return _GrandTotalEnabled
        End Get
        Set(ByVal Value As Boolean)
            _GrandTotalEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy. Value fields are copied, and strings are shared but
    ''' immutable. DisplayForeignKeyAsValue and DisplayForeignKeyAsValueList stay the same objects
    ''' in both instances, so adding to the list through the copy also changes the original.
    ''' </summary>
    Friend Function Clone() As Object Implements ICloneable.Clone
        ' Clone is Friend, but because it implements ICloneable.Clone it is also reachable through
        ' an ICloneable reference. It returns Object, so callers cast the result back.
        Dim props As TableProperties
        ' MemberwiseClone copies every field of this instance. The CType cast cannot fail here
        ' because the copy has this instance's runtime type. For example, setting the copy's
        ' Justification to Left leaves the original at Right. Assigning a new ArrayList to the
        ' copy's DisplayForeignKeyAsValueList also stops the sharing for that copy only.
        props = CType(MemberwiseClone(), TableProperties)
        Return props
    End Function

End Class

''' <summary>
''' A list of TableProperties for one table, plus table-level data such as page URLs and the
''' database location. As an ArrayList it accepts any object through the base methods;
''' AddTableProperties only narrows the type for its own callers.
''' </summary>
<Serializable()> _
Partial Friend Class TablePropertiesList
    Inherits ArrayList

    ''' <summary>
    ''' A new list starts unselected and marked as new.
    ''' </summary>
    Private _Selected As Boolean = False
    ''' <summary>
    ''' The initializer runs only when a constructor runs. Binary deserialization restores the saved
    ''' value of _IsNew instead, so a reloaded list is not reset to True.
    ''' </summary>
    Private _IsNew As Boolean = True
    ''' <summary>
    ''' The three page URLs are plain strings. Nothing here checks their format or whether they are
    ''' set.
    ''' </summary>
    Private _EditPageURL As String
    Private _NewPageURL As String
    Private _ViewPageURL As String
    ''' <summary>
    ''' Binary serialization records fields by name, so renaming _DatbaseServer or _DatbaseName
    ''' would stop these values from being read back from data saved under the current names.
    ''' </summary>
    Private _DatbaseServer As String
    Private _DatbaseName As String
    ''' <summary>
    ''' TableName, DatabaseName and DatabaseServer are set separately. No code here checks them
    ''' against each other or against SchemaMgr.
    ''' </summary>
    Private _TableName As String
    ''' <summary>
    ''' Binary serialization writes every field. Any non-null object held in SchemaMgr,
    ''' OneToManyForeignKey or _TableDef must itself be serializable, or serializing the list
    ''' throws.
    ''' </summary>
    Private _SchemaMgr As GalvaVik.Designer.Schema.ApplicationDataCache
    ''' <summary>
    ''' Holds one column reference, which is Nothing until set through OneToManyForeignKey.
    ''' </summary>
    Private _OneToManyForeignKey As GalvaVik.Designer.Schema.ColumnInfo

    Private _TableDef As GalvaVik.Designer.Schema.TableDefinition2

    ''' <summary>
    ''' Selected belongs to the list as a whole and is not passed to or read from any item.
    ''' </summary>
    Friend Property Selected() As Boolean
        Get
            Return _Selected
        End Get
        Set(ByVal Value As Boolean)
            _Selected = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting IsNew changes only this flag. Nothing here clears it automatically after a save.
    ''' </summary>
    Friend Property IsNew() As Boolean
        Get
            Return _IsNew
        End Get
        Set(ByVal Value As Boolean)
            _IsNew = Value
        End Set
    End Property

    Friend Property EditPageURL() As String
        Get
            Return _EditPageURL
        End Get
        Set(ByVal Value As String)
            _EditPageURL = Value
        End Set
    End Property

    Friend Property NewPageURL() As String
        Get
            Return _NewPageURL
        End Get
        Set(ByVal Value As String)
            _NewPageURL = Value
        End Set
    End Property

    Friend Property ViewPageURL() As String
        Get
            Return _ViewPageURL
        End Get
        Set(ByVal Value As String)
            _ViewPageURL = Value
        End Set
    End Property

    Friend Property DatabaseServer() As String
        Get
            Return _DatbaseServer
        End Get
        Set(ByVal Value As String)
            ' The property name and its backing field differ in spelling. A rename of the property
            ' alone keeps serialized data compatible, while a rename of the field does not.
            _DatbaseServer = Value
        End Set
    End Property

    Friend Property DatabaseName() As String
        Get
            Return _DatbaseName
        End Get
        Set(ByVal Value As String)
            _DatbaseName = Value
        End Set
    End Property

    Friend Property TableName() As String
        Get
            Return _TableName
        End Get
        Set(ByVal Value As String)
            _TableName = Value
        End Set
    End Property

    Friend Property SchemaMgr() As GalvaVik.Designer.Schema.ApplicationDataCache
        Get
            ' Returns the same cache object that was assigned, not a copy, so changes made through
            ' either reference are shared.
            Return _SchemaMgr
        End Get
        Set(ByVal Value As GalvaVik.Designer.Schema.ApplicationDataCache)
            _SchemaMgr = Value
        End Set
    End Property

    Friend Property OneToManyForeignKey() As GalvaVik.Designer.Schema.ColumnInfo
        Get
            Return _OneToManyForeignKey
        End Get
        Set(ByVal Value As GalvaVik.Designer.Schema.ColumnInfo)
            ' Only the reference is stored. Assigning Nothing clears the key.
            _OneToManyForeignKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Appends as given and keeps insertion order. Nothing and a second reference to the same
    ''' instance are both accepted.
    ''' </summary>
    Friend Sub AddTableProperties(ByVal tableProps As TableProperties)
        ' ArrayList.Add places the item at index Count and returns that index, which is discarded
        ' here. For example, on a list of 3 items the new entry lands at index 3 and Count becomes
        ' 4. Capacity grows automatically when needed.
        MyBase.Add(tableProps)
    End Sub
End Class
End Namespace
