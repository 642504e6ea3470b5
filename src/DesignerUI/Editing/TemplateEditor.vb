Imports System.Text
Imports AxSHDocVw
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Schema
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI.Editing

    Friend Class TemplateEditor
        Implements IEditorHost

        ''' <summary>
        ''' These start as empty strings rather than Nothing, so Length and other instance calls on
        ''' them work before anything is stored. Scroll positions are held as strings, the same as
        ''' in PageState.
        ''' </summary>
        Friend PendingHtml As String = ""
        ''' <summary>
        ''' PendingSelection, PendingXml, PendingScrollLeft and PendingScrollTop line up with the
        ''' second to fifth arguments of the PageState constructor, and PendingHtml lines up with
        ''' the first. They are Friend fields rather than properties, so any code in the assembly
        ''' can write them directly, with no accessor code running on assignment.
        ''' </summary>
        Friend PendingSelection As String = ""
        Friend PendingXml As String = ""
        Friend PendingScrollLeft As String = ""
        Friend PendingScrollTop As String = ""

        ''' <summary>
        ''' browser is ByRef, so assigning a different control to it here also changes the caller's
        ''' variable.
        ''' </summary>
        Friend Sub New(ByVal fullFilePath As String, ByRef browser As HtmlPreviewControl, ByVal editable As Boolean, Optional ByVal selectable As Boolean = True, Optional ByVal highlightMenu As Boolean = True)
        End Sub

        ''' <summary>
        ''' Unlike the other constructor, the browser is passed ByVal here, so nothing this
        ''' constructor does can swap the caller's control. It also takes no editable, selectable or
        ''' highlightMenu arguments.
        ''' </summary>
        Friend Sub New(ByVal fullFilePath As String, ByVal browserControl As AxWebBrowser)
        End Sub

        Friend Property Html() As String
            Get
                Return Nothing
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Friend Property FileName() As String
            Get
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        Friend ReadOnly Property GenericDocumentType() As String
            Get
            End Get
        End Property

        Friend Sub Refresh()
        End Sub

        Friend Property Dirty() As Boolean
            Get
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        Friend Property DeleteEmptyMode() As DeleteEmptyStatus
            Get
            End Get
            Set(ByVal value As DeleteEmptyStatus)
            End Set
        End Property

        Friend ReadOnly Property HasFocus() As Boolean
            Get
            End Get
        End Property

        ''' <summary>
        ''' force defaults to False, so SetEnabled(True) is the same as SetEnabled(True, False).
        ''' ApplyFilter, ShowMenu and ShowGuides use the same Optional force = False pattern.
        ''' </summary>
        Friend Sub SetEnabled(ByVal enabled As Boolean, Optional ByVal force As Boolean = False)
        End Sub

        Friend Property WordWrap() As Boolean
            Get
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Shared, so it reads no editor instance state and can be called without an editor.
        ''' </summary>
        Friend Shared Function BuildQuery(ByVal baseUrl As String, ByVal query As String, ByVal parameters As Hashtable) As String
        End Function

        ''' <summary>
        ''' Shared, like BuildQuery. parameters is a Hashtable, and enumerating a Hashtable does not
        ''' follow insertion order. If the entries are walked, a caller cannot control their order
        ''' by the order it added them.
        ''' </summary>
        Friend Shared Function BuildUrl(ByVal url As String, ByVal parameters As Hashtable) As String
        End Function

        Friend Sub Caption(ByVal text As String)
        End Sub

        ''' <summary>
        ''' browserControl is ByRef, so replacing it here also replaces the caller's control
        ''' reference.
        ''' </summary>
        Friend Sub OpenInBrowser(ByVal fullFilePath As String, ByRef browserControl As AxWebBrowser)
        End Sub

        ''' <summary>
        ''' Takes the first constructor's arguments in the same order, with the same defaults, and
        ''' adds reloadPreview (default True) at the end. A positional argument list written for the
        ''' constructor therefore also compiles here. browser is ByRef, as it is there.
        ''' </summary>
        Friend Sub Load(ByVal fullFilePath As String, ByRef browser As HtmlPreviewControl, ByVal editable As Boolean, Optional ByVal selectable As Boolean = True, Optional ByVal highlightMenu As Boolean = True, Optional ByVal reloadPreview As Boolean = True)
        End Sub

        Friend Sub Save()
        End Sub

        Friend Sub Close()
        End Sub

        Friend Sub ShowPreview()
        End Sub

        Friend Sub SaveAs(ByVal fullFilePath As String)
        End Sub

        Friend Function ErrorText(ByVal message As String) As Boolean
        End Function

        Friend Sub Undo()
        End Sub

        Friend Sub Redo()
        End Sub

        ''' <summary>
        ''' The only member of TemplateEditor itself declared Overridable. A subclass of the editor
        ''' can replace how matches are counted, and callers through a TemplateEditor reference then
        ''' run the subclass version.
        ''' </summary>
        Friend Overridable Function CountMatches(ByVal searchText As String) As Integer
        End Function

        ''' <summary>
        ''' Validate and CheckValue share this optional list with the same defaults: prompt True,
        ''' matchCase False, wholeWord False, backwards False. ValidateDrop repeats the list and
        ''' adds direction at the end.
        ''' </summary>
        Friend Function Validate(ByVal text As String, Optional ByVal prompt As Boolean = True, Optional ByVal matchCase As Boolean = False, Optional ByVal wholeWord As Boolean = False, Optional ByVal backwards As Boolean = False) As Boolean
        End Function

        Friend Function CanUndo() As Boolean
        End Function

        Friend Function CanRedo() As Boolean
        End Function

        ''' <summary>
        ''' Typed Object, so a caller must cast the result to reach its members, or depend on late
        ''' binding where Option Strict is Off.
        ''' </summary>
        Friend ReadOnly Property Document() As Object
            Get
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property IsLoadingDocument() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsClosing() As Boolean
            Get
            End Get
        End Property

        Friend Function CanAttach(ByVal action As ButtonActionCatalog, Optional ByVal targetId As String = "") As Boolean
        End Function

        ''' <summary>
        ''' attributes and options default to Nothing, so a call that gives only the action passes
        ''' Nothing for both. options is a SortedList, which orders entries by key and throws if two
        ''' keys cannot be compared with each other.
        ''' </summary>
        Friend Sub InsertElement(ByVal action As ButtonActionCatalog, Optional ByVal position As Integer = 0, Optional ByVal selectAfter As Boolean = True, Optional ByVal attributes As Hashtable = Nothing, Optional ByVal options As SortedList = Nothing)
        End Sub

        ''' <summary>
        ''' values is a Hashtable. Lookups in it use each key's own Equals and GetHashCode, so
        ''' String keys match case-sensitively unless the table was created with a different
        ''' comparer.
        ''' </summary>
        Friend Function TryApplyItem(ByVal item As CodeFragment, ByVal name As String, ByVal target As String, ByVal values As Hashtable, Optional ByVal prompt As Boolean = True) As Boolean
        End Function

        ''' <summary>
        ''' Also typed Object, like Document, so the result needs a cast or late binding before its
        ''' members can be used.
        ''' </summary>
        Friend Function GetSelection() As Object
        End Function

        ''' <summary>
        ''' direction defaults to Below, which has the value 1. An unassigned DragDirection variable
        ''' holds Above instead, so leaving a field at its default is not the same as omitting this
        ''' argument.
        ''' </summary>
        Friend Function CanDrop(ByVal itemId As String, Optional ByVal direction As DragDirection = DragDirection.Below) As Boolean
        End Function

        Friend Function Description(ByVal itemId As String) As Boolean
        End Function

        Friend Function CanMove(ByVal action As ButtonActionCatalog) As Boolean
        End Function

        Friend Function IsPreviewing() As Boolean
        End Function

        Friend Sub ClearSelection()
        End Sub

        ''' <summary>
        ''' visible defaults to True here. ShowToolbar and ShowStatusBar default it to False, so
        ''' calls with no arguments go opposite ways.
        ''' </summary>
        Friend Function ShowGuides(Optional ByVal visible As Boolean = True, Optional ByVal force As Boolean = False) As Boolean
        End Function

        Friend Function CanDragItem(ByVal item As TagItem, ByVal checkParent As Boolean) As Boolean
        End Function

        ''' <summary>
        ''' checkSource is optional here and defaults to False. HasPendingChanges takes the
        ''' same-named flag but requires it.
        ''' </summary>
        Friend Function IsDirty(Optional ByVal checkSource As Boolean = False) As Boolean
        End Function

        Friend Function IsBusy() As Boolean
        End Function

        Friend Function IsNew() As Boolean
        End Function

        Friend Function HasChildren() As Boolean
        End Function

        Friend Function HasSelection() As Boolean
        End Function

        Friend Function IsLocked() As Boolean
        End Function

        ''' <summary>
        ''' Shared and a Sub. It gets no editor instance and returns nothing, so whatever it changes
        ''' is shared by all editors rather than held by one.
        ''' </summary>
        Friend Shared Sub IsReadOnly(ByVal value As Boolean)
        End Sub

        Friend Function IsCollapsed() As Boolean
        End Function

        Friend Sub RebuildTree()
        End Sub

        Friend Sub ScrollToSelection()
        End Sub

        Friend Function CanMoveUp() As Boolean
        End Function

        Friend Function ConfirmAction(ByVal prompt As Boolean) As Boolean
        End Function

        Friend Function ConfirmDelete(ByVal prompt As Boolean) As Boolean
        End Function

        ''' <summary>
        ''' FindItem, FindParentItem, FindRecordItem and FindTableItem share one shape: a QueryPanel
        ''' in, an EditorItem out. FindItemByTag adds a tag name to the same pattern.
        ''' </summary>
        Friend Function FindItem(ByVal panel As QueryPanel) As EditorItem
        End Function

        Friend Function FindParentItem(ByVal panel As QueryPanel) As EditorItem
        End Function

        Friend Function FindRecordItem(ByVal panel As QueryPanel) As EditorItem
        End Function

        Friend Function FindTableItem(ByVal panel As QueryPanel) As EditorItem
        End Function

        Friend Function FindItemByTag(ByVal panel As QueryPanel, ByVal tagName As String) As EditorItem
        End Function

        Friend ReadOnly Property IsContentEditable() As Boolean
            Get
            End Get
        End Property

        Friend Function ApplyFilter(ByVal apply As Boolean, Optional ByVal force As Boolean = False) As Boolean
        End Function

        ''' <summary>
        ''' Unlike ShowGuides, visible has no default here and must be passed. Only force is
        ''' optional.
        ''' </summary>
        Friend Function ShowMenu(ByVal visible As Boolean, Optional ByVal force As Boolean = False) As Boolean
        End Function

        Friend Function IsLoaded(ByVal checkDocument As Boolean) As Boolean
        End Function

        Friend Function HasPendingChanges(ByVal checkSource As Boolean) As Boolean
        End Function

        Friend Function CanEdit() As Boolean
        End Function

        Friend Function CanDelete() As Boolean
        End Function

        ''' <summary>
        ''' visible defaults to False, the opposite of ShowGuides, so ShowToolbar() with no argument
        ''' passes False.
        ''' </summary>
        Friend Function ShowToolbar(Optional ByVal visible As Boolean = False) As Boolean
        End Function

        ''' <summary>
        ''' Same default as ShowToolbar: a call with no argument passes visible = False.
        ''' </summary>
        Friend Function ShowStatusBar(Optional ByVal visible As Boolean = False) As Boolean
        End Function

        Friend Function CanCopy() As Boolean
        End Function

        Friend Function CanPaste() As Boolean
        End Function

        ''' <summary>
        ''' PanelMenuType has three members: None (0), Record (1) and Table (2).
        ''' </summary>
        Friend ReadOnly Property CurrentPanelMenuType() As PanelMenuType
            Get
            End Get
        End Property

        Friend ReadOnly Property CanInsertRow() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property CanInsertColumn() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property CanDeleteRow() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property CanDeleteColumn() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property CanMergeRight() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property CanMergeDown() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property CanSurroundWithTable() As Boolean
            Get
            End Get
        End Property

        ''' <summary>
        ''' Visual Basic does not check that a value cast to an enum is one of its named members, so
        ''' the setter can receive a TextAlignmentType such as 7 that matches none of Left through
        ''' Unknown.
        ''' </summary>
        Friend Property TextAlignment() As TextAlignmentType
            Get
            End Get
            Set(ByVal value As TextAlignmentType)
            End Set
        End Property

        ''' <summary>
        ''' The same applies here. VerticalAlignmentType names the values 0 to 8, but any Integer
        ''' can be cast to the type and reach the setter.
        ''' </summary>
        Friend Property VerticalAlignment() As VerticalAlignmentType
            Get
            End Get
            Set(ByVal value As VerticalAlignmentType)
            End Set
        End Property

        Friend ReadOnly Property IsBold() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsItalic() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsUnderline() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsStrikethrough() As Boolean
            Get
            End Get
        End Property

        Friend Function CanIndent() As Boolean
        End Function

        Friend Function CanOutdent() As Boolean
        End Function

        Friend Sub Indent()
        End Sub

        ''' <summary>
        ''' A ReadOnly property with a parameter, called as IsSelectedItemInsidePanel(item). It is
        ''' not Default, so the property name can never be left out. The Table, Record and
        ''' ItemTemplate versions below take an EditorItem the same way.
        ''' </summary>
        Friend ReadOnly Property IsSelectedItemInsidePanel(ByVal selectedItem As EditorItem) As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsSelectedItemInsideTable(ByVal selectedItem As EditorItem) As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsSelectedItemInsideRecord(ByVal selectedItem As EditorItem) As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsSelectedItemInsideItemTemplate(ByVal selectedItem As EditorItem) As Boolean
            Get
            End Get
        End Property

        ''' <summary>
        ''' The parameter has no Optional default, so every read must say whether to check the first
        ''' item in the cell.
        ''' </summary>
        Friend ReadOnly Property IsSelectionAtCellStart(ByVal checkFirstItemInCell As Boolean) As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property CanMoveDown() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property CanMoveLeft() As Boolean
            Get
            End Get
        End Property

        ''' <summary>
        ''' Takes the item to test. HasSharedProperties, a few members below, takes no argument.
        ''' </summary>
        Friend ReadOnly Property DoesTagSupportSharedProperties(ByVal item As EditorItem) As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property CanMoveRight() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property HasSharedProperties() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsTemplateSelected() As Boolean
            Get
            End Get
        End Property

        Friend Function CheckValue(ByVal text As String, Optional ByVal prompt As Boolean = True, Optional ByVal matchCase As Boolean = False, Optional ByVal wholeWord As Boolean = False, Optional ByVal backwards As Boolean = False) As Boolean
        End Function

        ''' <summary>
        ''' Repeats Validate's optional list with the same defaults and adds direction, defaulting
        ''' to Below (1). An explicit direction therefore needs either all four flags before it or a
        ''' named argument.
        ''' </summary>
        Friend Function ValidateDrop(ByVal text As String, Optional ByVal prompt As Boolean = True, Optional ByVal matchCase As Boolean = False, Optional ByVal wholeWord As Boolean = False, Optional ByVal backwards As Boolean = False, Optional ByVal direction As DragDirection = DragDirection.Below) As Boolean
        End Function

        ''' <summary>
        ''' Both arguments are optional, so CanSelect() passes Nothing for item and True for
        ''' scrollIntoView.
        ''' </summary>
        Friend Function CanSelect(Optional ByVal item As EditorItem = Nothing, Optional ByVal scrollIntoView As Boolean = True) As Boolean
        End Function

        Friend Sub Collapse()
        End Sub

        Friend Sub Expand()
        End Sub

        ''' <summary>
        ''' Defaults are showDialog True, startTab Styles, mode DefaultMode and modal False.
        ''' OpenPropertyPane takes the last three with the same defaults but has no showDialog.
        ''' </summary>
        Friend Function OpenProperties(Optional ByVal showDialog As Boolean = True, Optional ByVal startTab As DesignerStartup.StartingTab = DesignerStartup.StartingTab.Styles, Optional ByVal mode As DesignerStartup.BindingMode = DesignerStartup.BindingMode.DefaultMode, Optional ByVal modal As Boolean = False) As Boolean
        End Function

        Friend Function ShouldRefresh(ByVal force As Boolean) As Boolean
        End Function

        Friend Function IsSortable() As Boolean
        End Function

        Friend Function IsFiltered() As Boolean
        End Function

        Friend Function IsGrouped() As Boolean
        End Function

        Friend Function HasTotals() As Boolean
        End Function

        Friend Function HasFooter() As Boolean
        End Function

        Friend Function HasHeader() As Boolean
        End Function

        Friend Function CanResize() As Boolean
        End Function

        Friend Function CanMerge() As Boolean
        End Function

        Friend Function GetItemText(ByVal tagName As String, ByVal item As EditorItem) As String
        End Function

        Friend Function IsSplit() As Boolean
        End Function

        Friend Function IsNamed(Optional ByVal name As String = "") As Boolean
        End Function

        Friend Function IsSpanning() As Boolean
        End Function

        Friend Function IsHidden() As Boolean
        End Function

        Friend Sub SetAttribute(ByVal name As String, ByVal value As String)
        End Sub

        ''' <summary>
        ''' Friend access does not limit the interface. Any holder of an IEditorHost reference can
        ''' call this method through IEditorHost.ResolveRecord.
        ''' </summary>
        Friend Function ResolveRecord(ByVal record As QueryPanel) As QueryPanel Implements IEditorHost.ResolveRecord
            Return Nothing
        End Function

        ''' <summary>
        ''' All four arguments are ByRef, so the callee can replace the caller's record and
        ''' schemaMgr as well as set errorMessage and problematicStep.
        ''' </summary>
        Friend Function TryRestoreRecord(ByRef record As QueryPanel, ByRef schemaMgr As ApplicationDataCache, ByRef errorMessage As String, ByRef problematicStep As String) As Boolean
        End Function

        Friend Function HasTag(ByVal tagName As String) As Boolean
        End Function

        Friend Function CanRemoveTag(ByVal tagName As String, Optional ByVal prompt As Boolean = False) As Boolean
        End Function

        ''' <summary>
        ''' attributes is a single String here. InsertElement takes attributes as a Hashtable
        ''' instead.
        ''' </summary>
        Friend Function ApplyTagOptions(ByVal tagName As String, Optional ByVal prompt As Boolean = False, Optional ByVal force As Boolean = False, Optional ByVal attributes As String = "", Optional ByVal position As Integer = 0) As Boolean
        End Function

        ''' <summary>
        ''' Returns Object, while GetTextValue, further down, returns a String for a name. A caller
        ''' of this one must cast the result.
        ''' </summary>
        Friend Function GetAttribute(ByVal name As String) As Object
        End Function

        Friend Function IsRowSelected() As Boolean
        End Function

        Friend Function IsColumnSelected() As Boolean
        End Function

        Friend Function IsCellEditable() As Boolean
        End Function

        Friend Function IsCellVisible() As Boolean
        End Function

        Friend Function HasCellValue() As Boolean
        End Function

        Friend Function CanSplitCell() As Boolean
        End Function

        Friend Function CanMergeCells() As Boolean
        End Function

        Friend Function IsTotalRow() As Boolean
        End Function

        Friend Function IsHeaderRow() As Boolean
        End Function

        Friend Function IsFooterRow() As Boolean
        End Function

        Friend Function HasBorder() As Boolean
        End Function

        Friend Function HasPadding() As Boolean
        End Function

        Friend Function HasSpacing() As Boolean
        End Function

        Friend Function IsWrapped() As Boolean
        End Function

        Friend Function SetIndented(ByVal enabled As Boolean) As Boolean
        End Function

        Friend Function SetNumbered(ByVal enabled As Boolean) As Boolean
        End Function

        Friend Function IsSelectable() As Boolean
        End Function

        Friend Function CanReceive(ByVal action As ButtonActionCatalog) As Boolean
        End Function

        Friend Function CanRelease(ByVal action As ButtonActionCatalog) As Boolean
        End Function

        ''' <summary>
        ''' Same startTab, mode and modal defaults as OpenProperties, in the same order, without the
        ''' leading showDialog flag.
        ''' </summary>
        Friend Function OpenPropertyPane(Optional ByVal startTab As DesignerStartup.StartingTab = DesignerStartup.StartingTab.Styles, Optional ByVal mode As DesignerStartup.BindingMode = DesignerStartup.BindingMode.DefaultMode, Optional ByVal modal As Boolean = False) As Boolean
        End Function

        Friend Function GetTextValue(ByVal name As String) As String
        End Function

        Friend Function GetDisplayName(ByVal name As String) As String
        End Function

        Friend Function ApplyVisibility(ByVal visible As Boolean) As Boolean
        End Function

        Friend Function IsPanelOpen() As Boolean
        End Function

        Friend Function IsPanelClosed() As Boolean
        End Function

        Friend ReadOnly Property CurrentComponentDefinition() As ComponentDefinition
            Get
            End Get
        End Property

        ''' <summary>
        ''' Returns a Hashtable, so the caller gets keyed lookup with no defined order when
        ''' enumerating it.
        ''' </summary>
        Friend Function GetAttributes() As Hashtable
        End Function

        Friend ReadOnly Property DocumentTitle() As String
            Get
            End Get
        End Property

        Friend ReadOnly Property DocumentText() As String
            Get
            End Get
        End Property

        Friend ReadOnly Property IsModified() As Boolean
            Get
            End Get
        End Property

        ''' <summary>
        ''' ReadOnly only prevents assigning a new table to the property. A caller that holds the
        ''' returned Hashtable can still add, change or remove its entries.
        ''' </summary>
        Friend ReadOnly Property CollapsedGroupTable() As Hashtable
            Get
            End Get
        End Property

        Friend ReadOnly Property IsInitialized() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsFormBuilder() As Boolean
            Get
            End Get
        End Property

        Friend ReadOnly Property IsWysiwyg() As Boolean
            Get
            End Get
        End Property

        ''' <summary>
        ''' Returns Long, a 64-bit integer, so sizes above the Integer limit of about 2 GB still
        ''' fit.
        ''' </summary>
        Friend Function GetFileSize() As Long
        End Function

        ''' <summary>
        ''' refreshView defaults to True, so Rebuild() means Rebuild(True).
        ''' </summary>
        Friend Sub Rebuild(Optional ByVal refreshView As Boolean = True)
        End Sub

        Friend Sub Reload()
        End Sub

        Friend Sub Commit()
        End Sub

        ''' <summary>
        ''' Typed as the abstract EditorItem, so the value is always an instance of one of its
        ''' subclasses, or Nothing.
        ''' </summary>
        Friend Property SelectedItem() As EditorItem
            Get
            End Get
            Set(ByVal value As EditorItem)
            End Set
        End Property

        Friend Sub ClearState()
        End Sub

        ''' <summary>
        ''' Every property except FirstFrame is ReadOnly, so FirstFrame is the only value that can
        ''' change once a PageState has been built.
        ''' </summary>
        Private Class PageState

            ''' <summary>
            ''' Nine arguments, eight of them String. Swapping two string arguments still compiles,
            ''' so order must be checked by eye. firstFrameValue comes seventh, before
            ''' sourceCodeValue and controlsCodeValue, while the FirstFrame property is declared
            ''' after SourceCode and ControlsCode.
            ''' </summary>
            Friend Sub New(ByVal htmlValue As String, ByVal selectedItemsValue As String, ByVal xmlValue As String, ByVal scrollLeftValue As String, ByVal scrollTopValue As String, ByVal collapsedGroupsValue As String, ByVal firstFrameValue As Boolean, ByVal sourceCodeValue As String, ByVal controlsCodeValue As String)
            End Sub

            Friend ReadOnly Property Html() As String
                Get
                End Get
            End Property

            Friend ReadOnly Property SelectedItems() As String
                Get
                End Get
            End Property

            Friend ReadOnly Property Xml() As String
                Get
                End Get
            End Property

            Friend ReadOnly Property ScrollLeft() As String
                Get
                End Get
            End Property

            Friend ReadOnly Property ScrollTop() As String
                Get
                End Get
            End Property

            Friend ReadOnly Property CollapsedGroups() As String
                Get
                End Get
            End Property

            Friend ReadOnly Property SourceCode() As String
                Get
                End Get
            End Property

            Friend ReadOnly Property ControlsCode() As String
                Get
                End Get
            End Property

            Friend Property FirstFrame() As Boolean
                Get
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property

            Friend ReadOnly Property Count() As Integer
                Get
                    Return 0
                End Get
            End Property

            ''' <summary>
            ''' Declared Overloads, not Overrides, so only calls made through a PageState-typed
            ''' reference reach this method. Calls through an Object reference, including those from
            ''' Hashtable lookups and ArrayList.Contains, still use Object.Equals and its reference
            ''' equality. GetHashCode is not overridden here either.
            ''' </summary>
            Friend Overloads Function Equals(ByVal obj As Object) As Boolean
            End Function
        End Class

        ''' <summary>
        ''' Private, so only TemplateEditor's own code can create or use a TagScanner.
        ''' </summary>
        Private Class TagScanner
            ''' <summary>
            ''' Same character that delimits TagItem.TableTagList.
            ''' </summary>
            Friend Const Separator As String = ";"

            Friend Sub New()
            End Sub

            Friend ReadOnly Property StartTagIndex() As Integer
                Get
                End Get
            End Property

            Friend Property FormBuilder() As Boolean
                Get
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property

            Friend ReadOnly Property Top() As Integer
                Get
                End Get
            End Property

            Friend ReadOnly Property Left() As Integer
                Get
                End Get
            End Property

            ''' <summary>
            ''' All eight arguments are Strings, including the tag indexes and the top and left
            ''' values, while StartTagIndex, Top and Left expose Integers. With eight String
            ''' positions, a misplaced argument still compiles.
            ''' </summary>
            Friend Function Load(ByVal componentName As String, ByVal genstarttagName As String, ByVal genstarttagIndex As String, ByVal genendtagName As String, ByVal genendtagIndex As String, ByVal genLayoutType As String, ByVal topValue As String, ByVal leftValue As String) As Boolean
            End Function

            ''' <summary>
            ''' All eight arguments are ByRef, so any of the caller's variables can be overwritten,
            ''' including componentDef.
            ''' </summary>
            Friend Function DeserializeState(ByRef html As String, ByRef selectedItemId As String, ByRef componentDef As ComponentDefinition, ByRef scrollLeft As String, ByRef scrollTop As String, ByRef collapsedGroups As String, ByRef source As String, ByRef controls As String) As Boolean
            End Function

            ''' <summary>
            ''' Same ByRef parameter list as DeserializeState, so a caller can pass the same
            ''' variables to either method.
            ''' </summary>
            Friend Function LegacyDetected(ByRef html As String, ByRef selectedItemId As String, ByRef componentDef As ComponentDefinition, ByRef scrollLeft As String, ByRef scrollTop As String, ByRef collapsedGroups As String, ByRef source As String, ByRef controls As String) As Boolean
            End Function

            Friend ReadOnly Property IsWysiwyg() As Boolean
                Get
                End Get
            End Property

            Friend ReadOnly Property IsOpen() As Boolean
                Get
                End Get
            End Property

            Friend ReadOnly Property IsEmpty() As Boolean
                Get
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Private, so only TemplateEditor's own code can use it. Each instance pairs a Name with
        ''' an IsOn flag, both readable and writable.
        ''' </summary>
        Private Class ToggleSetting

            Friend Sub New()
            End Sub

            Friend Property Name() As String
                Get
                End Get
                Set(ByVal value As String)
                End Set
            End Property

            Friend Property IsOn() As Boolean
                Get
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Friend and nested, so code elsewhere in the assembly refers to it as
        ''' TemplateEditor.RecordBinding. The constructor takes the record, a ComponentDefinition
        ''' passed as cbf, and an ApplicationDataCache.
        ''' </summary>
        Friend Class RecordBinding

            Friend Sub New(ByVal record As QueryPanel, ByVal cbf As ComponentDefinition, ByVal schemaMgr As ApplicationDataCache)
            End Sub

            Friend ReadOnly Property ID() As String
                Get
                    Return Nothing
                End Get
            End Property

            Friend Sub Bind()
            End Sub
        End Class

        ''' <summary>
        ''' MustInherit, so only subclasses are created. Each passes its own tag name to this
        ''' constructor: "MARKER", "TEXT", or the given tag name for TagItem and TableItem.
        ''' </summary>
        Friend MustInherit Class EditorItem
            ''' <summary>
            ''' A Const, so its value is compiled into every expression that uses it rather than
            ''' read at run time.
            ''' </summary>
            Friend Const DefaultPrefix As String = "ISD"

            ''' <summary>
            ''' editor and parentItem come first for every subclass. The last two parameters,
            ''' tagName and ID, are both Strings, so passing them the wrong way round still
            ''' compiles.
            ''' </summary>
            Friend Sub New(ByVal editor As TemplateEditor, ByVal parentItem As EditorItem, ByVal tagName As String, ByVal ID As String)
            End Sub

            Friend Property IsHighlighted() As Boolean
                Get
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property

            Friend Property IsExpanded() As Boolean
                Get
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property

            Friend Property IsDragging() As Boolean
                Get
                    Return False
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property

            Friend ReadOnly Property Record() As QueryPanel
                Get
                    Return Nothing
                End Get
            End Property

            Friend ReadOnly Property Position() As Integer
                Get
                    Return 0
                End Get
            End Property

            ''' <summary>
            ''' Not Overridable. MarkerItem, TextItem, TagItem and TableItem each declare their own
            ''' Kind with Shadows, so which Kind is read depends on the declared type of the
            ''' reference, not on the object.
            ''' </summary>
            Friend ReadOnly Property Kind() As String
                Get
                    Return Nothing
                End Get
            End Property

            ''' <summary>
            ''' Not Overridable and fixed at True. Every item reports visible here, and IsEnabled
            ''' below does the same. A subclass could only hide either one with Shadows, which an
            ''' EditorItem reference would bypass.
            ''' </summary>
            Friend ReadOnly Property IsVisible() As Boolean
                Get
                    Return True
                End Get
            End Property

            Friend ReadOnly Property IsEnabled() As Boolean
                Get
                    Return True
                End Get
            End Property

            Friend Sub Activate()
            End Sub

            ''' <summary>
            ''' TableItem hides this with a Shadows Function that returns an EditorItem, and TagItem
            ''' does not redeclare it. Through a TagItem or EditorItem reference to a table, this
            ''' Sub runs and nothing is returned.
            ''' </summary>
            Friend Sub Deactivate()
            End Sub

            Friend ReadOnly Property IsEditLocation() As Boolean
                Get
                End Get
            End Property

            Friend ReadOnly Property ElementName() As String
                Get
                End Get
            End Property

            Friend ReadOnly Property ID() As String
                Get
                End Get
            End Property

            Friend Property Parent() As EditorItem
                Get
                End Get
                Set(ByVal value As EditorItem)
                End Set
            End Property

            Friend Property IsChanged() As Boolean
                Get
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property

            ''' <summary>
            ''' TableItem overrides Update. MarkerItem, TextItem and TagItem use this base version.
            ''' </summary>
            Friend Overridable Sub Update()
            End Sub

            Friend Property IsInserted() As Boolean
                Get
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property

            Friend Overridable ReadOnly Property CanResize() As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' TagItem overrides this and TableItem inherits TagItem's version. Marker and text
            ''' items use this one.
            ''' </summary>
            Friend Overridable ReadOnly Property IsRecordItem() As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' Overridden by TextItem. Because it is Overrides, a text item gives its own answer
            ''' even when read through an EditorItem reference.
            ''' </summary>
            Friend Overridable ReadOnly Property CanHaveChildren() As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' MarkerItem overrides this. The other item types use this base version.
            ''' </summary>
            Friend Overridable ReadOnly Property IsRemovable() As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' TagItem overrides this, and TableItem inherits that override.
            ''' </summary>
            Friend Overridable ReadOnly Property IsFirstChild() As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' Only TableItem overrides this. Because it uses Overrides, the answer is the same
            ''' whether the item is held as a TableItem or as an EditorItem.
            ''' </summary>
            Friend Overridable ReadOnly Property IsTableItem() As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' Overrides must keep the default of True, because Visual Basic requires matching
            ''' optional defaults.
            ''' </summary>
            Friend Overridable ReadOnly Property IsEmptyContent(Optional ByVal treatNbspAsWhitespace As Object = True) As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' TableItem overrides Validate. This is a different member from
            ''' TemplateEditor.Validate, which takes text and search flags.
            ''' </summary>
            Friend Overridable Sub Validate()
            End Sub

            ''' <summary>
            ''' lookupTable is ByRef, so an override may replace the caller's Hashtable as well as
            ''' fill it. TableItem overrides this.
            ''' </summary>
            Friend Overridable Sub CollectValues(ByRef lookupTable As Hashtable)
            End Sub

            ''' <summary>
            ''' lookupList is ByRef like lookupTable above, so an override can hand the caller a
            ''' different ArrayList. TableItem overrides it.
            ''' </summary>
            Friend Overridable Sub CollectItems(ByRef lookupList As ArrayList)
            End Sub

            Friend Property IsLocked() As Boolean
                Get
                End Get
                Set(ByVal value As Boolean)
                End Set
            End Property

            Friend ReadOnly Property HasParent() As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' TableItem overrides Clear, AddChild, RemoveChild, Html, IsRendered, Detach,
            ''' AppendChild and Empty. TagItem, MarkerItem and TextItem keep these base versions.
            ''' </summary>
            Friend Overridable Sub Clear()
            End Sub

            Friend Overridable Sub AddChild(ByVal item As EditorItem)
            End Sub

            Friend Overridable Sub RemoveChild(ByVal item As EditorItem)
            End Sub

            ''' <summary>
            ''' A Sub named Html that takes the item that changed. It is a separate member from the
            ''' String Html property of TemplateEditor, which belongs to the outer class.
            ''' </summary>
            Friend Overridable Sub Html(ByVal itemThatChanged As EditorItem)
            End Sub

            Friend Overridable Sub IsRendered(ByVal item As EditorItem)
            End Sub

            Friend Overridable Sub Detach(ByVal item As EditorItem)
            End Sub

            Friend Overridable Sub AppendChild(ByVal item As EditorItem)
            End Sub

            Friend Overridable Sub Empty()
            End Sub

            Friend Function IsEmptyItem() As Boolean
            End Function

            Friend Function IsRoot() As Boolean
            End Function

            ''' <summary>
            ''' TagItem overrides Initialize and TableItem does not, so tables run TagItem's
            ''' version.
            ''' </summary>
            Friend Overridable Sub Initialize()
            End Sub

            ''' <summary>
            ''' Overrides must repeat these Optional defaults exactly, because Visual Basic rejects
            ''' an override whose optional default values differ. HTMLToOverride is ByRef; when a
            ''' caller omits it, anything written to it goes to a temporary and is lost. Because
            ''' builder is ByRef, assigning a new StringBuilder to it replaces the caller's builder,
            ''' not just this method's copy.
            ''' </summary>
            Friend Overridable Sub Render(ByRef builder As StringBuilder, Optional ByVal IDToOverride As String = "", Optional ByRef HTMLToOverride As String = Nothing)
            End Sub

            ''' <summary>
            ''' builder is ByRef here too. TextItem, TagItem and TableItem override RenderHtml, but
            ''' only TableItem overrides RenderEnd.
            ''' </summary>
            Friend Overridable Sub RenderHtml(ByRef builder As StringBuilder)
            End Sub

            Friend Overridable Sub RenderEnd(ByRef builder As StringBuilder)
            End Sub

            ''' <summary>
            ''' TableItem overrides CountChildren, CountDescendants, CountRows and CountColumns.
            ''' Every other item type uses these base versions.
            ''' </summary>
            Friend Overridable Function CountChildren() As Integer
            End Function

            Friend Overridable Function CountDescendants() As Integer
            End Function

            Friend Overridable Function CountRows() As Integer
            End Function

            Friend Overridable Function CountColumns() As Integer
            End Function

            ''' <summary>
            ''' A Try method: the Boolean result reports success and item is the ByRef output.
            ''' TableItem's override names the index parameter GENStartTagIndex, so a named-argument
            ''' call must use the name belonging to the reference's declared type.
            ''' </summary>
            Friend Overridable Function TryGetItemAt(ByVal index As Integer, ByRef item As EditorItem) As Boolean
            End Function

            ''' <summary>
            ''' foundSelectedItem, previousItem and nextItem are all ByRef, so the caller passes
            ''' variables that the method updates in place. TableItem overrides it.
            ''' </summary>
            Friend Overridable Sub FindAdjacent(ByVal desiredTagName As String, ByRef foundSelectedItem As Boolean, ByRef previousItem As EditorItem, ByRef nextItem As EditorItem)
            End Sub

            ''' <summary>
            ''' TryFindByTag and TryFindById share one signature: an ID in, then ByRef item and
            ''' index outputs. TableItem overrides both.
            ''' </summary>
            Friend Overridable Function TryFindByTag(ByVal itemID As String, ByRef item As EditorItem, ByRef index As Integer) As Boolean
            End Function

            Friend Overridable Function TryGetByIndex(ByVal itemIndex As Integer, ByRef item As EditorItem) As Boolean
            End Function

            Friend Overridable Function TryFindById(ByVal itemID As String, ByRef item As EditorItem, ByRef index As Integer) As Boolean
            End Function

            ''' <summary>
            ''' ignoreSpan defaults to False. TableItem's override repeats that default, as Visual
            ''' Basic requires.
            ''' </summary>
            Friend Overridable Function TryGetRow(ByVal rowIndex As Integer, ByRef row As EditorItem, Optional ByVal ignoreSpan As Boolean = False) As Boolean
            End Function

            ''' <summary>
            ''' GetDepth, GetRowSpan and GetColSpan are overridden only by TableItem.
            ''' </summary>
            Friend Overridable Function GetDepth() As Integer
            End Function

            Friend Overridable Function GetRowSpan() As Integer
            End Function

            Friend Overridable Function GetColSpan() As Integer
            End Function

            ''' <summary>
            ''' The output is typed TableItem, unlike TryGetCellAt and TryFindCell, which return the
            ''' cell as an EditorItem. TableItem's override keeps that type.
            ''' </summary>
            Friend Overridable Function TryGetCell(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByRef cell As TableItem) As Boolean
            End Function

            Friend Overridable Function TryFindCell(ByVal itemID As String, ByRef cell As EditorItem, ByRef cellIndex As Integer) As Boolean
            End Function

            Friend Overridable Function TryGetCellAt(ByVal cellIndex As Integer, ByRef cell As EditorItem, Optional ByVal ignoreSpan As Boolean = False) As Boolean
            End Function

            Friend Overridable Function HasSpan() As Boolean
            End Function

            ''' <summary>
            ''' Overridden by TableItem only.
            ''' </summary>
            Friend Overridable Function IsFooterItem() As Boolean
            End Function

            Friend Overridable Sub ClearChildren()
            End Sub

            ''' <summary>
            ''' TagItem overrides GetFirstIndex, and TableItem overrides GetLastIndex, GetIndex and
            ''' IndexOfChild.
            ''' </summary>
            Friend Overridable Function GetFirstIndex() As Integer
            End Function

            Friend Overridable Function GetLastIndex() As Integer
            End Function

            Friend Overridable Function IndexOfChild(ByVal item As EditorItem) As Integer
            End Function

            Friend Overridable Function GetIndex() As Integer
            End Function

            ''' <summary>
            ''' Not Overridable, unlike GetLastChild, so every item type runs this same code.
            ''' </summary>
            Friend Function GetFirstChild() As EditorItem
            End Function

            Friend Overridable Function GetLastChild() As EditorItem
            End Function

            Friend Overridable Function GetNextSibling() As EditorItem
            End Function

            Friend Overridable Function GetPreviousSibling() As EditorItem
            End Function

            ''' <summary>
            ''' Not Overridable, so no subclass can change how the root item is found.
            ''' </summary>
            Friend Function GetRootItem() As EditorItem
            End Function

            ''' <summary>
            ''' TagItem and TableItem override GetNextItem, and only TableItem overrides
            ''' GetPreviousItem.
            ''' </summary>
            Friend Overridable Function GetNextItem() As EditorItem
            End Function

            Friend Overridable Function GetPreviousItem() As EditorItem
            End Function

            Friend Overridable Function GetLastCell() As EditorItem
            End Function

            Friend Overridable Function GetSiblingAfter(ByVal item As EditorItem) As EditorItem
            End Function

            Friend Overridable Function GetCommonAncestor(ByVal currentRow As EditorItem, ByVal currentCell As EditorItem) As EditorItem
            End Function

            Friend Overridable Function GetSiblingBefore(ByVal item As EditorItem) As EditorItem
            End Function

            Friend Overridable Function GetInsertionPoint(ByVal currentRow As EditorItem, ByVal currentCell As EditorItem) As EditorItem
            End Function

            ''' <summary>
            ''' CanNest, CanSplit and CanJoin are overridden by TableItem only.
            ''' </summary>
            Friend Overridable Function CanNest() As Boolean
            End Function

            Friend Overridable Function CanSplit() As Boolean
            End Function

            Friend Overridable Function CanJoin() As Boolean
            End Function

            ''' <summary>
            ''' ignoreTotalsHeadings defaults to False, and TableItem's override keeps that default.
            ''' </summary>
            Friend Overridable Function IsSelected(Optional ByVal ignoreTotalsHeadings As Boolean = False) As Boolean
            End Function

            Friend Overridable Function IsCollapsedState() As Boolean
            End Function

            Friend Overridable Function IsExpandable() As Boolean
            End Function

            Friend Overridable Function GetNestingLevel() As Integer
            End Function

            ''' <summary>
            ''' GetTableRoot, GetTableParent and GetTableSibling all return TableItem, and TableItem
            ''' overrides each of them.
            ''' </summary>
            Friend Overridable Function GetTableRoot() As TableItem
            End Function

            Friend Overridable Function GetTableParent() As TableItem
            End Function

            Friend Overridable Function GetTableSibling() As TableItem
            End Function
        End Class

        ''' <summary>
        ''' Private, so marker items are created only from TemplateEditor's own code.
        ''' </summary>
        Private Class MarkerItem
            Inherits EditorItem

            ''' <summary>
            ''' type is written in brackets because Type is a reserved word in Visual Basic. The
            ''' brackets let it be used as a parameter name.
            ''' </summary>
            Friend Sub New(ByVal editor As TemplateEditor, ByVal parentItem As EditorItem, ByVal ID As String, ByVal [type] As MarkerType)
                ' Every marker gets the fixed tag name "MARKER", whatever its type.
                MyBase.New(editor, parentItem, "MARKER", ID)
            End Sub

            ''' <summary>
            ''' Shadows the String Kind of EditorItem with a MarkerType property. Through an
            ''' EditorItem reference, the base String property is read instead.
            ''' </summary>
            Friend Shadows Property Kind() As MarkerType
                Get
                    Return MarkerType.Deleted
                End Get
                Set(ByVal value As MarkerType)
                End Set
            End Property

            ''' <summary>
            ''' Overrides, not Shadows, so this answer holds even when a marker is held through an
            ''' EditorItem reference.
            ''' </summary>
            Friend Overrides ReadOnly Property IsRemovable() As Boolean
                Get
                    ' Markers always report that they are not removable.
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' Deleted is 0, so it is the value of an unassigned MarkerType.
            ''' </summary>
            Friend Enum MarkerType
                Deleted
                ''' <summary>
                ''' Inserted is 1 and Bookmark is 2.
                ''' </summary>
                Inserted
                Bookmark
            End Enum
        End Class

        ''' <summary>
        ''' Private, so text items are created only from TemplateEditor's own code.
        ''' </summary>
        Private Class TextItem
            Inherits EditorItem

            Friend Sub New(ByVal editor As TemplateEditor, ByVal parentItem As EditorItem, ByVal ID As String, ByVal text As String)
                ' Every text item gets the fixed tag name "TEXT".
                MyBase.New(editor, parentItem, "TEXT", ID)
            End Sub

            ''' <summary>
            ''' Shadows EditorItem.Kind. Only a TextItem-typed reference reaches this property.
            ''' </summary>
            Friend Shadows ReadOnly Property Kind() As String
                Get
                    Return Nothing
                End Get
            End Property

            ''' <summary>
            ''' Overrides, so a text item answers False here even through an EditorItem reference.
            ''' </summary>
            Friend Overrides ReadOnly Property CanHaveChildren() As Boolean
                Get
                    ' Text items are always leaves and never report that they can hold children.
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' A text item never reports empty content, whatever treatNbspAsWhitespace is set to.
            ''' </summary>
            Friend Overrides ReadOnly Property IsEmptyContent(Optional ByVal treatNbspAsWhitespace As Object = True) As Boolean
                Get
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' Overrides Render and RenderHtml but not RenderEnd, so RenderEnd on a text item runs
            ''' EditorItem's version.
            ''' </summary>
            Friend Overrides Sub Render(ByRef builder As StringBuilder, Optional ByVal IDToOverride As String = "", Optional ByRef HTMLToOverride As String = Nothing)
            End Sub

            Friend Overrides Sub RenderHtml(ByRef builder As StringBuilder)
            End Sub
        End Class

        ''' <summary>
        ''' Friend and not MustInherit, so TagItem can be created directly, and TableItem extends
        ''' it.
        ''' </summary>
        Friend Class TagItem
            Inherits EditorItem

            ''' <summary>
            ''' Every name is wrapped in semicolons on both sides, so a search for ";TR;" finds the
            ''' row tag. ";T;" does not occur, even though "T" is a substring of the list. All
            ''' entries are upper case.
            ''' </summary>
            Friend Const TableTagList As String = ";TD;TH;TR;TABLE;"

            Friend Sub New(ByVal editor As TemplateEditor, ByVal parentItem As EditorItem, ByVal ID As String, ByVal tagName As String, ByVal isStartTag As Boolean, ByVal tagHTML As String)
                ' The base constructor takes the tag name before the ID, but this one takes the ID
                ' first, so the two are swapped back here. Keep both orders in mind when adding or
                ' reordering parameters.
                MyBase.New(editor, parentItem, tagName, ID)
            End Sub

            Friend Overrides ReadOnly Property CanResize() As Boolean
                Get
                    ' Tags never report that they can be resized. TableItem does not override this
                    ' property, so tables report False too.
                    Return False
                End Get
            End Property

            ''' <summary>
            ''' Shadows, not Overrides. A call to Activate through an EditorItem variable runs
            ''' EditorItem.Activate, and only a TagItem-typed reference reaches this function and
            ''' its String result.
            ''' </summary>
            Friend Shadows Function Activate() As String
                Return Nothing
            End Function

            Friend Overrides Sub Initialize()
            End Sub

            ''' <summary>
            ''' Overrides EditorItem.Render and is overridden again by TableItem, so a table renders
            ''' through TableItem.Render even from a TagItem or EditorItem reference.
            ''' </summary>
            Friend Overrides Sub Render(ByRef builder As StringBuilder, Optional ByVal IDToOverride As String = "", Optional ByRef HTMLToOverride As String = Nothing)
            End Sub

            ''' <summary>
            ''' Shadows EditorItem.Kind. Through an EditorItem reference, the base property is read.
            ''' </summary>
            Friend Shadows ReadOnly Property Kind() As String
                Get
                End Get
            End Property

            Friend ReadOnly Property TagMarkup() As String
                Get
                End Get
            End Property

            Friend Overrides ReadOnly Property IsRecordItem() As Boolean
                Get
                End Get
            End Property

            Friend Overrides Sub RenderHtml(ByRef builder As StringBuilder)
            End Sub

            Friend Sub SetTagName(ByVal tagName As String)
            End Sub

            ''' <summary>
            ''' SetAttributes and SetAttributeValue have the same parameters. TableItem shadows
            ''' SetAttributes only, so for a table, SetAttributeValue always runs this TagItem
            ''' version.
            ''' </summary>
            Friend Sub SetAttributes(ByVal name As String, ByVal value As String)
            End Sub

            Friend Sub SetAttributeValue(ByVal name As String, ByVal value As String)
            End Sub

            ''' <summary>
            ''' doIt defaults to True here and on IsCloseTag. TableItem overrides both and keeps
            ''' that default.
            ''' </summary>
            Friend Overridable Function IsOpenTag(Optional ByVal doIt As Boolean = True) As Boolean
            End Function

            Friend Overridable Function IsCloseTag(Optional ByVal doIt As Boolean = True) As Boolean
            End Function

            Friend Overrides ReadOnly Property IsFirstChild() As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' Parameterized ReadOnly properties: read as AttributeValue(name) and
            ''' HasAttribute(name).
            ''' </summary>
            Friend ReadOnly Property AttributeValue(ByVal name As String) As String
                Get
                End Get
            End Property

            Friend ReadOnly Property HasAttribute(ByVal name As String) As Boolean
                Get
                End Get
            End Property

            ''' <summary>
            ''' Overrides EditorItem.GetNextItem, and TableItem overrides it again.
            ''' </summary>
            Friend Overrides Function GetNextItem() As EditorItem
            End Function

            Friend Overrides Function GetFirstIndex() As Integer
            End Function

            ''' <summary>
            ''' Overrides EditorItem.HasSpan, and TableItem overrides it once more.
            ''' </summary>
            Friend Overrides Function HasSpan() As Boolean
            End Function
        End Class

        ''' <summary>
        ''' Friend, so other code in the assembly can hold a TemplateEditor.TableItem. It inherits
        ''' TagItem and, through it, EditorItem.
        ''' </summary>
        Friend Class TableItem
            Inherits TagItem

            Friend Sub New(ByVal editor As TemplateEditor, ByVal parentItem As EditorItem, ByVal ID As String, ByVal tagName As String, ByVal isStartTag As Boolean, ByVal startTagHTML As String)
                ' Passed straight through in TagItem's own order, with ID before tagName.
                ' TagItem's constructor is where they are swapped for EditorItem.
                MyBase.New(editor, parentItem, ID, tagName, isStartTag, startTagHTML)
            End Sub

            ''' <summary>
            ''' Shadows TagItem.Kind. Through a TagItem or EditorItem reference, the inherited
            ''' property is read instead.
            ''' </summary>
            Friend Shadows ReadOnly Property Kind() As String
                Get
                    Return Nothing
                End Get
            End Property

            Friend ReadOnly Property Items() As ArrayList
                Get
                    Return Nothing
                End Get
            End Property

            Friend Overrides Function IsCollapsedState() As Boolean
            End Function

            Friend Overrides Sub CollectValues(ByRef lookupTable As Hashtable)
            End Sub

            Friend Overrides Sub CollectItems(ByRef lookupList As ArrayList)
            End Sub

            Friend Overrides Sub AddChild(ByVal item As EditorItem)
            End Sub

            ''' <summary>
            ''' row is ByRef, so the method can replace the caller's variable as well as store it.
            ''' </summary>
            Friend Sub SetRow(ByVal rowIndex As Integer, ByRef row As EditorItem)
            End Sub

            ''' <summary>
            ''' tagStack is a non-generic Stack passed ByRef, so the method can push onto it or give
            ''' the caller a different Stack. TryFindOpenTag takes a stack the same way.
            ''' </summary>
            Friend Function CanPushTag(ByVal tag As TagItem, ByRef tagStack As Stack) As Boolean
            End Function

            ''' <summary>
            ''' tables is ByRef, so the caller's ArrayList variable can be replaced as well as
            ''' filled.
            ''' </summary>
            Friend Sub CollectNested(ByVal table As TableItem, ByRef tables As ArrayList)
            End Sub

            Friend Function IsRowOf(ByVal item As EditorItem) As Boolean
            End Function

            Friend Overrides Sub RemoveChild(ByVal item As EditorItem)
            End Sub

            Friend Overrides Sub Update()
            End Sub

            Friend Overrides Sub Validate()
            End Sub

            Friend Overrides Sub Empty()
            End Sub

            ''' <summary>
            ''' Shadows TagItem.Activate with a Sub. Through a TagItem reference the
            ''' String-returning TagItem version runs, and through an EditorItem reference the
            ''' EditorItem Sub runs.
            ''' </summary>
            Friend Shadows Sub Activate()
            End Sub

            Friend Overrides Sub Html(ByVal itemThatChanged As EditorItem)
            End Sub

            Friend Overrides Sub IsRendered(ByVal item As EditorItem)
            End Sub

            Friend Overrides Sub Detach(ByVal item As EditorItem)
            End Sub

            Friend Overrides Sub AppendChild(ByVal item As EditorItem)
            End Sub

            ''' <summary>
            ''' Shadows EditorItem.Deactivate. Only a TableItem-typed reference gets this EditorItem
            ''' result; through an EditorItem reference the base Sub runs.
            ''' </summary>
            Friend Shadows Function Deactivate() As EditorItem
            End Function

            Friend Overrides Function CountChildren() As Integer
            End Function

            Friend Overrides Function CountRows() As Integer
            End Function

            Friend Overrides Function CountDescendants() As Integer
            End Function

            Friend Overrides Function CountColumns() As Integer
            End Function

            Friend Overrides Function GetTableRoot() As TableItem
            End Function

            Friend Overrides Function GetTableParent() As TableItem
            End Function

            Friend Overrides Function GetTableSibling() As TableItem
            End Function

            ''' <summary>
            ''' The outputs are named row and rowIndex here but item and index in EditorItem. Named
            ''' arguments must use the names of the reference's declared type.
            ''' </summary>
            Friend Overrides Function TryFindById(ByVal itemID As String, ByRef row As EditorItem, ByRef rowIndex As Integer) As Boolean
            End Function

            Friend Overrides Function TryGetRow(ByVal rowIndex As Integer, ByRef row As EditorItem, Optional ByVal ignoreSpan As Boolean = False) As Boolean
            End Function

            Friend Overrides Function GetDepth() As Integer
            End Function

            Friend Overrides Function GetRowSpan() As Integer
            End Function

            Friend Overrides Function GetColSpan() As Integer
            End Function

            ''' <summary>
            ''' Both parameters are ByRef, so the caller's table and cell variables can be
            ''' overwritten as well as read.
            ''' </summary>
            Friend Function FindRow(ByRef table As TableItem, ByRef cell As EditorItem) As EditorItem
            End Function

            ''' <summary>
            ''' GetTableAt and HasTableAt take the same index and the same optional flags, both
            ''' defaulting to False. One returns the table and the other only a Boolean.
            ''' </summary>
            Friend Function GetTableAt(ByVal index As Integer, Optional ByVal includeNested As Boolean = False, Optional ByVal ignoreSpan As Boolean = False) As TableItem
            End Function

            Friend Function HasTableAt(ByVal index As Integer, Optional ByVal includeNested As Boolean = False, Optional ByVal ignoreSpan As Boolean = False) As Boolean
            End Function

            Friend Overrides Function TryFindCell(ByVal itemID As String, ByRef cell As EditorItem, ByRef cellIndex As Integer) As Boolean
            End Function

            Friend Overrides Function TryGetCellAt(ByVal cellIndex As Integer, ByRef cell As EditorItem, Optional ByVal ignoreSpan As Boolean = False) As Boolean
            End Function

            Friend Overrides Function TryGetCell(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByRef cell As TableItem) As Boolean
            End Function

            Friend Overrides Function TryFindByTag(ByVal itemID As String, ByRef item As EditorItem, ByRef index As Integer) As Boolean
            End Function

            Friend Overrides Function TryGetByIndex(ByVal itemIndex As Integer, ByRef item As EditorItem) As Boolean
            End Function

            ''' <summary>
            ''' rows is ByRef, like the other collecting methods of this class.
            ''' </summary>
            Friend Sub CollectRowItems(ByRef rows As ArrayList)
            End Sub

            Friend Overrides Function GetLastChild() As EditorItem
            End Function

            Friend Overrides Function GetNextSibling() As EditorItem
            End Function

            Friend Overrides Function GetNextItem() As EditorItem
            End Function

            Friend Overrides Function GetPreviousItem() As EditorItem
            End Function

            Friend Overrides Sub FindAdjacent(ByVal desiredTagName As String, ByRef foundSelectedItem As Boolean, ByRef previousItem As EditorItem, ByRef nextItem As EditorItem)
            End Sub

            Friend Overrides Function HasSpan() As Boolean
            End Function

            Friend Overrides Function IsOpenTag(Optional ByVal doIt As Boolean = True) As Boolean
            End Function

            Friend Overrides Function IsCloseTag(Optional ByVal doIt As Boolean = True) As Boolean
            End Function

            ''' <summary>
            ''' ShowRows and HideRows both default doIt to True, like IsOpenTag and IsCloseTag.
            ''' </summary>
            Friend Function ShowRows(Optional ByVal doIt As Boolean = True) As Boolean
            End Function

            Friend Function HideRows(Optional ByVal doIt As Boolean = True) As Boolean
            End Function

            ''' <summary>
            ''' Shadows TagItem.SetAttributes. Through a TagItem reference the TagItem Sub runs and
            ''' no Boolean comes back.
            ''' </summary>
            Friend Shadows Function SetAttributes(ByVal name As String, ByVal value As String) As Boolean
            End Function

            Friend Overrides Function IsFooterItem() As Boolean
            End Function

            Friend Overrides ReadOnly Property IsTableItem() As Boolean
                Get
                End Get
            End Property

            Friend Overrides Sub Render(ByRef builder As StringBuilder, Optional ByVal IDToOverride As String = "", Optional ByRef HTMLToOverride As String = Nothing)
            End Sub

            ''' <summary>
            ''' Shadows EditorItem.IsEmptyItem with a different return type. Through an EditorItem
            ''' reference the Boolean version runs instead.
            ''' </summary>
            Friend Shadows Function IsEmptyItem() As EditorItem
                Return Nothing
            End Function

            ''' <summary>
            ''' found and items are both ByRef, so the method sets the flag and can fill or replace
            ''' the caller's list.
            ''' </summary>
            Friend Sub CollectItemsWithFlag(ByRef found As Boolean, ByRef items As ArrayList)
            End Sub

            Friend Function TryGetFlag(ByVal name As String, ByRef flag As Boolean) As Boolean
            End Function

            ''' <summary>
            ''' Takes the tag, a ByRef index output and a ByRef Stack, the same Stack type that
            ''' CanPushTag receives.
            ''' </summary>
            Friend Function TryFindOpenTag(ByVal tag As TagItem, ByRef index As Integer, ByRef tagStack As Stack) As Boolean
            End Function

            ''' <summary>
            ''' TryFindIndex, TryGetIndex and TryFindPosition share one signature: an item ID in and
            ''' a ByRef index out, with the Boolean result reporting success.
            ''' </summary>
            Friend Function TryFindIndex(ByVal itemID As String, ByRef index As Integer) As Boolean
            End Function

            Friend Function TryGetIndex(ByVal itemID As String, ByRef index As Integer) As Boolean
            End Function

            Friend Function TryFindPosition(ByVal itemID As String, ByRef index As Integer) As Boolean
            End Function

            Friend Overrides Sub RenderHtml(ByRef builder As StringBuilder)
            End Sub

            ''' <summary>
            ''' Shadows EditorItem.IsRoot with an ArrayList result. Through an EditorItem reference
            ''' the Boolean version runs instead.
            ''' </summary>
            Friend Shadows Function IsRoot() As ArrayList
            End Function

            Friend Overrides Sub RenderEnd(ByRef builder As StringBuilder)
            End Sub

            Friend Overrides Sub Clear()
            End Sub

            Friend Overrides Sub ClearChildren()
            End Sub

            Friend Overrides Function GetLastIndex() As Integer
            End Function

            Friend Overrides Function GetIndex() As Integer
            End Function

            Friend Overrides Function IndexOfChild(ByVal item As EditorItem) As Integer
            End Function

            ''' <summary>
            ''' Overrides EditorItem.TryGetItemAt, whose first parameter is named index. A
            ''' named-argument call through a TableItem reference must say GENStartTagIndex instead.
            ''' </summary>
            Friend Overrides Function TryGetItemAt(ByVal GENStartTagIndex As Integer, ByRef item As EditorItem) As Boolean
            End Function

            Friend Overrides Function CanNest() As Boolean
            End Function

            Friend Overrides Function CanSplit() As Boolean
            End Function

            Friend Overrides Function CanJoin() As Boolean
            End Function

            ''' <summary>
            ''' Keeps EditorItem's default of False for ignoreTotalsHeadings, as an override must.
            ''' </summary>
            Friend Overrides Function IsSelected(Optional ByVal ignoreTotalsHeadings As Boolean = False) As Boolean
            End Function

            Friend Overrides Function IsExpandable() As Boolean
            End Function

            Friend Overrides Function GetNestingLevel() As Integer
            End Function

            Friend Overrides Function GetLastCell() As EditorItem
            End Function

            Friend Overrides Function GetPreviousSibling() As EditorItem
            End Function

            Friend Overrides Function GetSiblingAfter(ByVal item As EditorItem) As EditorItem
            End Function

            Friend Overrides Function GetInsertionPoint(ByVal currentRow As EditorItem, ByVal currentCell As EditorItem) As EditorItem
            End Function

            Friend Overrides Function GetCommonAncestor(ByVal currentRow As EditorItem, ByVal currentCell As EditorItem) As EditorItem
            End Function

            Friend Overrides Function GetSiblingBefore(ByVal item As EditorItem) As EditorItem
            End Function

            ''' <summary>
            ''' Compare must return a negative number, zero or a positive number, and must do so
            ''' consistently, as IComparer requires for ArrayList.Sort. Inconsistent results leave
            ''' the order undefined or can make the sort throw.
            ''' </summary>
            Private Class ItemComparer
                Implements IComparer

                ''' <summary>
                ''' Declared Public, but the class is Private inside TableItem, so only TableItem's
                ''' code can create an ItemComparer.
                ''' </summary>
                Public Sub New()
                End Sub

                ''' <summary>
                ''' Friend, but it implements IComparer.Compare, so ArrayList.Sort and any other
                ''' holder of an IComparer can call it. Both arguments arrive as Object.
                ''' </summary>
                Friend Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements IComparer.Compare
                End Function
            End Class
        End Class

        ''' <summary>
        ''' DoNotDelete is 0, so it is the value of an unassigned field of this type.
        ''' </summary>
        Friend Enum DeleteEmptyStatus
            DoNotDelete
            ''' <summary>
            ''' DeleteWithPrompting is 1 and Delete is 2.
            ''' </summary>
            DeleteWithPrompting
            Delete
        End Enum

        ''' <summary>
        ''' There is no Left member. Below is the default direction in CanDrop and ValidateDrop.
        ''' </summary>
        Friend Enum DragDirection
            ''' <summary>
            ''' Above is 0, Below is 1 and Right is 2, so the Below default is not the zero value.
            ''' </summary>
            Above
            Below
            Right
        End Enum

        ''' <summary>
        ''' None is 0, so it is the value of an unassigned field of this type.
        ''' </summary>
        Friend Enum GenMenu
            None
            ''' <summary>
            ''' FieldValue is 1.
            ''' </summary>
            FieldValue
        End Enum

        ''' <summary>
        ''' None is 0, so an unassigned PanelMenuType reads as None.
        ''' </summary>
        Friend Enum PanelMenuType
            None
            ''' <summary>
            ''' Record is 1 and Table is 2.
            ''' </summary>
            Record
            Table
        End Enum

        ''' <summary>
        ''' Members are numbered from 0 in declaration order (Left = 0, Center = 1, Justify = 2,
        ''' Right = 3, Unknown = 4). Inserting a member shifts the value of every member after it.
        ''' </summary>
        Friend Enum TextAlignmentType
            Left
            Center
            Justify
            Right
            Unknown
        End Enum

        ''' <summary>
        ''' Numbered from 0 in declaration order, so Baseline is 0 and Unknown is 8. Inserting a
        ''' member shifts the value of every member after it.
        ''' </summary>
        Friend Enum VerticalAlignmentType
            Baseline
            ''' <summary>
            ''' Values follow declaration order, not position on the page: Bottom is 1, Middle 2,
            ''' Subscript 3, Superscript 4, TextTop 5, TextBottom 6 and Top 7.
            ''' </summary>
            Bottom
            Middle
            Subscript
            Superscript
            TextTop
            TextBottom
            Top
            Unknown
        End Enum
    End Class

End Namespace
