' Defines the records a query panel keeps for flags, hyperlinks, filters, conditions, buttons,
' foreign keys, sorts and relations, each built on FieldRecord from a name, an editor item and an
' index. Most setters first call CheckCallAllowed with a label naming the operation and drop the
' assignment when it returns False. Several setters then call MarkAsNew only when the value
' differs, so assigning the same value again leaves the record's state alone. Constructors write
' their type-specific backing fields directly, so initial values skip both steps.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ButtonActionCatalog
Namespace DesignerUI.Editing
''' <summary>
''' This record is read-only, and its two flags are unguarded: their setters skip CheckCallAllowed
''' and never call MarkAsNew.
''' </summary>
Friend Class FlagItem
    Inherits FieldRecord
    Friend IsFlaggedValue As Boolean = False
    Friend IsDefaultValue As Boolean

    Friend Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal index As Long)
        MyBase.New(name, item, index)
    End Sub

    Friend Overrides Function IsReadOnly() As Boolean
        Return True
    End Function

    Friend Property IsFlagged() As Boolean
        Get
            Return IsFlaggedValue
        End Get
        Set(ByVal value As Boolean)
            IsFlaggedValue = value
        End Set
    End Property

    Friend Property IsDefault() As Boolean
        Get
            Return IsDefaultValue
        End Get
        Set(ByVal value As Boolean)
            IsDefaultValue = value
        End Set
    End Property
End Class

Friend Class HyperlinkItem
    Inherits FieldRecord
    ''' <summary>
    ''' This keeps the value given at construction, and the Hyperlink setter never updates it, so
    ''' comparing it with HyperlinkValue shows whether the flag has changed since construction.
    ''' </summary>
    Friend OriginalHyperlink As Boolean
    Friend HyperlinkValue As Boolean
    Friend OpensInNewWindowValue As Boolean

    Friend Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal index As Long, Optional ByVal isHyperlink As Boolean = False)
        MyBase.New(name, item, index)
        HyperlinkValue = isHyperlink
        OriginalHyperlink = isHyperlink
    End Sub

    Friend Property Hyperlink() As Boolean
        Get
            Return HyperlinkValue
        End Get
        Set(ByVal value As Boolean)
            ' A refused call exits before the comparison, so the old value stays and MarkAsNew is
            ' not reached. Setting True over False marks the record new, while setting True over
            ' True does not.
            If Not CheckCallAllowed("Set Hyperlink") Then Exit Property
            If HyperlinkValue <> value Then
                MarkAsNew()
            End If
            HyperlinkValue = value
        End Set
    End Property

    Friend Overrides Function IsReadOnly() As Boolean
        Return False
    End Function

    Friend Property OpensInNewWindow() As Boolean
        Get
            Return OpensInNewWindowValue
        End Get
        Set(ByVal value As Boolean)
            ' Unlike Hyperlink, this setter is not checked by CheckCallAllowed and never marks the
            ' record new.
            OpensInNewWindowValue = value
        End Set
    End Property
End Class

Friend Class FilterItem
    Inherits FieldRecord
    Friend Enum FilterFormatType
        AboveTable
        AboveColumn
        Unknown
    End Enum

    Friend FormatValue As FilterFormatType
    Friend PrimaryFilterTextValue As String = Nothing
    Friend SecondaryFilterTextValue As String = Nothing
    Friend ColumnFilterTextValue As String = Nothing
    ''' <summary>
    ''' This starts as an empty string, while the three filter texts above start as Nothing.
    ''' </summary>
    Friend AboveColumnFilterButtonValue As String = ""

    Friend Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal filterFormat As FilterFormatType, ByVal index As Long)
        MyBase.New(name, item, index)
        FormatValue = filterFormat
    End Sub

    Friend Property Format() As FilterFormatType
        Get
            Return FormatValue
        End Get
        Set(ByVal value As FilterFormatType)
            If Not CheckCallAllowed("Set Format") Then Exit Property
            If FormatValue <> value Then
                MarkAsNew()
            End If
            FormatValue = value
        End Set
    End Property

    Friend Property PrimaryFilterText() As String
        Get
            Return PrimaryFilterTextValue
        End Get
        Set(ByVal value As String)
            ' The three filter texts are stored without CheckCallAllowed or MarkAsNew.
            PrimaryFilterTextValue = value
        End Set
    End Property

    Friend Property SecondaryFilterText() As String
        Get
            Return SecondaryFilterTextValue
        End Get
        Set(ByVal value As String)
            SecondaryFilterTextValue = value
        End Set
    End Property

    Friend Property ColumnFilterText() As String
        Get
            Return ColumnFilterTextValue
        End Get
        Set(ByVal value As String)
            ColumnFilterTextValue = value
        End Set
    End Property

    Friend Property AboveColumnFilterButton() As String
        Get
            Return AboveColumnFilterButtonValue
        End Get
        Set(ByVal value As String)
            ' This setter is guarded like Format, but a change here does not call MarkAsNew.
            If Not CheckCallAllowed("Set AboveColumnFilterButtonName") Then Exit Property
            AboveColumnFilterButtonValue = value
        End Set
    End Property
End Class

Friend Class ConditionItem
    Inherits FieldRecord
    Friend FieldsValue As Array
    ''' <summary>
    ''' The constructor leaves this as Nothing until the OriginalFields setter accepts an array.
    ''' </summary>
    Friend OriginalFieldsValue As Array
    Friend OperatorValue As String
    Friend IsCaseSensitiveValue As Boolean
    Friend LabelValue As HtmlEditor.TagItem
    Friend ButtonValue As HtmlEditor.TagItem
    Friend ButtonUrlValue As String

    Friend Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal fieldList As Array, ByVal operatorText As String, ByVal caseSensitive As Boolean, ByVal index As Long)
        MyBase.New(name, item, index)
        FieldsValue = fieldList
        OperatorValue = operatorText
        IsCaseSensitiveValue = caseSensitive
        LabelValue = Nothing
        ButtonValue = Nothing
        ButtonUrlValue = ""
    End Sub

    Friend Property Fields() As Array
        Get
            Return FieldsValue
        End Get
        Set(ByVal value As Array)
            If Not CheckCallAllowed("Set Fields") Then Exit Property
            ' This compares references, not contents. A new array with the same elements marks the
            ' record new, while changing elements of the current array and assigning it again does
            ' not.
            If FieldsValue IsNot value Then
                MarkAsNew()
            End If
            FieldsValue = value
        End Set
    End Property

    Friend Property OriginalFields() As Array
        Get
            Return OriginalFieldsValue
        End Get
        Set(ByVal value As Array)
            If Not CheckCallAllowed("Set OriginalFields") Then Exit Property
            If OriginalFieldsValue IsNot value Then
                MarkAsNew()
            End If
            OriginalFieldsValue = value
        End Set
    End Property

    Friend Property [Operator]() As String
        Get
            Return OperatorValue
        End Get
        Set(ByVal value As String)
            If Not CheckCallAllowed("Set Operator") Then Exit Property
            ' VB string inequality treats Nothing and "" as equal, so changing Operator from
            ' Nothing to "" does not call MarkAsNew.
            If OperatorValue <> value Then
                MarkAsNew()
            End If
            OperatorValue = value
        End Set
    End Property

    Friend Property IsCaseSensitive() As Boolean
        Get
            Return IsCaseSensitiveValue
        End Get
        Set(ByVal value As Boolean)
            If Not CheckCallAllowed("Set IsCaseSensitive") Then Exit Property
            If IsCaseSensitiveValue <> value Then
                MarkAsNew()
            End If
            IsCaseSensitiveValue = value
        End Set
    End Property

    Friend Property CorrespondingLabel() As HtmlEditor.TagItem
        Get
            Return LabelValue
        End Get
        Set(ByVal value As HtmlEditor.TagItem)
            ' The label, button and URL setters are guarded but never mark the record new.
            If Not CheckCallAllowed("Set CorrespondingLabel") Then Exit Property
            LabelValue = value
        End Set
    End Property

    Friend Property CorrespondingButton() As HtmlEditor.TagItem
        Get
            Return ButtonValue
        End Get
        Set(ByVal value As HtmlEditor.TagItem)
            If Not CheckCallAllowed("Set CorrespondingButton") Then Exit Property
            ButtonValue = value
        End Set
    End Property

    Friend Property CorrespondingButtonUrl() As String
        Get
            Return ButtonUrlValue
        End Get
        Set(ByVal value As String)
            If Not CheckCallAllowed("Set CorrespondingButtonURL") Then Exit Property
            ButtonUrlValue = value
        End Set
    End Property

    Friend Overrides Function IsSystemRecord() As Boolean
        Return True
    End Function
End Class

Partial Friend Class ButtonItem
    Inherits FieldRecord
    Friend ButtonActionValue As ButtonActionTypes

    Friend Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal index As Long)
        MyBase.New(name, item, index)
    End Sub

    Friend Sub New(ByVal name As String, ByVal actionType As ButtonActionTypes, ByRef item As HtmlEditor.EditorItem, ByVal index As Long, ByVal shown As Boolean)
        MyBase.New(name, item, index)
        ' The earlier flag value is restored in Finally, so it comes back even if an assignment
        ' throws. A construction started while the flag was already True leaves it True.
        Dim wasInitializing As Boolean = InitializingFlag
        Try
            InitializingFlag = True
            ' IsAttached is True exactly when an editor item was passed, and a Nothing item gives
            ' False.
            IsAttached = Not IsNothing(item)
            ButtonActionValue = actionType
        Finally
            InitializingFlag = wasInitializing
        End Try
    End Sub

    Friend Property ButtonActionType() As ButtonActionTypes
        Get
            Return ButtonActionValue
        End Get
        Set(ByVal value As ButtonActionTypes)
            If Not CheckCallAllowed("Set ButtonActionType") Then Exit Property
            ButtonActionValue = value
        End Set
    End Property
End Class

Friend Class ForeignKeyItem
    Inherits FieldRecord
    Friend ForeignKeyNameValue As String = ""

    Friend Sub New(ByVal name As String, ByVal keyName As String, ByRef item As HtmlEditor.EditorItem, ByVal index As Long)
        MyBase.New(name, item, index)
        ' The key name is assigned directly, so its initial value bypasses CheckCallAllowed.
        ForeignKeyNameValue = keyName
    End Sub

    Friend Property ForeignKeyName() As String
        Get
            Return ForeignKeyNameValue
        End Get
        Set(ByVal value As String)
            If Not CheckCallAllowed("Set ForeignKeyName") Then Exit Property
            ForeignKeyNameValue = value
        End Set
    End Property
End Class

''' <summary>
''' This type adds nothing to FieldRecord, so SortItem and RelationItem differ from each other only
''' by their type.
''' </summary>
Friend Class RecordItem2
    Inherits FieldRecord

    Friend Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal index As Long)
        MyBase.New(name, item, index)
    End Sub
End Class

Friend Class SortItem
    Inherits RecordItem2

    Friend Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal index As Long)
        MyBase.New(name, item, index)
    End Sub
End Class

Friend Class RelationItem
    Inherits RecordItem2

    Friend Sub New(ByVal name As String, ByRef item As HtmlEditor.EditorItem, ByVal index As Long)
        MyBase.New(name, item, index)
    End Sub
End Class
End Namespace
