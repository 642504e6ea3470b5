Option Explicit On 

Namespace DesignerUI.PageBuilder

    ' This is the base class for all items in the Runtime DataModel
    Public Class BaseInfo
        ''' <summary>
        ''' While this is True, this item's InitializingCheck shows no warning.
        ''' </summary>
        Protected _initializing As Boolean
        Public _parentRecord As RecordInfo 'PageInfo is a parent to RecordInfo
        Private _name As String
        Private _dirty As Boolean 'if any of it has been modified
        Private _forceBinding As Boolean = False 'force rebinding of this record
        Private _item As HTMLEditor.BaseItem
        'the index is for referencing information in datasets
        'when a record is created, it is set to a new value; 
        'when it is deleted, the indexes will be adjusted down
        'for record, the index is item's index in arraylist
        'for item in a record, the index is ordinal
        Private _index As Long
        'original index is the index when the web page is imported from the record's panelMap file;
        'it is set to
        '  _index when the record is first created
        '  _index is copied to it when information is stored
        Private _originalIndex As Long
        Protected _isShown As Boolean 'if true, the item is shown and ActivePanelId contains the record's associated panel
        Protected _wasOriginallyShown As Boolean

        Protected Shared _suppressWarning As Boolean = False

        ''' <summary>
        ''' Initializing mode is on only while the fields are set, and a new item ends with it off.
        ''' </summary>
        Protected Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal index As Long)
            Dim _initializingSave As Boolean = _initializing
            Try
                _initializing = True
                _name = name
                _item = item
                _index = index
                ' An item constructed with an HTML item counts as already on the page. Because
                ' _isShown starts False, it yields Delete until UpdateShown(True) or SetIsDirty is
                ' called.
                _wasOriginallyShown = Not IsNothing(item)
                _isShown = False
                _originalIndex = index
                _parentRecord = Nothing
            Finally
                _initializing = _initializingSave
            End Try
        End Sub

        Public Property Initializing() As Boolean
            Get
                Return _initializing
            End Get
            Set(ByVal Value As Boolean)
                If Not InitializingCheck("Set Initializing") Then
                    Exit Property
                End If
                ' The flag can only go from True to False. Setting True, or False when it is
                ' already False, is ignored, so re-entering initializing mode must go through the
                ' field, as the constructor and SetIsDirty do.
                If _initializing AndAlso Not Value Then
                    _initializing = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Warns only when not exempt, not suppressed and not initializing, and then only if the
        ''' parent chain is missing or every level has left initializing mode. Every path returns
        ''' True, so the callers' Exit Property branches never run and the value is always set after
        ''' the warning. Cancel on the invalid-call box sets the shared flag, which silences all
        ''' BaseInfo warnings from then on; nothing here resets it.
        ''' </summary>
        Public Overridable Function InitializingCheck(ByVal functionName As String) As Boolean
            If Not PageInfo._exempt AndAlso Not _suppressWarning AndAlso Not Initializing Then
                If IsNothing(ParentRecord) Then
                    MessageBox.Show("The _parentRecord property is missing.", "Missing Parent", _
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf IsNothing(ParentRecord.ParentPage) Then
                    MessageBox.Show("The _parentPage property is missing.", "Missing Parent", _
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf Not Initializing AndAlso Not _parentRecord.Initializing AndAlso Not _parentRecord.ParentPage.Initializing Then
                    If MessageBox.Show("You cannot and should not call the " & functionName & " function/property from your area of code.", "Invalid Function Call", _
                                        MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = DialogResult.Cancel Then
                        _suppressWarning = True
                    End If
                End If
            End If
            Return True
        End Function

        Public Sub UpdateShown(ByVal shown As Boolean)
            _isShown = shown
        End Sub

        Public Overridable Function IsCreationSupported() As Boolean
            Return True
        End Function

        Public Property ParentRecord() As RecordInfo
            Get
                Return _parentRecord
            End Get
            Set(ByVal Value As RecordInfo)
                _parentRecord = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                If Not InitializingCheck("Set Name") Then
                    Exit Property
                End If
                _name = Value
            End Set
        End Property

        Public ReadOnly Property IsDirty() As Boolean
            Get
                Return _dirty
            End Get
        End Property

        Public Overridable Function IsReorderable() As Boolean
            Return False
        End Function

        Public Overridable Function IsARecord() As Boolean
            Return False
        End Function

        Public Overridable Function IsASearch() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Raises initializing mode for the duration so the ForceBinding setter raises no warning,
        ''' and restores the previous value even on an exception. Dirtying also marks the item
        ''' shown, so a dirtied hidden item is kept rather than deleted.
        ''' </summary>
        Public Sub SetIsDirty()
            Dim _initializingSave As Boolean = _initializing
            Try
                _initializing = True
                _dirty = True
                ForceBinding = True
                UpdateShown(True)
            Finally
                _initializing = _initializingSave
            End Try
        End Sub

        Public Property ForceBinding() As Boolean
            Get
                Return _forceBinding
            End Get
            Set(ByVal Value As Boolean)
                If Not InitializingCheck("Set ForceBinding") Then
                    Exit Property
                End If
                _forceBinding = Value
            End Set
        End Property

        Public Property Item() As HTMLEditor.BaseItem
            Get
                Return _item
            End Get
            Set(ByVal Value As HTMLEditor.BaseItem)
                _item = Value
            End Set
        End Property

        Public Property Index() As Long
            Get
                Return _index
            End Get
            Set(ByVal Value As Long)
                If Not InitializingCheck("Set Index") Then
                    Exit Property
                End If
                _index = Value
            End Set
        End Property

        Public Property OriginalIndex() As Long
            Get
                Return _originalIndex
            End Get
            Set(ByVal Value As Long)
                If Not InitializingCheck("Set OriginalIndex") Then
                    Exit Property
                End If
                _originalIndex = Value
            End Set
        End Property

        Public ReadOnly Property IsShown() As Boolean
            Get
                Return _isShown
            End Get
        End Property

        Public Property WasOriginallyShown() As Boolean
            Get
                Return _wasOriginallyShown
            End Get
            Set(ByVal Value As Boolean)
                If Not InitializingCheck("Set WasOriginallyShown") Then
                    Exit Property
                End If
                _wasOriginallyShown = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the first element whose Name matches. Every element must be a BaseInfo or the
        ''' loop's cast fails.
        ''' </summary>
        Public Shared Function GetItem(ByVal list As ArrayList, ByVal name As String) As BaseInfo
            For Each item As BaseInfo In list
                If item.Name = name Then
                    Return item
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' An index at or past Count returns Nothing. The Long index is narrowed to Integer for the
        ''' list lookup.
        ''' </summary>
        Public Shared Function GetItem(ByVal list As ArrayList, ByVal index As Long) As BaseInfo
            If index >= list.Count Then
                Return Nothing
            End If
            Return CType(list.Item(CType(index, Integer)), BaseInfo)
        End Function

        Private Sub GetReorderedFieldRange(ByVal firstItemToReorder As Integer, ByVal lastItemToReorder As Integer)
            Dim newIndex As Integer = 0
            firstItemToReorder = -1
            lastItemToReorder = -1
        End Sub

        Public Enum ActionType
            None
            Create
            Delete
            Move
        End Enum

        ''' <summary>
        ''' Decides what page regeneration does with this item. The shown-state changes are checked
        ''' first: an item that was on the page and is no longer shown is deleted even if dirty, and
        ''' a newly shown one is created unless IsCreationSupported returns False. Only an item
        ''' whose shown state is unchanged reaches the dirty checks. Example: an item built with an
        ''' HTML item at index 2, then dirtied and given Index 4, gives Move if it is reorderable,
        ''' or Create if it is a record.
        ''' </summary>
        Public Function GetActionType() As BaseInfo.ActionType
            If _wasOriginallyShown AndAlso Not _isShown Then
                Return BaseInfo.ActionType.Delete
            End If
            If Not _wasOriginallyShown AndAlso _isShown Then
                If IsCreationSupported() Then
                    Return BaseInfo.ActionType.Create
                Else
                    Return BaseInfo.ActionType.None
                End If
            End If
            If IsDirty Then
                'decide whether a group of fields should be reordered
                Dim startIndex As Integer = -1
                Dim endIndex As Integer = -1
                GetReorderedFieldRange(startIndex, endIndex)

                If IsReorderable() AndAlso Index <> OriginalIndex Then
                    Return BaseInfo.ActionType.Move
                ElseIf IsARecord() Then
                    If IsCreationSupported() Then
                        Return BaseInfo.ActionType.Create
                    Else
                        Return BaseInfo.ActionType.None
                    End If
                ElseIf IsASearch() Then
                    Dim search As SearchInfo = CType(Me, SearchInfo)
                    If search.Fields.Length = 0 OrElse search.Fields(0) = "" Then
                        'if the search is being Shown, but the Fields are empty, then we want to delete this search.
                        'this case happens if the user deselects all fields in the search definition, i.e. show the search and then immediately deshow it.
                        Return BaseInfo.ActionType.Delete
                    End If
                End If
            End If
            Return BaseInfo.ActionType.None
        End Function

        ''' <summary>
        ''' A forced rebind counts only while the item is shown. Otherwise only a pending Create
        ''' needs binding; Delete, Move and None never do.
        ''' </summary>
        Public Function NeedsBinding() As Boolean
            If ForceBinding AndAlso IsShown Then
                Return True
            End If
            Select Case GetActionType()
                Case BaseInfo.ActionType.Create
                    Return True
                Case BaseInfo.ActionType.Delete
                    Return False
                Case Else
                    Return False
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Field and control infos: fields set both TableAlias and FieldName, controls only FieldName.
    ''' </summary>
    Public Class BaseDataInfo
        Inherits BaseInfo

        ''''''''''''''''''''''''''''''
        '
        ' BaseDataInfo is the base class for fields RecordDataInfo and PageDataInfo, ButtonInfo,
        ' and OtherDataInfo.  The _tableAlias and _fieldName are used to define the field that 
        ' is presented by the info and its display properties are stored in the _item.
        '
        ' For field definitions, like RecordDataInfo and PageDataInfo, both _tableAlias and 
        ' _fieldName must be set.
        ' 
        ' For control defintions, like Buttons, Additional Data, Reference Data; only _fieldName
        ' is set to the name of the Button or Control.  _tableAlias is not meaning and will be
        ' empty.  
        ' 
        ''''''''''''''''''''''''''''''
        Private _tableAlias As String
        Private _fieldName As String

        Public Sub New(ByVal name As String, ByRef item As HTMLEditor.BaseItem, ByVal index As Long)
            MyBase.New(name, item, index)
        End Sub

        Public Property TableAlias() As String
            Get
                Return _tableAlias
            End Get
            Set(ByVal Value As String)
                If Not InitializingCheck("Set TableAlias") Then
                    Exit Property
                End If
                _tableAlias = Value
            End Set
        End Property

        Public Property FieldName() As String
            Get
                Return _fieldName
            End Get
            Set(ByVal Value As String)
                If Not InitializingCheck("Set FieldName") Then
                    Exit Property
                End If
                _fieldName = Value
            End Set
        End Property


        ''' <summary>
        ''' Both the alias and the field name must match, and the first match wins. Controls keep an
        ''' empty alias, so look them up with "" as tableAlias; an unset (Nothing) alias also equals
        ''' "" in Visual Basic.
        ''' </summary>
        Public Shared Shadows Function GetItem(ByVal list As ArrayList, ByVal tableAlias As String, ByVal fieldName As String) As BaseDataInfo
            For Each item As BaseDataInfo In list
                If item.TableAlias = tableAlias AndAlso item.FieldName = fieldName Then
                    Return item
                End If
            Next
            Return Nothing
        End Function
    End Class

End Namespace
