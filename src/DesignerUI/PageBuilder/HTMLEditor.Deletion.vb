Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports BaseClasses.Utils.StringUtils
Imports Microsoft.ApplicationBlocks.ExceptionManagement
Imports Microsoft.Win32

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI.PageBuilder

Partial Public Class HTMLEditor
    Inherits HTMLUpdator

    Private _columnIndex As Integer
    Private _autoDelete As DeleteEmptyStatus

    Private Function SoonToBeExtinctTypes(ByRef extinctTypes As String) As Boolean
        'This function returns whether the currently selected item is inside a panel
        'and there are no tags of that type (field values, filters, searches, or buttons)

        'Also, the parameter extinctTypes is modified to contain the types of tags
        'in the panel which will soon be extinct if this item is removed

        extinctTypes = ""
        Dim isFieldValues As Boolean = False
        Dim isFilters As Boolean = False
        Dim isSearches As Boolean = False

        Dim willBeExtinct As Boolean = False

        Dim tempItem As BaseItem = MostRecentlySelectedItem
        ' Returns False with an empty extinctTypes when nothing is selected, the item has no
        ' panel, or the panel's tag range cannot be found.
        If IsNothing(tempItem) Then Return False

        Dim ps As RecordInfo = tempItem.RecordPanel
        If IsNothing(ps) Then Return False

        Dim index As Integer = GetPanelIndex(tempItem)
        Dim startPanelTagID As String
        Dim endPanelTagID As String

        If GetPanelTagIDRange(index, startPanelTagID, endPanelTagID) Then
            Dim parentItem As BaseItem = Nothing
            If Not IsNothing(ps) Then
                parentItem = ps.Item
            End If

            ' When the panel itself is selected the whole panel is going away, so no per-type
            ' warning is built and the function returns False.
            If Not IsNothing(parentItem) AndAlso Not parentItem.IsSelectedIndirectly Then
                'Hidden button checking: if user explicitly selects a hidden button
                'both in the panel and using the properties tree for the button,
                'then the hidden button itself should not fall into the willBeExtinct category
                '(so it won't have the modal window)
                If parentItem.TagName = "GEN:RECORD" Then
                    ' Only the panel's own button instances are checked here: OK, Save and Cancel
                    ' for a record panel; Edit, Delete, Export, Save, New and Add for a table
                    ' panel. Any one of them selected indirectly is enough to warn.
                    If Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.OKButton)) AndAlso _
                            Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.OKButton).Item) AndAlso _
                            ps.GetButton(PanelTemplate.ButtonActionTypes.OKButton).Item.IsSelectedIndirectly Then
                        willBeExtinct = True
                    ElseIf Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.SaveButton)) AndAlso _
                            Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.SaveButton).Item) AndAlso _
                            ps.GetButton(PanelTemplate.ButtonActionTypes.SaveButton).Item.IsSelectedIndirectly Then
                        willBeExtinct = True
                    ElseIf Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.CancelButton)) AndAlso _
                            Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.CancelButton).Item) AndAlso _
                            ps.GetButton(PanelTemplate.ButtonActionTypes.CancelButton).Item.IsSelectedIndirectly Then
                        willBeExtinct = True
                    End If
                ElseIf parentItem.TagName = "GEN:TABLE" Then
                    If Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.EditButton)) AndAlso _
                            Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.EditButton).Item) AndAlso _
                            ps.GetButton(PanelTemplate.ButtonActionTypes.EditButton).Item.IsSelectedIndirectly Then
                        willBeExtinct = True
                    ElseIf Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.DeleteButton)) AndAlso _
                            Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.DeleteButton).Item) AndAlso _
                            ps.GetButton(PanelTemplate.ButtonActionTypes.DeleteButton).Item.IsSelectedIndirectly Then
                        willBeExtinct = True
                    ElseIf Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.ExportButton)) AndAlso _
                            Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.ExportButton).Item) AndAlso _
                            ps.GetButton(PanelTemplate.ButtonActionTypes.ExportButton).Item.IsSelectedIndirectly Then
                        willBeExtinct = True
                    ElseIf Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.SaveButton)) AndAlso _
                            Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.SaveButton).Item) AndAlso _
                            ps.GetButton(PanelTemplate.ButtonActionTypes.SaveButton).Item.IsSelectedIndirectly Then
                        willBeExtinct = True
                    ElseIf Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.NewButton)) AndAlso _
                            Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.NewButton).Item) AndAlso _
                            ps.GetButton(PanelTemplate.ButtonActionTypes.NewButton).Item.IsSelectedIndirectly Then
                        willBeExtinct = True
                    ElseIf Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.AddButton)) AndAlso _
                            Not IsNothing(ps.GetButton(PanelTemplate.ButtonActionTypes.AddButton).Item) AndAlso _
                            ps.GetButton(PanelTemplate.ButtonActionTypes.AddButton).Item.IsSelectedIndirectly Then
                        willBeExtinct = True
                    End If
                End If

                'This issue wouldn't happen if we just only checked
                'if we had some screen to show for each element that is
                'native to IM (such as field values, filters etc.)
                'However, in some applications filters and fieldvalues are
                'the only intrenisc elements that can be placed within a panel
                'and thus they do not have screens to show.
                'So we may need to adapt, and implement specific action (i.e.
                'modal windows) when a user is attempting to
                'delete the *last* one of these specific items in a panel

                'Note that hidden buttons can be explicitly selected, so they are
                'different (and they are handled above, willBeExtinct is only set if the
                'hidden button was explicitly selected both at design-time and runtime)

                Dim willSetFieldsToFalse As Boolean = True
                Dim willBeExtinctFieldValues As Boolean = False

                Dim willSetFiltersToFalse As Boolean = True
                Dim willBeExtinctFilters As Boolean = False

                Dim willSetSearchesToFalse As Boolean = True
                Dim willBeExtinctSearches As Boolean = False

                Dim willSetButtonsToFalse As Boolean = True

                Dim startIndex, endIndex, index2 As Integer
                Dim itemList As ArrayList = LookupList()

                startIndex = FindItemIndexInLookupList(itemList, startPanelTagID)
                endIndex = FindItemIndexInLookupList(itemList, endPanelTagID)

                Dim tagItem As BaseItem
                Dim item As Object

                Dim aboveFilter As FilterInfo
                Dim aFI As HTMLItem
                Dim filterName As String

                Dim bi As HTMLItem
                Dim finalTagName As String
                Dim keyString As String

                Dim hasButtonsEvenHidden As Boolean = False

                ' Scans the lookup list from the panel's start tag to its end tag inclusive; items
                ' outside the panel are not counted.
                For index2 = startIndex To endIndex
                    item = itemList.Item(index2)
                    tagItem = CType(item, BaseItem)
                    finalTagName = tagItem.TagName

                    If finalTagName = "GEN:FIELDVALUE" Then
                        willBeExtinctFieldValues = True

                        'Only return true if every single field in the panel is selected
                        If willSetFieldsToFalse AndAlso tagItem.IsSelectedIndirectly Then
                            willSetFieldsToFalse = True
                        Else
                            willSetFieldsToFalse = False
                        End If

                    ElseIf finalTagName = "GEN:FIELDFILTER" Then
                        aFI = CType(CType(tagItem, HTMLEditor.HTMLItem), HTMLEditor.HTMLItem)
                        filterName = aFI("NAME")

                        ' Only filters the panel reports in AboveTable format count; other field
                        ' filters are ignored.
                        aboveFilter = ps.GetFilter(filterName, FilterInfo.FilterFormatType.AboveTable)
                        If Not IsNothing(aboveFilter) Then
                            If aboveFilter.Format = FilterInfo.FilterFormatType.AboveTable Then
                                willBeExtinctFilters = True
                                ' An unselected filter clears the flag directly, which gives the
                                ' same all-selected rule as the other types.
                                If Not tagItem.IsSelectedIndirectly Then
                                    willSetFiltersToFalse = False
                                End If
                            End If
                        End If

                    ElseIf finalTagName = "GEN:SEARCHFILTER" Then
                        willBeExtinctSearches = True
                        'Only return true if every single field in the panel is selected
                        If willSetSearchesToFalse AndAlso tagItem.IsSelectedIndirectly Then
                            willSetSearchesToFalse = True
                        Else
                            willSetSearchesToFalse = False
                        End If
                    ElseIf finalTagName = "GEN:BUTTON_IGNORE" AndAlso _
                            parentItem.TagName <> "GEN:RECORD" Then
                        'If this is a table panel and we attempt to delete a Cancel, Delete
                        'Edit, Export, Save, New, Add, OK or View button then ask the user
                        'to confirm that they want to delete *all* buttons of this type.

                        bi = CType(CType(tagItem, HTMLEditor.HTMLItem), HTMLEditor.HTMLItem)
                        keyString = bi.Attribute("NAME")
                        ' A button counts when its NAME starts or ends with one of the listed
                        ' action type names.
                        If keyString.StartsWith(PanelTemplate.ButtonActionTypes.AddButton.ToString) OrElse _
                            keyString.EndsWith(PanelTemplate.ButtonActionTypes.AddButton.ToString) OrElse _
                            keyString.StartsWith(PanelTemplate.ButtonActionTypes.CancelButton.ToString) OrElse _
                            keyString.EndsWith(PanelTemplate.ButtonActionTypes.CancelButton.ToString) OrElse _
                            keyString.StartsWith(PanelTemplate.ButtonActionTypes.DeleteButton.ToString) OrElse _
                            keyString.EndsWith(PanelTemplate.ButtonActionTypes.DeleteButton.ToString) OrElse _
                            keyString.StartsWith(PanelTemplate.ButtonActionTypes.EditButton.ToString) OrElse _
                            keyString.EndsWith(PanelTemplate.ButtonActionTypes.EditButton.ToString) OrElse _
                            keyString.StartsWith(PanelTemplate.ButtonActionTypes.ExportButton.ToString) OrElse _
                            keyString.EndsWith(PanelTemplate.ButtonActionTypes.ExportButton.ToString) OrElse _
                            keyString.StartsWith(PanelTemplate.ButtonActionTypes.NewButton.ToString) OrElse _
                            keyString.EndsWith(PanelTemplate.ButtonActionTypes.NewButton.ToString) OrElse _
                            keyString.StartsWith(PanelTemplate.ButtonActionTypes.OKButton.ToString) OrElse _
                            keyString.EndsWith(PanelTemplate.ButtonActionTypes.OKButton.ToString) OrElse _
                            keyString.StartsWith(PanelTemplate.ButtonActionTypes.SaveButton.ToString) OrElse _
                            keyString.EndsWith(PanelTemplate.ButtonActionTypes.SaveButton.ToString) OrElse _
                            keyString.StartsWith(PanelTemplate.ButtonActionTypes.ViewButton.ToString) OrElse _
                            keyString.EndsWith(PanelTemplate.ButtonActionTypes.ViewButton.ToString) Then

                            ' Visibility is not checked, so every matching button in the panel
                            ' counts, hidden ones included.
                            hasButtonsEvenHidden = True

                            'Only return true if every single field in the panel is selected
                            If willSetButtonsToFalse AndAlso tagItem.IsSelectedIndirectly Then
                                willSetButtonsToFalse = True
                            Else
                                willSetButtonsToFalse = False
                            End If
                        End If
                    End If
                Next

                ' A type is reported only if the panel has at least one such tag and every one of
                ' them is selected indirectly; with 3 field values and only 2 selected, field
                ' values are not reported.
                If willBeExtinctFieldValues AndAlso willSetFieldsToFalse Then
                    isFieldValues = True
                End If
                If willBeExtinctFilters AndAlso willSetFiltersToFalse Then
                    isFilters = True
                End If
                If willBeExtinctSearches AndAlso willSetSearchesToFalse Then
                    isSearches = True
                End If
                ' Buttons count only when at least one matching button was found and every one of
                ' them is selected.
                If hasButtonsEvenHidden AndAlso willSetButtonsToFalse Then
                    willBeExtinct = True
                End If
            End If
        End If

        If isFieldValues Then
            If extinctTypes <> "" Then
                extinctTypes = extinctTypes & ", "
            End If
            extinctTypes = extinctTypes & "field values"
        End If

        If isFilters Then
            If extinctTypes <> "" Then
                extinctTypes = extinctTypes & ", "
            End If

            ' The "and " goes before the last type listed: field values and filters alone give
            ' "field values, and filters"; all four give "field values, filters, searches, and
            ' button of this type".
            If isFieldValues AndAlso Not isSearches AndAlso Not willBeExtinct Then
                'this holds only when willSetFiltersToFalse is also true
                extinctTypes = extinctTypes & "and "
            End If
            extinctTypes = extinctTypes & "filters"
        End If

        If isSearches Then
            If extinctTypes <> "" Then
                extinctTypes = extinctTypes & ", "
            End If
            If (isFieldValues OrElse isFilters) AndAlso Not willBeExtinct Then
                'this holds only when willSetSerachesToFalse is also true
                extinctTypes = extinctTypes & "and "
            End If
            extinctTypes = extinctTypes & "searches"
        End If

        If willBeExtinct Then
            If extinctTypes <> "" Then
                extinctTypes = extinctTypes & ", "
            End If
            If isFieldValues OrElse isFilters OrElse isSearches Then
                'this holds only when willSetButtonsToFalse is also true
                extinctTypes = extinctTypes & "and "
            End If
            extinctTypes = extinctTypes & "button of this type"
        End If

        If isFieldValues OrElse isFilters OrElse isSearches OrElse willBeExtinct Then
            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' Deletes every tag between the panel's start and end tags, then points itemToSelect at the
    ''' panel now found at the same index.
    ''' </summary>
    Private Sub DeletePanel(ByVal item As BaseItem, Optional ByRef itemToSelect As BaseItem = Nothing)
        'Deletes the panel that this item is in (if it is not in a panel
        'then don't do anything)

        If Not item.IsAPanel Then
            Return
        End If
        _autoDelete = DeleteEmptyStatus.[Delete]

        Dim index As Integer = GetPanelIndex(item)
        If index >= 0 Then
            Dim startPanelTagId As String
            Dim endPanelTagId As String

            If GetPanelTagIDRange(index, startPanelTagId, endPanelTagId) Then
                Dim startIndex, endIndex, index2 As Integer
                Dim itemList As ArrayList = LookupList()

                ' endIndex receives the index of the panel's start tag and startIndex that of its
                ' end tag, so the deletion loop below runs from the start tag forward to the end
                ' tag inclusive.
                endIndex = FindItemIndexInLookupList(itemList, startPanelTagId)
                startIndex = FindItemIndexInLookupList(itemList, endPanelTagId)

                Dim deletedItem As BaseItem
                Dim startTagItem As BaseItem
                ' The start tag's RecordPanel identifies the panel whose child panels are detached
                ' below.
                startTagItem = CType(itemList.Item(endIndex), BaseItem)
                Dim ps As RecordInfo
                ps = startTagItem.RecordPanel

                'Alert other panels which may still be children of the panel that will soon be deleted
                If startTagItem.IsHTML AndAlso _
                Not IsNothing(ps) Then
                    Dim currentPageInfo As PageInfo
                    currentPageInfo = GetPageInfo()

                    Dim tempPS As RecordInfo
                    Dim temp As Integer
                    Dim tempCompositor As ComponentAttributeGroup
                    ' Records are read by index until GetRecord returns Nothing; at most 10000 are
                    ' examined.
                    For temp = 0 To 9999
                        tempPS = currentPageInfo.GetRecord(temp)
                        If IsNothing(tempPS) Then Exit For

                        ' Only child panels whose parent is this panel and which are not
                        ' themselves being deleted are detached.
                        If tempPS.Name <> ps.Name AndAlso _
                        Not IsNothing(tempPS.ParentRecord) AndAlso _
                        tempPS.ParentRecord.Name = ps.Name AndAlso _
                        Not tempPS.Item.IsSelectedIndirectly Then

                            tempCompositor = PagePropertiesPageUtils.GetCompositor(ComponentBinding, tempPS.Name)
                            If Not IsNothing(tempCompositor) Then
                                'just slapping these attributes centily in case I missed
                                'a bug where some panels used to have these but no longer
                                'have them as passthroughs
                                If tempCompositor.IsPassthroughAttributePresent("ParentControlName") Then
                                    tempCompositor.RemoveProperty("ParentControlName", False)
                                End If
                                If tempCompositor.IsPassthroughAttributePresent("ParentIdField") Then
                                    tempCompositor.RemoveProperty("ParentIdField", False)
                                End If

                                MessageBox.Show("The " & tempPS.Name & " panel shows the child table details for the " & _
                                                ps.Name & " panel.  Because " & ps.Name & " is being deleted, " & tempPS.Name & _
                                                " will now show all records from its database table.", _
                                                "Orphaned Detail Panel", _
                                                MessageBoxButtons.OK, _
                                                MessageBoxIcon.Warning)
                            End If
                        End If
                    Next
                End If

                For index2 = endIndex To startIndex
                    deletedItem = CType(itemList.Item(index2), BaseItem)
                    deletedItem.Delete()
                Next

                'Currently this function is called before we modify the page
                'so we can't really keep track of which tags we are deleting very well.
                'Instead we re-calculate the indices to use based off our current page
                'and set the item to select right here:
                If GetPanelTagIDRange(index, startPanelTagId, endPanelTagId) Then
                    itemToSelect = CType(_lookupTable(startPanelTagId), BaseItem)
                ElseIf GetPanelTagIDRange(index - 1, startPanelTagId, endPanelTagId) Then
                    itemToSelect = CType(_lookupTable(startPanelTagId), BaseItem)
                End If
            End If
        End If

        'Deselects the item
        item.Selected = False
    End Sub


    Public Function [Delete]() As Boolean
        ' While the code editor has focus nothing is deleted and True is returned.
        If MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.ContainsFocus Then
            Return True
        End If

        Return DeleteSelectedTags(True, False)
    End Function

    ''' <summary>
    ''' Selects the Save, Cancel and OK buttons of the last single-record panel, but only when every
    ''' single-record panel with an item is selected indirectly. Multi-record panels are ignored,
    ''' and a panel whose Item is Nothing counts as selected.
    ''' </summary>
    Public Sub SelectButtonsIfAllRecordsDeleted()
        Dim pi As PageInfo = _pageinfo
        Dim panelWithAllSelected As RecordInfo = Nothing
        Dim numSelectedPanels As Integer = 0
        Dim lastSelectedPanelIndex As Integer = 0
        Dim indexToRecord As Integer = 0

        For indexToRecord = 0 To 9999
            panelWithAllSelected = pi.GetRecord(indexToRecord)
            If IsNothing(panelWithAllSelected) Then Exit For

            If panelWithAllSelected.CanHaveMultipleRecords = False Then
                If Not IsNothing(panelWithAllSelected.Item) AndAlso Not panelWithAllSelected.Item.IsSelectedIndirectly Then
                    Exit Sub
                Else
                    numSelectedPanels = numSelectedPanels + 1
                    lastSelectedPanelIndex = indexToRecord
                End If
            End If
        Next

        ' Stops when the page has no single-record panel.
        If numSelectedPanels = 0 Then Exit Sub

        panelWithAllSelected = pi.GetRecord(lastSelectedPanelIndex)
        If IsNothing(panelWithAllSelected) Then Exit Sub

        Dim okButton As ButtonInfo = panelWithAllSelected.GetButton(PanelTemplate.ButtonActionTypes.OKButton)
        Dim saveButton As ButtonInfo = panelWithAllSelected.GetButton(PanelTemplate.ButtonActionTypes.SaveButton)
        Dim cancelButton As ButtonInfo = panelWithAllSelected.GetButton(PanelTemplate.ButtonActionTypes.CancelButton)

        If Not IsNothing(saveButton) AndAlso Not IsNothing(saveButton.Item) Then saveButton.Item.Selected = True

        If Not IsNothing(cancelButton) AndAlso Not IsNothing(cancelButton.Item) Then cancelButton.Item.Selected = True

        If Not IsNothing(okButton) AndAlso Not IsNothing(okButton.Item) Then
            okButton.Item.Selected = True
            ' The nearest table of the OK button is selected only when all its nestable children
            ' are selected or empty.
            Dim tableItem As HTMLEditor.HTMLItem = okButton.Item.FindNearestTable()
            If Not IsNothing(tableItem) AndAlso tableItem.AreAllNestableChildrenSelectedOrEmpty() Then
                tableItem.Selected = True
            End If
        End If
    End Sub

    'Deletes all highlighted items in the editor control.
    'Will also make a prompt if the item being deleted will no
    'longer contain a field value after the deletion.
    Public Function [DeleteSelectedTags](Optional ByVal showWarnings As Boolean = True, Optional ByVal saveParameters As Boolean = False) As Boolean
        If Not IsEditable Then
            Return False
        End If

        Dim item As HTMLEditor.HTMLItem = CType(MostRecentlySelectedItem, HTMLEditor.HTMLItem)
        Dim itemList As ArrayList = LookupList()

        'Do nothing if nothing is selected.
        If IsNothing(item) Then
            Dim bItem As HTMLEditor.BaseItem
            ' The first selected item in lookup-list order is taken as the one meant.
            For Each bItem In itemList
                'try to guess what item user was refering to
                If bItem.Selected Then
                    MostRecentlySelectedItem = bItem
                    item = CType(MostRecentlySelectedItem, HTMLEditor.HTMLItem)
                    Exit For
                End If
            Next
        End If

        If IsNothing(item) Then
            ' With showWarnings False an empty selection returns False silently.
            If showWarnings Then
                MessageBox.Show("Please select a component to delete.", "Nothing to Delete", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Return False
        End If

        ' A custom control (a GEN:CONTROL with a Group) is deleted together with every GEN:CONTROL
        ' of the same Group, the code regions named after that group in SourceCode and
        ' ControlsCode, and its compositor. Any other tag, a plain GEN:CONTROL too, alone.
        If item.TagName = "GEN:CONTROL" AndAlso GetHtmlAttrib("Group", item.TagHTML) <> "" Then
            Dim partialOutput As String
            Dim groupName As String = GetHtmlAttrib("Group", item.TagHTML)
            Dim localController As CodeParser
            Dim found As Boolean

            'Delete this element from the page itself
            Dim result As Boolean = DeleteTagItem(item, showWarnings)

            ' Each pass re-reads the lookup list and stops at the first successful delete, since
            ' deleting changes the list being walked. The loop ends after a full pass deletes
            ' nothing; a control that fails to delete shows a message and the scan moves on.
            Do
                found = False

                'Search for others with the same group ID to delete them too
                itemList = LookupList()
                For Each bEItem As Object In itemList
                    ' Text and marker items are skipped; every other entry is cast to HTMLItem to
                    ' read its tag.
                    If Not ((TypeOf bEItem Is HTMLEditor.TextItem) OrElse (TypeOf bEItem Is HTMLEditor.MarkerItem)) Then
                        Dim cItem As HTMLEditor.HTMLItem = CType(bEItem, HTMLEditor.HTMLItem)

                        Dim tagHTML As String = cItem.TagHTML

                        'Try to delete other controls with the same attributes
                        If cItem.TagName = "GEN:CONTROL" AndAlso _
                            groupName = GetHtmlAttrib("Group", tagHTML) Then

                            ' DeleteTagItem deletes whatever is selected, so only this control is
                            ' left selected before the call.
                            DeselectAll(False)
                            cItem.Selected = True
                            MostRecentlySelectedItem = cItem

                            found = DeleteTagItem(cItem, showWarnings)
                            If found Then
                                result = True
                                Exit For
                            Else
                                MsgBox("Unable to delete Customization element from HTML:" & vbCrLf & _
                                tagHTML)
                            End If
                        End If
                    End If
                Next
            Loop While (found)

            DeselectAll(False)
            'and then fix the source code to remove the customization
            partialOutput = SourceCode
            localController = CodeManager.GetParsedString(partialOutput)
            ' Keep removing regions named after the group until none remains; Contents is written
            ' back and the parser refreshed after every removal so the next search sees the
            ' updated code.
            Do
                found = localController.ReplaceRegion(groupName, "", "", True, False, True, True)
                If found Then
                    result = True
                    SourceCode = localController.Contents
                    localController.Refresh(True)
                End If
            Loop While (found)

            'and fix up the controls code to remove the customization.
            partialOutput = ControlsCode
            localController = CodeManager.GetParsedString(partialOutput)
            Do
                found = localController.ReplaceRegion(groupName, "", "", True, False, True, True)
                If found Then
                    result = True
                    ControlsCode = localController.Contents
                    localController.Refresh(True)
                End If
            Loop While (found)

            ' With saveParameters the group's compositor is kept; otherwise it is removed along
            ' with the controls and code.
            If Not saveParameters Then
                If ComponentBinding.IsCompositorExisting(groupName) Then
                    ComponentBinding.RemoveCompositor(groupName)
                End If
            End If

            Return result
        End If

        Return DeleteTagItem(item, showWarnings)
    End Function

    ''' <summary>
    ''' Deletes all selected tags, then selects a nearby remaining item. Returns True when at least
    ''' one tag was selected for deletion, and False on an empty selection, a cancelled warning or
    ''' an exception.
    ''' </summary>
    Public Function DeleteTagItem(ByVal recentSelect As HTMLEditor.HTMLItem, ByVal showWarnings As Boolean) As Boolean
        Dim result As Boolean = False
        Dim deletedTags As Boolean = False
        Try
            Dim table As HTMLEditor.BaseItem

            ' Every exit path, including the cancelled warning and exceptions, reaches EndEdit in
            ' the Finally block.
            BeginEdit()
            _autoDelete = DeleteEmptyStatus.[Delete]

            'Try to figure out which TagItem to select after deletion
            Dim originalParent As HTMLEditor.BaseItem = recentSelect.ParentItem
            Dim itemToSelect As HTMLEditor.BaseItem = Nothing
            Dim tempItemToSelectPanel As HTMLEditor.BaseItem = Nothing
            Dim tempItemToSelectNonPanel As HTMLEditor.BaseItem = Nothing


            If showWarnings Then
                Dim extinctTypes As String = ""
                If SoonToBeExtinctTypes(extinctTypes) Then
                    Dim warningString As String = "You are attempting to delete the remaining " & extinctTypes & _
                    " in a panel.Doing so will mean that this entire panel will need " & _
                    "to be rebuilt if you wish to add " & extinctTypes & _
                    " in the future, which will lose any customizations to the panel.  Continue?"
                    Dim response As Integer = MessageBox.Show(warningString, "Delete Remaining Items", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)

                    ' Cancel returns False before anything is deleted.
                    If response <> DialogResult.OK Then
                        Return False
                    End If
                End If
            End If

            ' Selection is bubbled up twice because SelectCorrespondingTags and
            ' SelectButtonsIfAllRecordsDeleted can add selected items between the two calls.
            BubbleUpSelection(Not showWarnings)

            'If the user explicitly selected items in both a record and table,
            'and delete was pressed, delete those items from both static and dynamic
            'copies of the HTML
            result = SelectCorrespondingTags()

            SelectButtonsIfAllRecordsDeleted()

            BubbleUpSelection(Not showWarnings)

            'Find the nearest unselected items that could be selected after the deletion
            If Not IsNothing(recentSelect) AndAlso _
                    Not IsNothing(recentSelect.ParentItem) Then
                Dim tempItemToSelect As HTMLEditor.BaseItem = recentSelect
                FindNearestUnselectedItem(tempItemToSelect, tempItemToSelectPanel, tempItemToSelectNonPanel)
                recentSelect = CType(tempItemToSelect, HTMLEditor.HTMLItem)
            End If

            ' Captured before deletion so the fallback selection below can prefer a candidate that
            ' stays in the same table.
            table = recentSelect.FindNearestTable()

            Dim aTagItem As Object
            Dim tagItem As HTMLEditor.BaseItem
            Dim tempItem As HTMLEditor.BaseItem
            Dim itemList As ArrayList = LookupList()

            'Only delete non-panel items if they are selected (and, if they are a panel
            'then we use a different routine so that all tags are properly deleted
            For Each aTagItem In itemList
                tagItem = CType(aTagItem, HTMLEditor.BaseItem)
                If tagItem.Selected Then
                    If tagItem.TagName = "TD" _
                        OrElse tagItem.TagName = "TH" Then
                        _autoDelete = DeleteEmptyStatus.[Delete]
                        Dim canDoRowDeleteInfinitely As Boolean = True
                        Dim traversedOutsideOfTable As Boolean = False
                        'Accept any children of the TD tags if we're deleting
                        'everything anyways so we don't leave HR tags behind
                        If tagItem.AreAllNestableChildrenSelectedOrEmpty() Then
                            tagItem.DeleteAllChildren()
                        End If
                        'Autodelete row/column code will only delete the parent row if all its children
                        ' are deleted and empty.  So, we need to manually change auto-delete variable to force the row/column to be
                        ' deleted along with its parent and children regardless of whether its empty or not.
                        Dim saveAutoDeleteSetting As HTMLEditor.DeleteEmptyStatus
                        ' AutoDelete is forced to Delete only for this call and restored right
                        ' after, so the row or column goes even when it is not empty and later
                        ' items keep the previous setting.
                        saveAutoDeleteSetting = AutoDelete
                        AutoDelete = DeleteEmptyStatus.Delete
                        tagItem.DeleteRowAndColumnIfEmpty(tagItem)
                        AutoDelete = saveAutoDeleteSetting
                        ' When the parent row is selected too, the cell itself is deleted as well.
                        If Not IsNothing(tagItem.ParentItem) AndAlso tagItem.ParentItem.Selected Then
                            If canDoRowDeleteInfinitely Then
                                tagItem.Delete()
                            End If
                        End If
                        If IsNothing(tagItem.ParentItem) Then
                            traversedOutsideOfTable = False
                        End If

                        ' Now bubble down the deletion to the children of this new selection
                        tagItem.DeselectAll()
                    Else 'not TD or TH tags
                        If tagItem.IsAPanel Then
                            DeletePanel(tagItem, itemToSelect)
                        Else
                            'Must be a field value, field filter, static text, etc.
                            _autoDelete = DeleteEmptyStatus.DoNotDelete
                            ' _autoDelete was set to DoNotDelete just above and stays so for the
                            ' following items until a panel or cell branch sets it back to Delete.
                            tempItem = tagItem.ParentItem
                            ' When the parent holds other than exactly one GEN start tag, the
                            ' nearest unselected non-panel item becomes the target; a later panel
                            ' deletion in this loop may overwrite itemToSelect.
                            If tagItem.TagName.StartsWith("GEN:") AndAlso _
                                Not IsNothing(tempItem) AndAlso _
                                tempItem.GetNumberOfGENStartTags() <> 1 Then
                                itemToSelect = tempItemToSelectNonPanel
                            End If
                            tagItem.Delete()
                            tagItem.Selected = False
                        End If
                    End If
                    ' Set for every selected item, panels and cells included.
                    deletedTags = True
                End If
            Next

            ' Fallback order: the original parent if it is a cell or GEN tag below the root;
            ' otherwise the panel candidate when there is no non-panel one, or when only the panel
            ' candidate stays in the original table; otherwise the non-panel candidate.
            If IsNothing(itemToSelect) Then
                If Not IsNothing(originalParent) AndAlso _
                    Not IsNothing(originalParent.ParentItem) AndAlso _
                    (originalParent.TagName = "TD" OrElse _
                     originalParent.TagName = "TH" OrElse _
                     originalParent.TagName.StartsWith("GEN:")) Then
                    itemToSelect = originalParent
                ElseIf IsNothing(tempItemToSelectNonPanel) Then
                    itemToSelect = tempItemToSelectPanel
                ElseIf Not IsNothing(tempItemToSelectPanel) AndAlso _
                    tempItemToSelectPanel.FindNearestTable() Is table AndAlso _
                    tempItemToSelectNonPanel.FindNearestTable() IsNot table Then
                    itemToSelect = tempItemToSelectPanel
                Else
                    itemToSelect = tempItemToSelectNonPanel
                End If
            End If

            ' A parent with an empty tag name is never selected here; _columnIndex then falls back
            ' to 0.
            If IsNothing(itemToSelect) Then
                If Not IsNothing(recentSelect.ParentItem) AndAlso _
                   recentSelect.ParentItem.TagName <> "" Then
                    itemToSelect = recentSelect.ParentItem
                End If
            End If

            'If we're at the root or can't select the parent row
            If IsNothing(itemToSelect) Then
                _columnIndex = 0
            Else
                DeselectAll(False)
                itemToSelect.Selected = True
                MostRecentlySelectedItem = itemToSelect
                ' The new selection's column is remembered; 0 when nothing could be selected.
                _columnIndex = itemToSelect.ColumnIndex
            End If

            ' recentSelect was replaced above by the nearest unselected item, so this GEN test
            ' looks at that item, not the one the user deleted. Compositors are cleaned only when
            ' at least one tag was actually deleted.
            If deletedTags AndAlso InvariantUCase(recentSelect.TagName).StartsWith(InvariantUCase("GEN")) Then
                Dim ipi As PageInfo = GetPageInfo()
                If Not IsNothing(ipi) Then
                    PanelBinder.CleanCompositors(ipi.MasterDictionary, _componentBinding, _fullFilePath)
                End If
            End If

            Return deletedTags
        Catch ex As Exception
            HandleException(ex)
        Finally
            EndEdit(True)
            ' Nothing is shown when no tag was deleted.
            If result Then
                UpdateStatusBar("The selected item(s) were deleted along with associated labels, totals, etc.")
            ElseIf deletedTags Then
                UpdateStatusBar("The selected item(s) were deleted.")
            End If
        End Try
        Return False
    End Function

    Private Function GetNumberOfSelectedItems() As Integer
        Dim numSelected As Integer = 0
        Dim i As BaseItem
        Dim item As Object

        For Each item In _lookupTable
            ' Enumerating the Hashtable yields entries whose Value is the item.
            i = CType(item.Value, BaseItem)
            If i.Selected Then
                numSelected = numSelected + 1
            End If
        Next
        Return numSelected
    End Function

    'Deselects all non panel tag items
    Private Sub DeselectAllNonPanelTags()
        Dim i As BaseItem
        Dim item As Object

        For Each item In _lookupTable
            i = CType(item.Value, BaseItem)
            ' Panel items keep their selection.
            If i.Selected AndAlso Not i.IsAPanel Then
                i.Selected = False
            End If
        Next
    End Sub

    'Deselects all panel tag items
    Private Sub DeselectAllPanelTags()
        Dim i As BaseItem
        Dim item As Object

        For Each item In _lookupTable
            i = CType(item.Value, BaseItem)
            ' Non-panel items keep their selection.
            If i.Selected AndAlso i.IsAPanel Then
                i.Selected = False
            End If
        Next
    End Sub

End Class

End Namespace
