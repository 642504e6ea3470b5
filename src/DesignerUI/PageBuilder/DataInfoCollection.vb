' Holds the designer's per-element data records for a page: field values, field labels, filters,
' searches, buttons, child tables, and page and grand totals. Each derives from BaseDataInfo and
' passes a name, an HTML editor item and an index to the base constructor. Every class but
' BaseTotalInfo overrides IsCreationSupported to ask the parent record's template whether that
' kind of element may be created, answering False when there is no parent record. Most setters
' call InitializingCheck first and leave the value unchanged when it returns False; several also
' call SetIsDirty, but only when the new value differs.
Imports GalvaVik.Designer

Namespace DesignerUI.PageBuilder

    ''' <summary>
    ''' A field value can be reordered, and can be created when the template supports fields. Its
    ''' two flags are plain storage: no InitializingCheck and no SetIsDirty call.
    ''' </summary>
    Public Class FieldValueInfo
        Inherits BaseDataInfo

        Private _hasAConnectedFieldLabel As Boolean = False
        Private _soleGENTag As Boolean

        Public Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal index As Long)
            MyBase.New(name, item, index)
        End Sub

        Public Overrides Function IsReorderable() As Boolean
            Return True
        End Function

        Public Overrides Function IsCreationSupported() As Boolean
            ' Checking for a missing parent record first keeps the next line from reading Template
            ' through Nothing.
            If IsNothing(ParentRecord) Then Return False
            Return ParentRecord.Template.AreFieldsSupported
        End Function

        ''' <summary>
        ''' Changing this flag does not mark the record dirty, unlike Hyperlink on FieldLabelInfo.
        ''' </summary>
        Public Property HasAConnectedFieldLabel() As Boolean
            Get
                Return _hasAConnectedFieldLabel
            End Get
            Set(ByVal value As Boolean)
                _hasAConnectedFieldLabel = value
            End Set
        End Property

        Public Property SoleGENTag() As Boolean
            Get
                Return _soleGENTag
            End Get
            Set(ByVal value As Boolean)
                _soleGENTag = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A field label is never reorderable, and can be created under the same template rule as a
    ''' field value.
    ''' </summary>
    Public Class FieldLabelInfo
        Inherits BaseDataInfo

        ''' <summary>
        ''' Set only by the constructor, so it keeps the hyperlink value given at construction while
        ''' Hyperlink changes.
        ''' </summary>
        Private _originalHyperlink As Boolean
        ''' <summary>
        ''' Public, so writing this field directly skips the InitializingCheck and SetIsDirty that
        ''' the Hyperlink setter applies.
        ''' </summary>
        Public _hyperlink As Boolean
        Private _soleGENTag As Boolean

        Public Property Hyperlink() As Boolean
            Get
                Return _hyperlink
            End Get
            Set(ByVal Value As Boolean)
                If Not InitializingCheck("Set Hyperlink") Then Exit Property

                ' Only a real change marks the record dirty. Setting True when it is already True
                ' leaves the dirty state as it was.
                If _hyperlink <> Value Then
                    SetIsDirty()
                End If

                _hyperlink = Value
            End Set
        End Property

        Public Overrides Function IsReorderable() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' The hyperlink defaults to False, and both the current and original values start from the
        ''' same argument.
        ''' </summary>
        Public Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal index As Long, Optional ByVal hyperlink As Boolean = False)
            MyBase.New(name, item, index)
            _hyperlink = hyperlink
            _originalHyperlink = hyperlink
        End Sub

        Public Overrides Function IsCreationSupported() As Boolean
            If IsNothing(ParentRecord) Then Return False
            Return ParentRecord.Template.AreFieldsSupported
        End Function

        Public Property SoleGENTag() As Boolean
            Get
                Return _soleGENTag
            End Get
            Set(ByVal value As Boolean)
                _soleGENTag = value
            End Set
        End Property

    End Class

    Public Class FilterInfo
        Inherits BaseDataInfo

        ''' <summary>
        ''' The format chooses which template capability IsCreationSupported consults.
        ''' </summary>
        Public Enum FilterFormatType
            AboveTable
            AboveColumn
            Unknown
        End Enum

        Private _format As FilterFormatType
        ''' <summary>
        ''' Starts as an empty string rather than Nothing.
        ''' </summary>
        Private _aboveColumnFilterButtonName As String = ""

        Public Property Format() As FilterFormatType
            Get
                Return _format
            End Get
            Set(ByVal Value As FilterFormatType)
                If Not InitializingCheck("Set Format") Then Exit Property

                ' Changing, for example, from AboveTable to AboveColumn marks the record dirty.
                ' Assigning the current format again does not.
                If _format <> Value Then
                    SetIsDirty()
                End If
                _format = Value
            End Set
        End Property

        Public Property AboveColumnFilterButtonName() As String
            Get
                Return _aboveColumnFilterButtonName
            End Get
            Set(ByVal Value As String)
                ' Renaming the button does not mark the record dirty, unlike a change of Format.
                If Not InitializingCheck("Set AboveColumnFilterButtonName") Then Exit Property
                _aboveColumnFilterButtonName = Value
            End Set
        End Property

        Public Overrides Function IsCreationSupported() As Boolean
            If IsNothing(ParentRecord) Then Return False
            ' Only AboveColumn uses the above-column capability. AboveTable and Unknown both fall
            ' through to AreAboveTableFiltersSupported.
            If Format = FilterFormatType.AboveColumn Then Return ParentRecord.Template.AreAboveColumnFiltersSupported
            Return ParentRecord.Template.AreAboveTableFiltersSupported
        End Function

        ''' <summary>
        ''' The constructor writes _format directly, so the initial format skips InitializingCheck
        ''' and SetIsDirty.
        ''' </summary>
        Public Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal format As FilterFormatType, ByVal index As Long)
            MyBase.New(name, item, index)
            _format = format
        End Sub

    End Class

    Public Class SearchInfo
        Inherits BaseDataInfo

        ''' <summary>
        ''' The search field lists are held as untyped arrays.
        ''' </summary>
        Private _fields As Array
        Private _originalFields As Array
        Private _operator As String
        Private _isCaseSensitive As Boolean

        Private _correspondingLabel As HTMLEditor.HTMLItem
        Private _correspondingButton As HTMLEditor.HTMLItem
        Private _correspondingButtonURL As String

#Region "properties"
        Public Property Fields() As Array
            Get
                Return _fields
            End Get
            Set(ByVal Value As Array)
                If Not InitializingCheck("Set Fields") Then Exit Property

                ' IsNot compares references. Assigning a new array with the same contents still
                ' marks the record dirty, while reassigning the same instance does not.
                If _fields IsNot Value Then
                    SetIsDirty()
                End If
                _fields = Value
            End Set
        End Property

        Public Property OriginalFields() As Array
            Get
                Return _originalFields
            End Get
            Set(ByVal Value As Array)
                If Not InitializingCheck("Set OriginalFields") Then Exit Property

                ' Uses the same reference test as Fields, so only a different array instance marks
                ' the record dirty.
                If _originalFields IsNot Value Then
                    SetIsDirty()
                End If
                _originalFields = Value
            End Set
        End Property

        Public Property [Operator]() As String
            Get
                Return _operator
            End Get
            Set(ByVal Value As String)
                If Not InitializingCheck("Set Operator") Then Exit Property

                ' The VB string <> treats Nothing and "" as equal, so moving between them does not
                ' mark the record dirty.
                If _operator <> Value Then
                    SetIsDirty()
                End If
                _operator = Value
            End Set
        End Property

        Public Property IsCaseSensitive() As Boolean
            Get
                Return _isCaseSensitive
            End Get
            Set(ByVal Value As Boolean)
                If Not InitializingCheck("Set IsCaseSensitive") Then Exit Property

                If _isCaseSensitive <> Value Then
                    SetIsDirty()
                End If
                _isCaseSensitive = Value
            End Set
        End Property

        Public Property CorrespondingLabel() As HTMLEditor.HTMLItem
            Get
                Return _correspondingLabel
            End Get
            Set(ByVal value As HTMLEditor.HTMLItem)
                ' Not tracked for dirtiness, like the button and button URL below.
                If Not InitializingCheck("Set CorrespondingLabel") Then Exit Property
                _correspondingLabel = value
            End Set
        End Property

        Public Property CorrespondingButton() As HTMLEditor.HTMLItem
            Get
                Return _correspondingButton
            End Get
            Set(ByVal value As HTMLEditor.HTMLItem)
                If Not InitializingCheck("Set CorrespondingButton") Then Exit Property
                _correspondingButton = value
            End Set
        End Property

        Public Property CorrespondingButtonURL() As String
            Get
                Return _correspondingButtonURL
            End Get
            Set(ByVal value As String)
                If Not InitializingCheck("Set CorrespondingButtonURL") Then Exit Property
                _correspondingButtonURL = value
            End Set
        End Property

        ''' <summary>
        ''' Creation depends on the template's IsSearchSupported.
        ''' </summary>
        Public Overrides Function IsCreationSupported() As Boolean
            If IsNothing(ParentRecord) Then Return False
            Return ParentRecord.Template.IsSearchSupported
        End Function

        ''' <summary>
        ''' Overrides the base check so callers can tell searches apart from other data records.
        ''' </summary>
        Public Overrides Function IsASearch() As Boolean
            Return True
        End Function

#End Region

        ''' <summary>
        ''' OriginalFields is not set here and stays Nothing. The label and button start as Nothing
        ''' and the URL as an empty string.
        ''' </summary>
        Public Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal fields As Array, ByVal [operator] As String, ByVal isCaseSensitive As Boolean, ByVal index As Long)
            MyBase.New(name, item, index)
            _fields = fields
            _operator = [operator]
            _isCaseSensitive = isCaseSensitive
            _correspondingLabel = Nothing
            _correspondingButton = Nothing
            _correspondingButtonURL = ""
        End Sub

    End Class

    Public Class ButtonInfo
        Inherits BaseDataInfo

        Private _buttonActionType As PanelTemplate.ButtonActionTypes

        Public Property ButtonActionType() As PanelTemplate.ButtonActionTypes
            Get
                Return _buttonActionType
            End Get
            Set(ByVal Value As PanelTemplate.ButtonActionTypes)
                If Not InitializingCheck("Set ButtonActionType") Then Exit Property
                _buttonActionType = Value
            End Set
        End Property

        Public Overrides Function IsCreationSupported() As Boolean
            If IsNothing(ParentRecord) Then Return False
            ' Indexes the template by this button's action type, so support is decided per action.
            Return ParentRecord.Template.Item(ButtonActionType)
        End Function

        ''' <summary>
        ''' This overload leaves _buttonActionType at the enum's default value and does not set
        ''' WasOriginallyShown.
        ''' </summary>
        Public Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal index As Long)
            MyBase.New(name, item, index)
        End Sub

        Public Sub New(ByVal name As String, ByVal buttonActionType As PanelTemplate.ButtonActionTypes, ByRef item As HTMLEditor.BaseItem, ByVal index As Long, ByVal shown As Boolean)
            MyBase.New(name, item, index)

            ' Saves the current _initializing value so the Finally block restores it even if an
            ' assignment throws. The flag is held True only while these two values are set.
            Dim x As Boolean = _initializing
            Try
                _initializing = True
                ' A button counts as originally shown only when shown is True and an HTML item was passed in.
                WasOriginallyShown = shown AndAlso Not IsNothing(item)
                _buttonActionType = buttonActionType
            Finally
                _initializing = x
            End Try
        End Sub

    End Class

    Public Class ChildTableInfo
        Inherits BaseDataInfo

        ''' <summary>
        ''' Defaults to an empty string until the constructor or the setter assigns it.
        ''' </summary>
        Private _foreignKeyName As String = ""

        Public Property ForeignKeyName() As String
            Get
                Return _foreignKeyName
            End Get
            Set(ByVal Value As String)
                ' Changing the foreign key does not mark the record dirty.
                If Not InitializingCheck("Set ForeignKeyName") Then Exit Property
                _foreignKeyName = Value
            End Set
        End Property

        Public Overrides Function IsCreationSupported() As Boolean
            If IsNothing(ParentRecord) Then Return False
            ' Child tables can be created only when the template supports them.
            Return ParentRecord.Template.AreChildTablesSupported
        End Function

        Public Sub New(ByVal name As String, ByVal foreignKeyName As String, ByRef item As HTMLEditor.BaseItem, ByVal index As Long)
            MyBase.New(name, item, index)
            ' Assigned straight to the field, bypassing InitializingCheck in the setter.
            _foreignKeyName = foreignKeyName
        End Sub

    End Class

    ''' <summary>
    ''' Common base for the two total kinds. It only forwards construction and does not override
    ''' IsCreationSupported.
    ''' </summary>
    Public Class BaseTotalInfo
        Inherits BaseDataInfo
        Public Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal index As Long)
            MyBase.New(name, item, index)
        End Sub
    End Class

    Public Class PageTotalInfo
        Inherits BaseTotalInfo

        Public Overrides Function IsCreationSupported() As Boolean
            If IsNothing(ParentRecord) Then Return False
            ' Page totals and grand totals are checked against separate template capabilities.
            Return ParentRecord.Template.ArePageTotalsSupported
        End Function

        Public Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal index As Long)
            MyBase.New(name, item, index)
        End Sub
    End Class

    Public Class GrandTotalInfo
        Inherits BaseTotalInfo

        Public Overrides Function IsCreationSupported() As Boolean
            If IsNothing(ParentRecord) Then Return False
            ' Grand totals are checked against AreGrandTotalsSupported, separately from page
            ' totals.
            Return ParentRecord.Template.AreGrandTotalsSupported
        End Function

        Public Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal index As Long)
            MyBase.New(name, item, index)
        End Sub

    End Class

End Namespace
