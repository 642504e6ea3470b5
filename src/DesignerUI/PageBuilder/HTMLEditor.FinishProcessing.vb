' Applies a record panel's pending wizard changes to the open page and its component binding, and
' lets text-mode HTML be saved back into the layout. UpdatePage either rebuilds the panel from
' HTML made by PanelCreator and binds the result, or calls FinishProcessing, which runs the table,
' field, button, search, filter, total and child-table steps through a CBFEditor. Each step runs
' only while the shared ErrorInformation still reports success, so the first failure stops the
' rest. On failure, UpdatePage restores the layout HTML, component binding and selection it saved
' before starting. The lookup helpers scan _lookupTable for HTML start tags, and InsertAtTop and
' InsertToLayoutFileHTML prepend HTML to the in-memory layout or to the file on disk.
#Region " Imports "

Imports System
Imports System.Web.Mail
Imports System.Text
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Security.Cryptography



Imports System.Drawing
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Design

Imports Microsoft.Win32

Imports Microsoft.ApplicationBlocks.Data

Imports BaseClasses.Utils

Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.PageBuilder
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.DesignerUI.ExceptionManagement
Imports GalvaVik.ExceptionManagement
Imports GalvaVik.Designer

#End Region

Namespace DesignerUI.PageBuilder


    ''' <summary>
    '''  This is a partial class for HTMLEditor. It contains the distinguishing functionality 
    '''  for the Page Builder. That is, the parse, authoring, processing and rendering modules.
    ''' </summary>
    Partial Public Class HTMLEditor
        Inherits HTMLUpdator

        ''' <summary>
        ''' Starting capacity of the StringBuilder that SaveHTMLForItemID fills with the whole
        ''' layout. It is only a size hint, and the builder grows past it when a page is larger.
        ''' </summary>
        Private Const DefaultLayoutBuilderSize As Integer = 50000

        ''' <summary>
        ''' Set to True when UpdatePage starts and cleared in its Finally block, so it is False
        ''' again after a success, a failure or an exception.
        ''' </summary>
        Private _finishProcessingInProgress As Boolean

        ''' <summary>
        ''' RestoreRecordInfo treats a value of zero or more as an index into the page's records,
        ''' and a negative value as "no record to restore".
        ''' </summary>
        Private _processingRecordIndex As Integer

#Region "Finish Processing"

        ''' <summary>
        ''' Runs the finish steps for an existing panel in a fixed order: tables, field values,
        ''' buttons, then search, filters and totals for a multi-record panel or child tables for a
        ''' single-record one, and finally markers. Each step is skipped once errorInfo.Success is
        ''' False. An exception from any step also sets it False, so UpdatePage takes its rollback
        ''' path.
        ''' </summary>
        Private Sub FinishProcessing(ByVal cbfEdit As CBFEditor, ByRef record As RecordInfo, ByRef schemaMgr As GalvaVik.Designer.SchemaManagement.SchemaManager, ByVal errorInfo As ErrorInformation)

            Try
                ' Phase, action and table are recorded before any step runs, so an error report
                ' from any later step names this record's table.
                errorInfo.Phase = "page processing"
                errorInfo.Action = "updating the record XML"
                errorInfo.TableName = record.TableAlias

                If errorInfo.Success Then
                    Try
                        ' The step name stays in errorInfo until the end and is cleared only on
                        ' success, so the name of a failing step survives for UpdatePage to
                        ' return.
                        errorInfo.ProblematicStep = "TablesStep"

                        ' The table is rebound only when the record needs binding and has a
                        ' non-empty alias. A record with an empty alias skips this step and still
                        ' goes on to the field and button steps.
                        If record.NeedsBinding() AndAlso Not record.TableAlias = "" Then
                            cbfEdit.UpdateRecord(record)

                            ' After a table rename, the panel's title tag is flagged dirty along
                            ' with the binding change.
                            If record.TableNameWasChanged Then
                                If Not IsNothing(record.TitleItem) Then
                                    record.TitleItem.IsDirty = True
                                End If
                            End If
                        End If
                    Catch tablesException As Exception
                        ' A failure here is reported and recorded but not rethrown, so every later
                        ' step is skipped by its Success check.
                        HandleException(tablesException)
                        errorInfo.Success = False
                    End Try
                End If

                If errorInfo.Success Then
                    Me.FieldValuesFinishProcessing(record, cbfEdit, errorInfo)
                End If

                If errorInfo.Success Then
                    Me.ButtonFinishProcessing(record, cbfEdit, errorInfo)
                End If

                If errorInfo.Success Then
                    ' Multi-record (table) panels get the search, filter and totals steps; other
                    ' panels get the child-table step instead.
                    If record.CanHaveMultipleRecords Then
                        If errorInfo.Success Then
                            Me.SearchFinishProcessing(record, cbfEdit, errorInfo)
                        End If

                        If errorInfo.Success Then
                            Me.FiltersFinishProcessing(record, cbfEdit, errorInfo)
                        End If

                        If errorInfo.Success Then
                            Me.TotalsFinishProcessing(record, cbfEdit, errorInfo)
                        End If

                        If errorInfo.Success Then
                            DeleteSelectedTags(False, False)
                        End If

                        ' Scans the record's filters in order, up to 10,000 of them, and stops at
                        ' the first missing index. Only the first filter that is being deleted
                        ' from the above-table format is handled: its button is rebound and the
                        ' named button tag is marked dirty. For example, with filters [Create,
                        ' Delete/AboveTable, Delete/AboveTable], only index 1 is handled.
                        If errorInfo.Success Then
                            Dim i As Integer
                            For i = 0 To 9999
                                Dim filter As FilterInfo = record.GetFilter(i)
                                If IsNothing(filter) Then
                                    Exit For
                                End If

                                If filter.GetActionType() = BaseInfo.ActionType.Delete AndAlso filter.Format = FilterInfo.FilterFormatType.AboveTable Then
                                    cbfEdit.BindFilterButton(filter)

                                    ' With no above-table filter button name there is no tag to
                                    ' mark, so the scan ends here.
                                    If record.AboveTableFilterButtonName = "" Then
                                        Exit For
                                    End If

                                    Dim filterItem As BaseItem = FindGENItemByName(record.AboveTableFilterButtonName)
                                    If Not IsNothing(filterItem) Then
                                        filterItem.IsDirty = True
                                    End If
                                    Exit For
                                End If

                            Next
                        End If
                    Else
                        ' For a single-record panel, the selected tags are removed before the
                        ' child tables are processed.
                        DeleteSelectedTags(False, False)
                        If errorInfo.Success Then
                            Me.ChildTablesFinishProcessing(record, cbfEdit, schemaMgr, errorInfo)
                        End If
                    End If
                End If

                If errorInfo.Success Then
                    ' Cleared only on success. On failure the step name set by the failing step is
                    ' kept for the caller.
                    errorInfo.ProblematicStep = ""
                End If

                If errorInfo.Success Then
                    ' Marker fixup runs last, after every binding change above has been made.
                    FixupAllMarkers()
                End If
            Catch genericException As Exception
                ' Any exception that escapes a step turns the whole run into a failure, so
                ' UpdatePage restores the saved page.
                HandleException(genericException)
                errorInfo.Success = False
            End Try

        End Sub


        ''' <summary>
        '''   Finds the GEN item by its name, returns a null if not found
        ''' </summary>
        Private Function FindGENItemByName(ByVal name As String) As HTMLItem
            ' An empty name returns Nothing without scanning, so an empty name never matches an
            ' unnamed tag.
            If name = "" Then
                Return Nothing
            End If

            ' Linear scan over every entry of the lookup table. If two GEN tags share a NAME, the
            ' one returned is whichever the table's enumerator yields first.
            Dim iterator As System.Collections.IDictionaryEnumerator
            iterator = Me._lookupTable.GetEnumerator
            While iterator.MoveNext
                Dim item As BaseItem = (CType(iterator.Value, BaseItem))
                ' Only HTML start tags whose tag name begins with "GEN:" are considered. Both this
                ' prefix test and the NAME comparison are case-sensitive.
                If item.IsStartTag AndAlso item.IsHTML AndAlso item.TagName.StartsWith("GEN:") Then
                    Dim htmlItem As HTMLItem = CType(item, HTMLItem)

                    If htmlItem.Attribute("NAME") = name Then
                        Return htmlItem
                    End If
                End If
            End While

            Return Nothing
        End Function


        ''' <summary>
        '''   Finds the GEN item of the given record panel by its name prefix, returns a null if not found
        ''' </summary>
        Private Function FindGENItemByNamePrefix(ByVal namePrefix As String, ByVal panel As RecordInfo) As HTMLItem
            ' An empty prefix returns Nothing at once, because an empty prefix would otherwise
            ' match any named GEN tag.
            If namePrefix = "" Then
                Return Nothing
            End If

            Dim iterator As System.Collections.IDictionaryEnumerator
            iterator = Me._lookupTable.GetEnumerator
            While iterator.MoveNext
                Dim item As BaseItem = (CType(iterator.Value, BaseItem))
                If item.IsStartTag AndAlso item.IsHTML AndAlso item.TagName.StartsWith("GEN:") Then
                    Dim htmlItem As HTMLItem = CType(item, HTMLItem)

                    ' Needs a NAME prefix match and the same RecordPanel object by reference. For
                    ' example, the prefix "Filter" matches "FilterButton1" only when that tag
                    ' belongs to the given panel.
                    If htmlItem.Attribute("NAME").StartsWith(namePrefix) AndAlso htmlItem.RecordPanel Is panel Then
                        Return htmlItem
                    End If
                End If
            End While

            Return Nothing
        End Function


        ''' <summary>
        '''   Gets a list of all the generator elements on the page which have the given tag name
        ''' </summary>
        Private Function GetAllGenItemsByTagname(ByVal tagName As String) As System.Collections.ArrayList

            ' Matches any HTML start tag with the given tag name, not only GEN tags. Both names
            ' are upper-cased with InvariantUCase, so "td" matches "TD". An empty list is returned
            ' when nothing matches.
            Dim iterator As System.Collections.IDictionaryEnumerator
            Dim item As BaseItem

            iterator = Me._lookupTable.GetEnumerator
            Dim returnList As New ArrayList
            While iterator.MoveNext
                item = CType(iterator.Value, BaseItem)
                If item.IsStartTag AndAlso item.IsHTML AndAlso StringUtils.InvariantUCase(item.TagName).Equals(StringUtils.InvariantUCase(tagName)) Then
                    Dim htmlItem As HTMLItem = CType(item, HTMLItem)
                    returnList.Add(item)
                End If
            End While
            Return returnList
        End Function


        ''' <summary>
        '''   Finds the first the HTMLItem which has the given tag name
        ''' </summary>
        Private Function FindFirstGENItemByTagname(ByVal tagName As String) As HTMLItem
            ' Exact, case-sensitive tag-name match. "First" means the first entry seen by the
            ' lookup table's enumerator.
            Dim iterator As System.Collections.IDictionaryEnumerator
            iterator = Me._lookupTable.GetEnumerator
            While iterator.MoveNext
                Dim item As BaseItem = (CType(iterator.Value, BaseItem))
                If item.IsStartTag AndAlso item.IsHTML AndAlso item.TagName = tagName Then
                    Return CType(item, HTMLItem)
                End If
            End While
            Return Nothing
        End Function


        ''' <summary>
        '''   Marks the given GenItem as dirty by checking if there is an item
        '''   on the page with the given name. If such an item is found, it is marked.
        '''   If no such item is found, this method is a no-op.
        ''' </summary>
        Private Sub MarkGENItemAsDirty(ByVal name As String)
            ' Goes through FindGENItemByName, so an empty name, or a name that no GEN tag carries,
            ' changes nothing.
            Dim genItem As BaseItem = FindGENItemByName(name)
            If Not IsNothing(genItem) Then
                genItem.IsDirty = True
            End If
        End Sub

#End Region

        ''' <summary>
        '''   Directly updates the layout node in the component binding with the given html source
        ''' </summary>
        Public Sub SaveHTMLForItemID(ByVal itemID As String, ByVal htmlSrc As String)
            Dim success As Boolean
            success = False
            ' BeginEdit is paired with EndEdit(True) in the Finally block, so the edit is closed
            ' even when parsing or reloading throws.
            BeginEdit()

            Try
                UpdateStatusBar("Updating HTML...")
                Dim bufferArray As System.Text.StringBuilder = New System.Text.StringBuilder(DefaultLayoutBuilderSize)

                ' The upper-cased copy is used only for case-insensitive tag checks. htmlSrc keeps
                ' the user's casing for the output.
                Dim htmlSrcUpper As String = htmlSrc.ToUpper(System.Globalization.CultureInfo.InvariantCulture)


                ' An ID that is not in the table leaves item as Nothing. The next line then
                ' throws, and the Catch only writes to Debug.
                Dim item As BaseItem = CType(LookupTable.Item(itemID), BaseItem)

                ' Only panels that are not hidden special groups have their inner items deleted
                ' before the new HTML is applied.
                Dim isGroup As Boolean = (item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne)

                'See if we are we coming back from text mode opening a TD tag that is actually on a line by itself.
                'This should only be the case with dreamweaver generating the code suggestion. 
                'For any other tool this should produce an invalid TD error. But I prefer the software
                'to put in that this is the case and let the user clean up what they want.
                If item.TagName = "TD" OrElse item.TagName = "TH" Then
                    ' Cell text coming back from text mode is repaired so that it forms one
                    ' complete td or th element before it is reloaded.
                    Dim item2 As HTMLItem = CType(item, HTMLItem)
                    Dim needExtraClose As Boolean = False
                    ' If the whole html start with <td or <th then make that the end of html
                    If item.TagName = "TD" AndAlso Not htmlSrcUpper.Trim().StartsWith("<TD") Then
                        htmlSrc = "<td>" & htmlSrc.Trim()
                    ElseIf item.TagName = "TH" AndAlso Not htmlSrcUpper.Trim().StartsWith("<TH") Then
                        htmlSrc = "<th>" & htmlSrc.Trim()
                    Else
                        ' When the text does start with the tag, the opening tag must close before
                        ' any second '<'. In "<td <b>x", the second '<' is at 4 and the first '>'
                        ' is at 6, so the text counts as broken.
                        Dim firstOpenBraceIndex As Integer = htmlSrcUpper.IndexOf("<")
                        Dim secondOpenBraceIndex As Integer = htmlSrcUpper.IndexOf("<", firstOpenBraceIndex + 1)
                        Dim endTdIndex As Integer = htmlSrcUpper.IndexOf(">")

                        ' For these broken cases we replace the start of the html with our own tag and 
                        ' change the rest of the html to a comment.
                        If (endTdIndex < 0) OrElse ((secondOpenBraceIndex >= 0) AndAlso (secondOpenBraceIndex < endTdIndex)) Then
                            ' The item's own opening tag replaces the broken start, and the user's
                            ' text is kept inside an HTML comment so it can be cleaned up by hand.
                            htmlSrc = item2.TagHTML & "&nbsp;<!-- INVALID td or th TAG: " & htmlSrc.Trim() & "-->"
                            htmlSrcUpper = htmlSrc.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                            needExtraClose = True
                        End If
                    End If

                    ' Let's make sure close tags are there. If not we will add it.
                    If item.TagName = "TD" AndAlso Not htmlSrcUpper.Trim().EndsWith("</TD>") Then
                        htmlSrc = htmlSrc.Trim() & "</td>"
                        needExtraClose = True
                    ElseIf item.TagName = "TH" AndAlso Not htmlSrcUpper.Trim().EndsWith("</TH>") Then
                        htmlSrc = htmlSrc.Trim() & "</th>"
                        needExtraClose = True
                    End If
                    ' If we needed to do a replace of the html then we need to update
                    ' our variables
                    If needExtraClose Then
                        htmlSrcUpper = htmlSrc.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                        MainForm.Instance.CurrentPageBuilderPanel.SourceText = htmlSrc
                    End If
                End If
                ' We only need to delete tags if it is a panel and not a dialog
                ' box.
                If (isGroup) Then
                    ' We now need to delete the items before rendering
                    Dim index As Integer = GetPanelIndex(item)
                    Dim endTagID As String
                    Dim startTagID As String
                    ' Deletes from the item after the panel's start tag up to and including the
                    ' item at the end tag's position. The start tag itself is kept for the new
                    ' content.
                    If GetPanelTagIDRange(index, startTagID, endTagID) Then
                        Dim list As System.Collections.ArrayList = LookupList()
                        Dim startIndex As Integer = FindItemIndexInLookupList(list, startTagID) + 1
                        Dim endIndex As Integer = FindItemIndexInLookupList(list, endTagID)
                        Dim itemIndex As Integer
                        For itemIndex = startIndex To endIndex
                            Dim obj As Object = list.Item(itemIndex)
                            Dim currentItem As BaseItem = CType(obj, BaseItem)

                            currentItem.Delete()
                        Next
                    End If
                End If

                ' The whole layout is written into the buffer with htmlSrc given for itemID and
                ' then parsed again. That is why the item is looked up afresh by its ID
                ' afterwards.
                _HTML.AppendLayoutHTML(bufferArray, itemID, htmlSrc)
                ReloadHTML(bufferArray.ToString)
                Dim selectItem As BaseItem = CType(LookupTable.Item(itemID), BaseItem)
                If Not IsNothing(selectItem) Then
                    ' Only table cells and GEN tags are reselected after the reload.
                    If selectItem.TagName = "TD" OrElse selectItem.TagName = "TH" OrElse selectItem.TagName.StartsWith("GEN:") Then
                        selectItem.Selected = True
                    End If
                End If

                success = True
            Catch ex As Exception
                ' Errors are only written to the debug output. The Sub returns normally, so the
                ' caller gets no failure signal.
                Debug.WriteLine(ex)
            Finally
                EndEdit(True)
            End Try
        End Sub

#Region " Restore RecordInfo "


        ''' <summary>
        '''   Restores the record currently being processed.
        ''' </summary>
        Public Function RestoreRecordInfo(ByVal record As RecordInfo) As RecordInfo
            ' A stored index of zero or more selects that record from the current page. If the
            ' page has no record there, or the index is negative, the record passed in is returned
            ' unchanged.
            If Me._processingRecordIndex >= 0 Then
                Dim page As PageInfo = GetPageInfo()
                Dim obj As Object
                obj = page.GetRecord(Me._processingRecordIndex)

                If IsNothing(obj) Then
                    Return record
                Else
                    Return CType(obj, RecordInfo)
                End If
            Else
                Return record
            End If
        End Function

#End Region

#Region " Update the Page "

        ''' <summary>
        '''   Performs the page parse step, findes an appropriate anchor and
        '''   creates the panel.
        ''' </summary>
        Public Function UpdatePage(ByRef record As RecordInfo, ByRef schemaMgr As GalvaVik.Designer.SchemaManagement.SchemaManager, ByRef errorMessage As String, ByRef problematicStep As String) As Boolean
            ' The ByRef outputs are cleared first, so a caller never sees values left over from an
            ' earlier call.
            errorMessage = ""
            problematicStep = ""
            Dim errorInfo As New ErrorInformation()
            ' The cursor is saved here and restored in Finally, whatever the outcome.
            Dim oldCursor As Cursor = Cursor.Current
            Try
                UpdateStatusBar("Updating page...")
                Me._finishProcessingInProgress = True
                Cursor.Current = Cursors.WaitCursor
                Me._autoDelete = DeleteEmptyStatus.Delete

                ' Snapshots of the layout HTML, the component binding XML and the selection, taken
                ' before anything changes. The failure branch uses them to put the page back.
                Dim pageBuffer As String = LayoutHTML()
                Dim componentBindingString As String = Me.ComponentBinding.ToStrXml()
                Dim selectedIDs As String = GetSelectedItems(True)
                Dim scrollLeftValue As String = ScrollLeft
                Dim scrollTopValue As String = ScrollTop

                errorInfo.Phase = "page updating"

                Dim isNewPanel As Boolean
                Dim isPlaceHolder As Boolean = False
                ' Starts from the record's own flags. A pending addition whose creation requires a
                ' rebuild then forces a panel rebuild. For example, an existing table panel that
                ' needs a new search flagged for rebuild gets isNewPanel and isPlaceHolder both
                ' True.
                isNewPanel = record.IsNewPanel
                isPlaceHolder = record.IsPlaceHolder

                Dim needsPanelDeletion As Boolean = False

                ' For table panels, pending fields, above-table filters, searches or buttons can
                ' force the rebuild; for single-record panels only fields or buttons can.
                If record.CanHaveMultipleRecords Then
                    If (record.FieldCreationRequiresPanelRebuild AndAlso record.NeedToAddFields) _
                        OrElse (record.FilterCreationRequiresPanelRebuild AndAlso record.NeedToAddFilters(FilterInfo.FilterFormatType.AboveTable)) _
                        OrElse (record.SearchCreationRequiresPanelRebuild AndAlso record.NeedToAddSearches) _
                        OrElse (record.ButtonCreationRequiresPanelRebuild AndAlso record.NeedToAddButtons) Then
                        isNewPanel = True
                        isPlaceHolder = True
                        needsPanelDeletion = Not record.IsPlaceHolder
                    End If
                Else
                    If (record.FieldCreationRequiresPanelRebuild AndAlso record.NeedToAddFields) _
                         OrElse (record.ButtonCreationRequiresPanelRebuild AndAlso record.NeedToAddButtons) Then
                        isNewPanel = True
                        isPlaceHolder = True
                        needsPanelDeletion = Not record.IsPlaceHolder
                    End If
                End If

                If (isNewPanel) Then
                    errorInfo.Phase = "panel building"
                    ' A panel is built only in placeholder mode and only when the page already has
                    ' at least one panel.
                    If isPlaceHolder AndAlso GetNumberOfPanels() > 0 Then
                        errorInfo.Action = "creating panel"
                        Dim panelCreator As New PanelCreator(record, ComponentBinding, schemaMgr)
                        Try
                            ' A failure in PanelCreator keeps its message and sets Success False,
                            ' which leads to the rollback below.
                            panelCreator.Process()
                            errorInfo.Success = True
                        Catch ex As Exception
                            errorInfo.ErrorMessage = ex.Message
                            errorInfo.Success = False
                        End Try
                        If errorInfo.Success Then
                            ' The anchor is the most recently selected item's panel. If that item
                            ' is not inside a panel, the start tag of panel 1 is used instead.
                            Dim item As BaseItem = MostRecentlySelectedItem

                            Dim panelIndex As Integer = GetPanelIndex(item)
                            Dim startTagID As String
                            Dim endTagID As String
                            If panelIndex < 0 Then
                                panelIndex = 1

                                If GetPanelTagIDRange(1, startTagID, endTagID) Then
                                    item = CType(_lookupTable.Item(startTagID), BaseItem)
                                End If
                            End If
                            If panelIndex >= 0 Then
                                Dim htmlItem As HTMLItem = CType(item, HTMLItem)
                                ' For a single-record panel anchored on a tag whose name starts
                                ' with "RecordPanelRecord", the enclosing group tag before it
                                ' becomes the anchor.
                                If htmlItem.Attribute("NAME").StartsWith("RecordPanelRecord") AndAlso Not record.CanHaveMultipleRecords Then
                                    Dim groupItem As BaseItem = FindPreviousPanelGroupTag(item.ID)
                                    If Not IsNothing(groupItem) Then
                                        item = groupItem
                                        panelIndex = GetPanelIndex(item)
                                    End If
                                End If
                            End If

                            If GetPanelTagIDRange(panelIndex, startTagID, endTagID) Then
                                Dim panel As HTMLItem = FindGroupFromItemID(item.ID)
                                ' An existing table panel's rows are rebuilt whole: the table that
                                ' holds its header of labels and its GEN:TABLE.
                                If Not record.IsPlaceHolder AndAlso Not IsNothing(panel) AndAlso panel.TagName = "GEN:TABLE" Then
                                    ' Walks up the parent items to the nearest TABLE. If no TABLE
                                    ' is found, panel ends as Nothing and nothing is rebuilt.
                                    Do
                                        panel = CType(panel.ParentItem, HTMLItem)
                                    Loop Until IsNothing(panel) OrElse panel.TagName = "TABLE"
                                End If
                                If Not IsNothing(panel) Then
                                    Dim list As ArrayList
                                    list = LookupList()
                                    Dim beginIndex As Integer
                                    beginIndex = FindItemIndexInLookupList(list, startTagID) + 1
                                    Dim endIndex As Integer
                                    endIndex = FindItemIndexInLookupList(list, endTagID)
                                    Dim i As Integer
                                    ' As in SaveHTMLForItemID, this runs from the item after the
                                    ' start tag through the item at the end tag's position.
                                    For i = beginIndex To endIndex
                                        Dim obj As Object = list.Item(i)
                                        Dim currentItem As BaseItem = CType(obj, BaseItem)
                                        currentItem.Delete()
                                    Next i

                                    Dim panelHTML As String = panelCreator.HTML
                                    Dim recordName As String = ""

                                    ' The record name is the text between `<GEN:RECORD NAME="` (18
                                    ' characters) and the next quote. For example, `<GEN:RECORD
                                    ' NAME="OrdersRecord">` gives "OrdersRecord". The search is
                                    ' case-sensitive, and a GEN:TABLE tag is tried only when no
                                    ' GEN:RECORD tag is found.
                                    Dim recordIndex As Integer = panelHTML.IndexOf("<GEN:RECORD NAME=""")
                                    If recordIndex >= 0 Then
                                        Dim nameEndIndex = panelHTML.IndexOf("""", recordIndex + "<GEN:RECORD NAME=""".Length)
                                        If nameEndIndex >= 0 Then
                                            recordName = panelHTML.Substring(recordIndex + "<GEN:RECORD NAME=""".Length, nameEndIndex - recordIndex - "<GEN:RECORD NAME=""".Length)
                                        End If
                                    Else
                                        recordIndex = panelHTML.IndexOf("<GEN:TABLE NAME=""")
                                        If recordIndex >= 0 Then
                                            Dim nameEndIndex = panelHTML.IndexOf("""", recordIndex + "<GEN:TABLE NAME=""".Length)
                                            If nameEndIndex >= 0 Then
                                                recordName = panelHTML.Substring(recordIndex + "<GEN:TABLE NAME=""".Length, nameEndIndex - recordIndex - "<GEN:TABLE NAME=""".Length)
                                            End If
                                        End If
                                    End If

                                    Dim bufferArray As System.Text.StringBuilder = New System.Text.StringBuilder()
                                    ' The generated panel HTML takes the place of the panel item
                                    ' in the rebuilt layout text, which is parsed at ReloadHTML
                                    ' below.
                                    _HTML.AppendLayoutHTML(bufferArray, panel.ID, panelHTML)
                                    ' Filters that are being created or moved are collected from
                                    ' the record before the reload, so they can be posted to the
                                    ' record parsed from the new HTML.
                                    Dim needsNewFilterList As ArrayList = New ArrayList()
                                    For i = 0 To 9999
                                        Dim filter As FilterInfo = record.GetFilter(i)
                                        If IsNothing(filter) Then
                                            Exit For
                                        End If

                                        Select Case filter.GetActionType()
                                            Case BaseInfo.ActionType.None
                                                ' pass
                                            Case BaseInfo.ActionType.Create, BaseInfo.ActionType.Move
                                                needsNewFilterList.Add(filter)
                                            Case BaseInfo.ActionType.Delete
                                                ' pass
                                        End Select
                                    Next i
                                    ReloadHTML(bufferArray.ToString)
                                    ' A placeholder's rebuilt panel is bound as the wizard chose it: its
                                    ' table, its fields and their labels.
                                    Dim binder As New CBFEditor(Me._componentBinding, record)
                                    If record.IsPlaceHolder Then
                                        binder.UpdateRecord(record)
                                        For i = 0 To 9999
                                            Dim fieldValue As FieldValueInfo = record.GetFieldValueByOrder(i)
                                            If IsNothing(fieldValue) Then Exit For
                                            binder.AddFieldValue(fieldValue)
                                            Dim fieldLabel As FieldLabelInfo = record.GetFieldLabel(fieldValue.TableAlias, fieldValue.FieldName)
                                            If Not IsNothing(fieldLabel) Then binder.AddFieldLabel(fieldLabel)
                                        Next i
                                    Else
                                        ' A rebuilt table panel keeps the sort orders the wizard gave it.
                                        If record.CanHaveMultipleRecords Then binder.UpdateSortOrder(record.Name, record.DefaultSortOrder, record.SecondarySortOrder)
                                        ' An existing panel's labels the wizard changed (a sort link made or undone) are bound anew.
                                        For i = 0 To 9999
                                            Dim fieldLabel As FieldLabelInfo = record.GetFieldLabel(CLng(i))
                                            If IsNothing(fieldLabel) Then Exit For
                                            If fieldLabel.NeedsBinding() Then binder.AddFieldLabel(fieldLabel)
                                        Next i
                                    End If
                                    ' The searches the rebuilt panel now holds are bound to its rows.
                                    If record.CanHaveMultipleRecords Then Me.SearchFinishProcessing(record, binder, errorInfo)
                                    ' And the buttons it now holds.
                                    Me.ButtonFinishProcessing(record, binder, errorInfo)
                                    ' Filters are re-posted only when some were collected and
                                    ' every earlier step succeeded. An empty or unknown record
                                    ' name skips this block and leaves record unchanged.
                                    If needsNewFilterList.Count > 0 AndAlso errorInfo.Success Then
                                        Dim schema As XmlTableDefinition = record.TableDefinition
                                        Dim name As String = recordName
                                        Dim page As PageInfo = GetPageInfo()
                                        Dim newRecord As RecordInfo = page.GetRecord(name)
                                        If Not IsNothing(newRecord) Then
                                            Dim cbfEditor As New CBFEditor(Me._componentBinding, newRecord)

                                            ' Post the rest of the filters to the new record

                                            ' NOTE: WE DON"T NEED TO CALL TO FIXUP FILTERS OF OTHER RECORD AND BOTH 
                                            ' ARE SET UP CORRECTLY.

                                            newRecord.TableDefinition = schema
                                            Dim newFilter As FilterInfo
                                            For Each newFilter In needsNewFilterList
                                                Dim matchedFilter As BaseItem = FindCorrespondingFilter(newRecord, newFilter.TableAlias, newFilter.FieldName, newFilter.Format)
                                                ' A new filter, not bound yet, is the rebuilt panel's tag of its name.
                                                If IsNothing(matchedFilter) Then matchedFilter = FindGENItemByName(newFilter.Name)
                                                newRecord.CreateFilter(newFilter.Name, newFilter.TableAlias, newFilter.FieldName, newFilter.Format, matchedFilter)
                                                newRecord.CreateFilter(newFilter.TableAlias, newFilter.FieldName, newFilter.Format)
                                            Next

                                            errorInfo.ProblematicStep = "FilterStep"
                                            ' The exempt flag is raised only around the filter
                                            ' finish step and lowered right after it.
                                            PageInfo._exempt = True

                                            ' Clear the labels so they are determined fresh
                                            newRecord.FilterFormat = Me.DetermineFilterFieldLabelsFormat(newRecord, Nothing)
                                            Me.InsertFiltersFinishProcessing(newRecord, cbfEditor, errorInfo)
                                            PageInfo._exempt = False
                                            errorInfo.ProblematicStep = ""

                                            ' record is ByRef, so the caller gets back the record
                                            ' parsed from the rebuilt panel.
                                            record = newRecord
                                        End If
                                    End If

                                    If errorInfo.Success Then
                                        ' Selecting the new record's GEN tag makes it
                                        ' MostRecentlySelectedItem, which UpdateCbf uses below.
                                        If recordName <> "" Then
                                            DeselectAll(False)
                                            Dim genItem As BaseItem = FindGENItemByName(recordName)
                                            If Not IsNothing(genItem) Then
                                                genItem.Selected = True
                                                Me.MostRecentlySelectedItem = genItem
                                            End If
                                        End If
                                        Me._scrollIntoView = True
                                        Me._scrollIntoViewFlag = False
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' An existing panel that needs no rebuild is updated in place. The group
                    ' enclosing the record's GEN tag is then selected.
                    DeselectAll(False)
                    Dim cbfEdit As New CBFEditor(_componentBinding, record)
                    PageInfo._exempt = True
                    FinishProcessing(cbfEdit, record, schemaMgr, errorInfo)
                    If errorInfo.Success Then
                        DeselectAll(False)
                        Dim genItem As BaseItem = FindGENItemByName(record.Name)
                        If Not IsNothing(genItem) Then
                            Dim panelItem As HTMLItem = FindGroupFromItemID(genItem.ID)
                            If Not IsNothing(panelItem) Then
                                panelItem.Selected = True
                                Me.MostRecentlySelectedItem = panelItem
                            End If
                        End If
                    End If
                    PageInfo._exempt = False
                End If

                If errorInfo.Success Then
                    ' On success, the binding is refreshed from the selected item and the page is
                    ' rendered. On failure, the saved layout, binding and selection are restored
                    ' and the page is re-parsed and rendered.
                    Me._HTML.UpdateCbf(MostRecentlySelectedItem)
                    Me.Render(True)
                Else
                    Me._fileBuffer = pageBuffer
                    ' Converting the string gives its characters, keeping the character buffer in
                    ' step with the restored text.
                    Me._fileBufferArray = CType(Me._fileBuffer, Char())
                    Me._componentBinding = New GalvaVik.Designer.ComponentDefinitions.ComponentDefinition()
                    Me._componentBinding.FromStrXml(componentBindingString)

                    ParseLayoutHTML()
                    SetSelectedItems(selectedIDs)
                    Render(False)
                End If

                RestoreFocus()

                ' The outputs are copied from errorInfo only here. On the exception path they keep
                ' the empty values set at the start.
                errorMessage = errorInfo.ErrorMessage
                problematicStep = errorInfo.ProblematicStep
                Return errorInfo.Success
            Catch UpdatePageException As Exception
                ' An exception ends the update with False without going through the restore branch
                ' above.
                HandleException(UpdatePageException)
                errorInfo.Success = False
                Return False
            Finally
                ' Runs on every path, so the in-progress flag, the status bar text and the cursor
                ' are always reset.
                Me._finishProcessingInProgress = False

                If errorInfo.Success Then
                    UpdateStatusBar("Page updated.")

                Else
                    UpdateStatusBar("Unable to update page.")
                End If

                Cursor.Current = oldCursor
            End Try

        End Function


        ''' <summary>
        ''' Prepends html to the layout file on disk and leaves the in-memory page untouched.
        ''' Returns False when the file does not exist or when reading or writing fails. The whole
        ''' file is read into memory and then written back.
        ''' </summary>
        Public Function InsertToLayoutFileHTML(ByVal html As String) As Boolean
            Dim result As Boolean = False
            Try
                Dim layoutFile As IO.FileInfo = New IO.FileInfo(Me._fullFilePath)

                If layoutFile.Exists = False Then
                    Return False
                End If

                Dim code As String

                Dim page As IO.StreamReader = New IO.StreamReader(layoutFile.FullName)
                ' The new HTML goes before all of the existing file content.
                code = html & page.ReadToEnd()
                page.Close()

                ' StreamWriter(path) overwrites the file and writes UTF-8 by default, whatever
                ' encoding the reader detected.
                Dim output As IO.StreamWriter = New IO.StreamWriter(layoutFile.FullName)
                output.Write(code)
                output.Close()

                result = True
            Catch ex As Exception
                Me.HandleException(ex)
                Return False
            Finally
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Inserts html at the start of the in-memory layout, or just after the DOCTYPE declaration
        ''' unless ignoreDoctype is True. The page is then re-parsed. Any error is swallowed and
        ''' reported as False.
        ''' </summary>
        Public Function InsertAtTop(ByVal html As String, Optional ByVal ignoreDoctype As Boolean = False) As Boolean
            Try
                Dim bufferArray As System.Text.StringBuilder = New System.Text.StringBuilder()

                Me._HTML.AppendLayoutHTML(bufferArray, "", "")
                Dim index As Integer = 0
                If Not ignoreDoctype Then
                    Dim finalHTML As String = bufferArray.ToString
                    Dim docTypeIndex As Integer = finalHTML.IndexOf("<!DOCTYPE ")
                    If (docTypeIndex >= 0) Then
                        ' For "<!DOCTYPE html>\r\n<html>", the '>' is at 14, so index becomes 15.
                        ' The CRLF found there moves it to 17, so html lands just before "<html>".
                        ' The DOCTYPE search is case-sensitive.
                        index = finalHTML.IndexOf(">", docTypeIndex) + 1
                        ' Only a CRLF that starts exactly at index is skipped. A lone LF or any
                        ' leading space stays after the inserted HTML.
                        If finalHTML.IndexOf(ControlChars.CrLf, index) = index Then
                            index += 2
                        End If
                    End If
                End If

                bufferArray.Insert(index, html)
                ReloadHTML(bufferArray.ToString)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

#End Region

    End Class


End Namespace
