' Loads a page layout file into the designer's HTML editor, reshapes its GEN tags, and handles
' focus, changes made to the file on disk, and font-style toggling for selected cells. Restart
' resolves the path, preferring an .html file over an .aspx or .ascx one. It resets the editor
' fields, reads and parses the layout, runs MigratePage, loads the source and controls code, then
' selects and renders. MigratePage walks LookupList and moves GEN start and end tags within the
' nested item tree, rebuilding the layout HTML and its checksum after each move. Activate and
' Deactivate set the shared _isActive flag that UpdateTakeFocus reads; Activate first checks
' whether the file has changed on disk.
Option Strict Off
Option Explicit On 

Imports GalvaVik.PageBuilder.BaseClasses
Imports GalvaVik.Designer
Imports GalvaVik.Designer.CommonUtils
Imports GalvaVik.Designer.ComponentDefinitions
Imports mshtml

Namespace DesignerUI.PageBuilder

Partial Public Class HTMLEditor
    Inherits HTMLUpdator

    ''' <summary>
    ''' Host control; Restart points its Editor property back at this instance whenever it is not
    ''' Nothing.
    ''' </summary>
    Private _browser As WebBrowserControl
    ''' <summary>
    ''' UpdateTakeFocusImplementation only lets the body take focus while this is Nothing; Refresh
    ''' passes it to Restart when there is no _browser.
    ''' </summary>
    Private _doc As mshtml.IHTMLDocument2
    Private _fullFilePath As String
    Private _isTemplate As Boolean
    Private _pageinfo As PageInfo
    ''' <summary>
    ''' Keyed by item ID with BaseItem values; MigratePage finds a record panel's ending tag through
    ''' it, and the MarkEntirePage methods walk its entries.
    ''' </summary>
    Private _lookupTable As Hashtable
    Private _mostRecentlyClicked As HTMLEditor.BaseItem
    Private _isEditable As Boolean
    ''' <summary>
    ''' Always True for pages that can't be edited; editable pages take the shared
    ''' _defaultPreviewModeWhenEditable.
    ''' </summary>
    Private _previewMode As Boolean
    Private _isSelectable As Boolean
    Private _componentBinding As ComponentDefinition

    ''' <summary>
    ''' These temporary undo strings are emptied by every Restart; the two scroll positions are kept
    ''' when clearScrollPosition is False, as Refresh requests.
    ''' </summary>
    Private _tempUndoLayout As String
    Private _tempUndoSelection As String
    Private _tempCollapsedGroups As String
    Private _tempUndoCBF As String
    Private _tempScrollLeft As String
    Private _tempScrollTop As String

    Private _scrollIntoView As Boolean
    Private _scrollIntoViewFlag As Boolean
    Private _highlightMenu As Boolean

    Private _renderInProgress As Boolean
    ''' <summary>
    ''' While set, Refresh returns at once, so a reload can't start in the middle of a property
    ''' update.
    ''' </summary>
    Private _propertyUpdateInProgress As Boolean
    Private _editorShouldNotTakeFocus As Boolean
    Private _mustUpdateUnselectedCells As Boolean
    Private _forcePageInfoRebuild As Boolean

    ''' <summary>
    ''' Holds a UTC last-write time; CheckForUpdatedFile counts any difference from the file's
    ''' current time as an outside change.
    ''' </summary>
    Private _lastChanged As DateTime

    Private _undoBuffer As UndoBuffer
    ''' <summary>
    ''' Shared across all editor instances, so it holds whichever path the most recent Restart of
    ''' any instance resolved.
    ''' </summary>
    Private Shared _path As String
    ''' <summary>
    ''' Shared activity flag, so UpdateTakeFocus sees the state set by the most recent Activate or
    ''' Deactivate of any instance.
    ''' </summary>
    Private Shared _isActive As Boolean
    Private Shared _defaultPreviewModeWhenEditable As Boolean
    Private Shared _previousFullFilePath As String

#Region "Initialization and Clean-Up Routines"

    ''' <summary>
    ''' Rebuilds the whole editor for a file: resolves the path, resets state, loads and migrates
    ''' the layout, then renders. Refresh calls it again with the current settings and
    ''' clearScrollPosition False.
    ''' </summary>
    Public Sub Restart(ByVal fullFilePath As String, _
                       ByRef browser As WebBrowserControl, _
                       ByVal editable As Boolean, _
                       Optional ByVal selectable As Boolean = True, _
                       Optional ByVal highlightMenu As Boolean = True, Optional ByVal clearScrollPosition As Boolean = True)

        Try
            ' String.Replace is case-sensitive, so "pages/Order.aspx" becomes "pages\Order.html",
            ' while "Order.ASPX" keeps its extension here and is handled by the upper-case check
            ' further down.
            fullFilePath = fullFilePath.Trim.Replace("/", "\")
            Dim correctedPath As String = fullFilePath
            fullFilePath = correctedPath.Replace(".aspx", ".html")
            fullFilePath = fullFilePath.Replace(".ascx", ".html")

            ' Fall back to the original file if no html file exists.
            If Not System.IO.File.Exists(fullFilePath) And System.IO.File.Exists(correctedPath) Then
                fullFilePath = correctedPath
            End If

            Dim exitSub As Boolean
            ' reset to the blank editor
            Inititalize(False, True, True)

            If Not editable Then
                ClearStatusBar()
            End If

            _scrollIntoView = False
            _scrollIntoViewFlag = False

            ' Makes the page information be rebuilt for the newly loaded file rather than reused
            ' from the previous page.
            _forcePageInfoRebuild = True

            _tempUndoLayout = ""
            _tempUndoSelection = ""
            _tempCollapsedGroups = ""
            _tempUndoCBF = ""
            If clearScrollPosition Then
                _tempScrollLeft = ""
                _tempScrollTop = ""
            End If

            _browser = browser

            ' For now, name the html file for an aspx or an ascx files with an "html" filetype.

            Dim pathToHtml As String = fullFilePath
            ' Second attempt with a case-insensitive test: "Order.ASPX" keeps everything except
            ' its last four characters ("Order.") and gets "html" appended, giving "Order.html",
            ' which is used only if that file exists.
            If Not System.IO.File.Exists(pathToHtml) OrElse Not pathToHtml.ToUpper(System.Globalization.CultureInfo.InvariantCulture).EndsWith(".HTML") Then
                If fullFilePath.ToUpper(System.Globalization.CultureInfo.InvariantCulture).EndsWith(".ASPX") OrElse fullFilePath.ToUpper(System.Globalization.CultureInfo.InvariantCulture).EndsWith(".ASCX") Then
                    pathToHtml = fullFilePath.Substring(0, fullFilePath.Length - 4) & "html"
                End If

                If System.IO.File.Exists(pathToHtml) Then
                    fullFilePath = pathToHtml
                End If
            End If

            ' Set before GetComponentDefinition and ReadLayoutFile run, which follow below.
            _fullFilePath = fullFilePath
            _path = fullFilePath

            exitSub = True
            If Not exitSub Then
                editable = False
            End If

            ' If the page is editable, then it must be selectable.
            If editable Then
                ' An editable page always accepts selection, whatever the caller passed.
                selectable = True
            End If

            _isEditable = editable
            If editable Then
                _previewMode = _defaultPreviewModeWhenEditable
            Else
                _previewMode = True
            End If
            _isSelectable = selectable
            _highlightMenu = highlightMenu
            _isTemplate = False

            If _isTemplate Then
                _isEditable = False
            End If

            ' Looked up from the final resolved path, so an .aspx request that resolved to .html
            ' uses the .html path.
            _componentBinding = GetComponentDefinition(fullFilePath)

            Dim success As Boolean
            ' On success the layout is parsed before MigratePage runs, because MigratePage walks
            ' the parsed items from LookupList; the source and controls code paths are then
            ' derived from the resolved path.
            success = ReadLayoutFile()
            Dim renderCDF As Boolean
            If success Then
                Dim now As DateTime
                now = DateTime.Now()

                ParseLayoutHTML()

                MigratePage()

                Dim sourceCodeFilePath As String
                sourceCodeFilePath = GetFilePathToSourceCode(fullFilePath)
                LoadSourceCodeIntoMemory(sourceCodeFilePath)

                Dim sourceControlsFilePath As String
                sourceControlsFilePath = GetFilePathToControlsCode(fullFilePath)
                LoadControlsCodeIntoMemory(sourceControlsFilePath)
            Else
                ' A page whose layout could not be read is neither selectable nor editable,
                ' whatever the arguments asked for.
                _isSelectable = False
                _isEditable = False
            End If

            If Not IsNothing(_browser) Then
                _browser.Editor = Me
            End If

            If fullFilePath <> _previousFullFilePath Then
                _previousFullFilePath = fullFilePath
            End If

            ' Scroll is reset only when asked and a browser exists; Refresh passes False so the
            ' user keeps their place.
            If clearScrollPosition AndAlso Not IsNothing(_browser) Then
                _browser.ResetScrollPosition()
            End If

            ' The in-progress flags and the last click are cleared before SetInitialSelection and
            ' the render, so those steps don't act on state left from the previous page.
            _renderInProgress = False
            _mostRecentlyClicked = Nothing
            _propertyUpdateInProgress = False

            SetInitialSelection()

            ' Forces a full render rather than an incremental one, since every item is new after
            ' the reload.
            ForceSlowRender()
            Render(True)
            renderCDF = False

            If renderCDF Then
                UpdateToolbarWithSmartTip(True)
            End If

            ' Set the following flag to an arbitrary value to make sure it is initialized.  The
            ' Real value will get initialized later.
            _mustUpdateUnselectedCells = False

            ' Runs last so the toolbar reflects the final editable, selectable and selection
            ' state.
            UpdateToolbarEnableState()
        Catch ex As Exception
            ' Any exception goes to HandleException and Restart returns normally, keeping whatever
            ' fields were assigned before the failure.
            HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs in two phases. First, a standard action button (Delete, Export, Add, New or Edit) with
    ''' no multi-record panel gets the next repeating table's tags moved around it. Then GEN:RECORD
    ''' and GEN:TABLE tag pairs are moved outward, one pair per pass, until a pass moves nothing.
    ''' </summary>
    Private Function MigratePage() As Boolean

        Try
            Dim continueNormalProcess As Boolean

            ' If this is actually a button with an unbound repeating table,
            '   detect it, then move the button next to the standard button
            ' Otherwise leave the page as is.
            Dim lp As ArrayList
            lp = LookupList()

            For Each item As BaseItem In lp
                Dim tag As String
                tag = item.TagName()
                Select Case tag

                    Case "GEN:BUTTON"
                        Dim buttonItem As HTMLItem
                        ' Get the type of GEN:Button
                        buttonItem = item
                        Dim buttonName As String
                        ' IndexOf is a substring test on the button's NAME, and an enum member's
                        ' ToString is its name, so a button named "OrderDeleteButton1" matches
                        ' DeleteButton.
                        buttonName = buttonItem.Attribute("NAME")

                        If (buttonName.IndexOf(PanelTemplate.ButtonActionTypes.DeleteButton.ToString) >= 0 OrElse _
                              buttonName.IndexOf(PanelTemplate.ButtonActionTypes.ExportButton.ToString) >= 0 OrElse _
                              buttonName.IndexOf(PanelTemplate.ButtonActionTypes.AddButton.ToString) >= 0 OrElse _
                              buttonName.IndexOf(PanelTemplate.ButtonActionTypes.NewButton.ToString) >= 0 OrElse _
                              buttonName.IndexOf(PanelTemplate.ButtonActionTypes.EditButton.ToString) >= 0) Then

                            ' The record panel is nothing for standard buttons, which means that the first criteria will 
                            '   be met.
                            If IsNothing(buttonItem.RecordPanel) OrElse _
                               Not buttonItem.RecordPanel.CanHaveMultipleRecords Then
                                ' At this point we detected that the page contains a button that was added
                                '   as a button that can operate on standard output in the designer

                                Dim cellItem As NestedHTMLItem
                                ' The cell holding the button; the climb below starts at this
                                ' level.
                                cellItem = buttonItem.FindNearestCell

                                If Not IsNothing(cellItem) AndAlso _
                                   Not IsNothing(cellItem.ParentItem) Then
                                    ' Loop through to the next record, looking for a table.

                                    Dim itemIndex As Integer
                                    ' Searches forward from the button's position in the list for
                                    ' the next table tag; reaching a GEN:RECORD first ends the
                                    ' search.
                                    For itemIndex = lp.IndexOf(item) + 1 To lp.Count - 1
                                        Dim foundItem As BaseItem

                                        foundItem = CType(lp.Item(itemIndex), BaseItem)

                                        Select Case foundItem.TagName
                                            Case "GEN:RECORD"
                                                '   not found in this section, exit.
                                                Exit For

                                            Case "GEN:TABLE"
                                                ' it contains a table, then get check the record panel
                                                If (IsNothing(foundItem.RecordPanel)) Then
                                                    Exit For
                                                End If

                                                ' Get the starting and ending ID
                                                Dim endingID As String
                                                Dim startingID As String
                                                Dim repeatingTableEndingItem As BaseItem
                                                Dim repeatingTableStartingItem As BaseItem

                                                startingID = foundItem.RecordPanel.StartingID()
                                                endingID = foundItem.RecordPanel.EndingID()

                                                repeatingTableStartingItem = foundItem
                                                ' Hashtable returns Nothing for an unknown key, so a
                                                ' missing ending tag ends the search at the check
                                                ' below.
                                                repeatingTableEndingItem = CType(_lookupTable.Item(endingID), BaseItem)

                                                Dim insertOriginalLocation As Integer
                                                Dim insertNewLocation As Integer
                                                ' Starting guesses: the start tag goes where the
                                                ' button is, and the end tag goes just after the
                                                ' table's start tag; both are replaced as the loops
                                                ' below climb the tree.
                                                insertOriginalLocation = item.ItemIndex()
                                                insertNewLocation = foundItem.ItemIndex() + 1

                                                If IsNothing(repeatingTableEndingItem) Then
                                                    Exit For
                                                End If

                                                ' Assign the first repeating item as the firstTD
                                                Dim firstRepeatingCell As BaseItem
                                                firstRepeatingCell = repeatingTableStartingItem.FindNearestCell

                                                If IsNothing(firstRepeatingCell) Then Exit For

                                                ' Loop upward until the button's cell contains the first repeating cell.
                                                '   The item that breaks the loop will be the parent to insert the items in
                                                Do While Not IsItemADescendent(cellItem, firstRepeatingCell)
                                                    insertOriginalLocation = CType(cellItem, HTMLItem).ItemIndex()
                                                    cellItem = CType(cellItem.ParentItem(), NestedHTMLItem)
                                                Loop
                                                ' Make sure that the cell exists. Otherwise we may have gone beyond the top
                                                ' of the document.
                                                If IsNothing(cellItem) Then Exit For

                                                ' Loop upwards level by level until the repeating cell reaches
                                                '   the level of the button's cell.
                                                Do While firstRepeatingCell IsNot cellItem

                                                    insertNewLocation = firstRepeatingCell.ItemIndex() + 1
                                                    firstRepeatingCell = firstRepeatingCell.ParentItem()
                                                Loop

                                                Dim buttonCellItem As NestedHTMLItem
                                                buttonCellItem = cellItem
                                                ' Insert the table ending tag, then the repeating table start tag
                                                buttonCellItem.InsertItem(insertNewLocation, repeatingTableEndingItem)

                                                buttonCellItem.InsertItem(insertOriginalLocation, repeatingTableStartingItem)

                                                Dim newContent As String
                                                ' The layout HTML is regenerated from the modified
                                                ' tree and its checksum updated after the change.
                                                newContent = LayoutHTML()
                                                UpdateChecksum(newContent, False)
                                                ' Only the first matching table after a button is
                                                ' moved.
                                                Exit For
                                        End Select


                                    Next
                                End If
                            End If
                        End If
                End Select
            Next item

            ' Move the tags of repeating records and tables so that they surround
            '   the parents of the cells they are in.  Repeat until nothing is moved,
            '   but at most 100 times.
            continueNormalProcess = False
            ' Each pass moves at most one tag pair, so at most 100 pairs are moved before the loop
            ' stops.
            Dim pagePassCount As Integer
            pagePassCount = 1
            Do

                continueNormalProcess = False
                Dim index As Integer
                index = 0
                ' Scans from the last item back to the first; the first start tag that qualifies
                ' is moved and ends the pass.
                index = lp.Count - 1
                Do While index >= 0
                    Dim item As BaseItem
                    item = CType(lp.Item(index), BaseItem)

                    If item.IsStartTag Then
                        Select Case item.TagName
                            Case "GEN:RECORD", "GEN:TABLE"

                                ' Make sure that it doesn't get moved to a TD tag, where
                                ' The GEN tag itself is in the TD tag.  
                                Dim tableTagName As String
                                tableTagName = item.ParentItem.TagName
                                ' An empty parent tag name means the item has no real enclosing
                                ' element, so there is nothing to hoist into. A tag in a TABLE
                                ' already wraps whole rows.
                                If tableTagName = "TD" OrElse _
                                   tableTagName = "TH" OrElse _
                                   tableTagName = "TABLE" OrElse _
                                   tableTagName = "" Then
                                    ' GoTo jumps to the index decrement, so this item is skipped
                                    ' and the scan goes on backwards.
                                    GoTo ContinueDo
                                End If

                                ' If the record-panel is not bound, user hand-editted the panel
                                '   move on to the next record.
                                If IsNothing(item.RecordPanel) Then
                                    GoTo ContinueDo
                                End If

                                Dim recordItem As HTMLItem
                                recordItem = item

                                ' Get the template at the beginning of the record
                                Dim templateFound As BaseItem
                                templateFound = Nothing
                                ' A GEN:TEMPLATE belongs to this record only if it appears before
                                ' the next GEN:RECORD or GEN:TABLE tag in the list.
                                For itemIndex As Integer = index + 1 To lp.Count - 1
                                    Dim foundItem As BaseItem
                                    foundItem = CType(lp.Item(itemIndex), BaseItem)

                                    Select Case foundItem.TagName
                                        Case "GEN:TEMPLATE"
                                            templateFound = foundItem
                                            Exit For
                                        Case "GEN:RECORD", "GEN:TABLE"
                                            Exit For
                                    End Select
                                Next

                                ' Get the starting and ending ID
                                Dim endingTDID As String
                                Dim startingTDID As String
                                Dim firstTDItem As BaseItem
                                Dim lastTDItem As BaseItem

                                Dim insertOriginalLocation As Integer
                                Dim insertNewLocation As Integer
                                insertOriginalLocation = 0
                                insertNewLocation = 0
                                startingTDID = item.RecordPanel.StartingID()
                                endingTDID = item.RecordPanel.EndingID()

                                firstTDItem = item
                                ' The end tag is found through the panel's ending ID; the start
                                ' tag is the current item itself.
                                lastTDItem = CType(_lookupTable.Item(endingTDID), BaseItem)

                                Dim immediateParentToTD As NestedHTMLItem
                                Dim immediateParentToTD2 As NestedHTMLItem
                                immediateParentToTD = Nothing
                                immediateParentToTD2 = Nothing

                                ' Goes two levels up from the start tag when the grandparent
                                ' exists: for a tag inside a DIV inside a TD, immediateParentToTD
                                ' becomes the TD, and the tag is later moved into that TD's
                                ' parent.
                                immediateParentToTD = CType(firstTDItem.ParentItem, NestedHTMLItem)
                                If firstTDItem.ParentItem.TagName <> "TABLE" Then
                                    If Not IsNothing(immediateParentToTD.ParentItem) Then
                                        immediateParentToTD = CType(immediateParentToTD.ParentItem, NestedHTMLItem)
                                    End If
                                End If

                                ' The same two-level climb for the end tag.
                                immediateParentToTD2 = CType(lastTDItem.ParentItem, NestedHTMLItem)
                                If lastTDItem.ParentItem.TagName <> "TABLE" Then
                                    If Not IsNothing(immediateParentToTD2.ParentItem) Then
                                        immediateParentToTD2 = CType(immediateParentToTD2.ParentItem, NestedHTMLItem)
                                    End If
                                End If

                                ' If either one of the two parents are not in a cell, then move on
                                If Not IsNothing(immediateParentToTD.ParentItem) AndAlso Not IsNothing(immediateParentToTD2.ParentItem) Then
                                    Dim immediateBigParentToTD As NestedHTMLItem
                                    Dim immediateBigParentToTD2 As NestedHTMLItem

                                    immediateBigParentToTD = CType(immediateParentToTD.ParentItem, NestedHTMLItem)
                                    immediateBigParentToTD2 = CType(immediateParentToTD2.ParentItem, NestedHTMLItem)

                                    ' When both tags sit in the same table, the end tag goes just
                                    ' after the end branch and the start tag just before the start
                                    ' branch, with the template placed right after the start tag.
                                    If firstTDItem.FindNearestTable() Is lastTDItem.FindNearestTable() Then
                                        ' Insert the ending tag after the parent of the ending cell
                                        immediateBigParentToTD.InsertItem((CType(immediateParentToTD2, HTMLItem)).ItemIndex + 1, lastTDItem)

                                        Dim movedElementIndex As Integer

                                        ' Insert the starting tag before the parent of the starting cell
                                        movedElementIndex = CType(immediateParentToTD, HTMLItem).ItemIndex
                                        immediateBigParentToTD.InsertItem(movedElementIndex, firstTDItem)
                                        ' move the template as well, if it exists
                                        If Not IsNothing(templateFound) Then
                                            immediateBigParentToTD.InsertItem(movedElementIndex + 1, templateFound)
                                        End If

                                    Else
                                        ' The starting and ending tags are not in the same table.
                                        If immediateParentToTD.LevelsDeep <= immediateParentToTD2.LevelsDeep Then
                                            ' The ending tag goes at the end of the starting cell's parent.
                                            immediateBigParentToTD.InsertItem(immediateBigParentToTD.ItemList.Count, lastTDItem)

                                            ' Insert the starting tag and template
                                            Dim movedElementIndex As Integer
                                            movedElementIndex = CType(immediateParentToTD, HTMLItem).ItemIndex
                                            immediateBigParentToTD.InsertItem(movedElementIndex, firstTDItem)
                                            If Not IsNothing(templateFound) Then
                                                immediateBigParentToTD.InsertItem(movedElementIndex + 1, templateFound)
                                            End If
                                        Else
                                            ' The repeating record spans other records (possibly it's an unbound line item)
                                            ' Both tags are moved into the parent of the ending cell.

                                            immediateBigParentToTD2.InsertItem(CType(immediateParentToTD2, HTMLItem).ItemIndex + 1, lastTDItem)

                                            Dim movedElementIndex As Integer
                                            movedElementIndex = 0
                                            ' On this path the start tag goes first in the end
                                            ' side's container, at index 0, with the template at
                                            ' index 1.
                                            immediateBigParentToTD2.InsertItem(movedElementIndex, firstTDItem)
                                            If Not IsNothing(templateFound) Then
                                                immediateBigParentToTD2.InsertItem(movedElementIndex + 1, templateFound)
                                            End If
                                        End If
                                    End If

                                    ' The layout HTML and checksum are rebuilt, and the pass ends
                                    ' so the next pass re-reads LookupList, since list positions
                                    ' shifted after the move.
                                    Dim newContent As String
                                    newContent = LayoutHTML()
                                    UpdateChecksum(newContent, False)

                                    continueNormalProcess = True

                                    ' Start another pass over the rebuilt list.
                                    Exit Do
                                End If
                        End Select
                    End If
ContinueDo:
                    index = index - 1
                Loop

                ' A pass that moved nothing means the layout is settled.
                If Not continueNormalProcess Then
                    Exit Do
                End If

                lp = LookupList()
                pagePassCount = pagePassCount + 1
            Loop While pagePassCount <= 100
            
            Return False
        Catch e As Exception
            HandleException(e)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reloads the current file with the same editable and menu settings while keeping the scroll
    ''' position, then saves state. Selectable is left at its default of True, and Restart also
    ''' forces it True for editable pages.
    ''' </summary>
    Public Sub Refresh()
        If _propertyUpdateInProgress Then
            Exit Sub
        End If

        If IsNothing(_browser) Then
            Restart(_fullFilePath, _doc, _isEditable, , _highlightMenu, False)
        Else
            Restart(_fullFilePath, _browser, _isEditable, , _highlightMenu, False)
        End If

        SaveState()

    End Sub


#End Region

    Private Sub UpdateTakeFocusImplementation()

        Try
            ' ISDTakeFocus is read and written through late binding, which Option Strict Off
            ' allows; it is only changed when the body already has the property.
            If Not IsNothing(IEDocumentObject) AndAlso _
               Not IsNothing(IEDocumentObject.body) AndAlso _
               Not IsNothing(CObj(IEDocumentObject.body).ISDTakeFocus) Then

                ' The body may take focus only when there is no _doc, the shared active flag is
                ' set, and either the page can't be edited or _editorShouldNotTakeFocus is False;
                ' every other case writes "false".
                If (IsNothing(_doc) AndAlso _isActive) Then
                    If Not IsEditable OrElse Not _editorShouldNotTakeFocus Then
                        CObj(IEDocumentObject.body).ISDTakeFocus = "true"
                        Exit Sub
                    End If
                End If

                CObj(IEDocumentObject.body).ISDTakeFocus = "false"
            End If
        Catch

        Finally
        End Try
    End Sub

    Private Sub UpdateTakeFocus()
        ' All focus handling is skipped when the MSHTML library isn't present, so the
        ' implementation's COM calls never run without it.
        If Not WebBrowserControl.IsMSHTMLDllPresent Then
            Exit Sub
        End If

        UpdateTakeFocusImplementation()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Before the comparison, edits still pending in the snippet editor are flushed for editable
    ''' pages, ignoring any error, with EndEdit always run.
    ''' </summary>
    Private Sub CheckForUpdatedFile()
        Dim changes As DateTime

        If IsEditable Then
            Try
                BeginEdit()
                UpdateHTMLSnippetEditor()
            Catch ex As Exception
                ' Just get out.
            Finally
                EndEdit(True)
            End Try
        End If

        If FullFilePath.Trim() = "" Then
            Exit Sub
        End If

        If Not System.IO.File.Exists(FullFilePath) Then
            Exit Sub
        End If

        changes = System.IO.File.GetLastWriteTimeUtc(FullFilePath)

        ' The stored time is updated before the prompt, so pressing Cancel won't prompt again for
        ' the same file time.
        If _lastChanged <> changes Then
            _lastChanged = changes
            Dim msg As String

            msg = String.Concat(Filename(FullFilePath), " has been modified outside of GalvaVik Designer.  Okay to retrieve the changes?")

            If System.Windows.Forms.MessageBox.Show(msg, "File Changes", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.OK Then
                UpdateStatusBar("Retrieving changes...")
                Try
                    ' The NAME of the selected HTML item is kept so FindGENItemByName can reselect
                    ' it after the reload has replaced every item.
                    Dim mostRecentlyUsedControl As String = ""
                    If IsEditable Then
                        BeginEdit()
                        If Not IsNothing(MostRecentlySelectedItem) Then
                            If MostRecentlySelectedItem.IsHTML Then
                                Dim selectedHtmlItem As HTMLItem = CType(MostRecentlySelectedItem, HTMLItem)
                                mostRecentlyUsedControl = selectedHtmlItem.Attribute("NAME")
                            End If
                        End If
                    End If

                    Dim sBuf As String
                    sBuf = ReadTextFile(_fullFilePath)

                    ' Re-read after the file is read, so the next check compares against the
                    ' version just loaded.
                    _lastChanged = System.IO.File.GetLastWriteTimeUtc(_fullFilePath)

                    ReloadHTML(sBuf)
                    If IsEditable Then
                        If mostRecentlyUsedControl <> "" Then
                            Dim selectItem As BaseItem
                            selectItem = FindGENItemByName(mostRecentlyUsedControl)
                            If Not IsNothing(selectItem) Then
                                selectItem.Selected = True
                            End If
                        End If
                    Else
                        ' Pages that can't be edited are re-rendered here after the reload.
                        Render(True)
                    End If
                    If IsNothing(MostRecentlySelectedItem) Then
                        SetInitialSelection()
                    End If

                Catch ex As Exception
                    ClearStatusBar()
                    HandleException(ex)
                    ' The Finally block still runs EndEdit, but the unsaved-change flags and the
                    ' success message below are skipped.
                    Exit Sub
                Finally
                    If IsEditable Then
                        EndEdit(True)
                    End If
                End Try

                If IsEditable Then
                    ' The buffer now matches the disk, so the unsaved-change flags are cleared.
                    _undoBuffer.AreThereUnsavedChanges = False
                    Me.UnsavedSnippetChanges = False
                End If

                UpdateStatusBar("The changes have been retrieved.")
            End If
        End If
    End Sub

    Public Sub Activate()
        ' The check runs before the instance is marked active, so the reload prompt appears before
        ' focus handling is updated.
        CheckForUpdatedFile()
        _isActive = True
        UpdateTakeFocus()
    End Sub

    Public Sub Deactivate()
        _isActive = False
        UpdateTakeFocus()
    End Sub

    ''' <summary>
    ''' Toggles a tag such as "B" on the cells of the current selection: every such tag among those
    ''' cells' children is removed first, and when the style was off, each affected cell is wrapped
    ''' in a new start and end tag pair.
    ''' </summary>
    Public Sub ToggleFontStyle(ByVal tagName As String)
        Try
            BeginEdit()

            Dim isOn As Boolean
            ' If any selected item's cell already has a start tag with this name, the toggle turns
            ' the style off.
            isOn = Not IsFontStyleOn(tagName)

            Dim startTagNameLower As String
            startTagNameLower = tagName.ToLower(System.Globalization.CultureInfo.InvariantCulture)

            ' Delete any tags that exist within the selection
            Dim toBeDeleted As New ArrayList
            Dim lp As ArrayList
            lp = LookupList()
            For Each item As BaseItem In lp
                If item.Selected Then
                    Dim cell As NestedHTMLItem
                    cell = item.FindNearestCell
                    If Not IsNothing(cell) Then
                        Dim index As Integer
                        Dim foundItem As BaseItem

                        For index = 0 To cell.GetNumberOfChildren - 1
                            If cell.FindItem(index, foundItem) Then
                                ' Matches start and end tags alike, so both halves of each pair
                                ' are deleted.
                                If foundItem.TagName = tagName Then
                                    toBeDeleted.Add(foundItem)
                                End If
                            End If
                        Next
                    End If
                End If
            Next

            For Each item As BaseItem In toBeDeleted
                item.Delete()
            Next

            ' Add the tags into selected cells that don't have it
            If isOn Then
                Dim toBeModified As New ArrayList
                For Each item As BaseItem In lp
                    If item.Selected Then
                        Dim cell As NestedHTMLItem
                        cell = item.FindNearestCell
                        If Not IsNothing(cell) Then
                            ' Skip items inside a selected cell unless the item is the cell itself.
                            If item.TagName <> "TD" AndAlso _
                                item.TagName <> "TH" AndAlso _
                                cell.Selected Then
                                Continue For
                            End If

                            ' A cell with several selected items inside it is wrapped only once.
                            If toBeModified.IndexOf(cell) < 0 Then
                                toBeModified.Add(cell)
                            End If
                        End If
                    End If
                Next

                For Each cell As NestedHTMLItem In toBeModified
                    Dim startTag As HTMLItem
                    Dim endTag As HTMLItem
                    ' The new items keep tagName as given for TagName, while their HTML text uses
                    ' the lower-case form: "B" produces "<b>" and "</b>".
                    startTag = New HTMLItem(Me, cell, "ISD" & NewID.ToString(), tagName, True, "<" & startTagNameLower & ">")
                    endTag = New HTMLItem(Me, cell, "ISD" & NewID.ToString(), tagName, False, "</" & startTagNameLower & ">")

                    ' The start tag goes at index 0 and the end tag at the current count, so the
                    ' pair wraps all of the cell's existing content.
                    cell.InsertItem(0, startTag)
                    cell.InsertItem(cell.ItemList.Count, endTag)
                Next
            End If

        Catch e As Exception
            HandleException(e)
        Finally
            ' EndEdit(True) runs even after an exception, so each BeginEdit is matched.
            EndEdit(True)
        End Try
    End Sub

    ''' <summary>
    ''' Only the direct children of each selected item's nearest cell are checked, and only start
    ''' tags count.
    ''' </summary>
    Public Function IsFontStyleOn(ByVal tagName As String) As Boolean
        Try
            Dim lp As ArrayList
            lp = LookupList()
            For Each item As BaseItem In lp
                If item.Selected Then
                    Dim cell As NestedHTMLItem
                    cell = item.FindNearestCell
                    If Not IsNothing(cell) Then
                        Dim index As Integer
                        Dim foundItem As BaseItem

                        For index = 0 To cell.GetNumberOfChildren - 1
                            If cell.FindItem(index, foundItem) Then
                                If foundItem.TagName = tagName AndAlso foundItem.IsStartTag Then
                                    Return True
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            Return False
        Catch e As Exception
            ' The Catch block has no Return, so after HandleException the function yields the
            ' Boolean default, False.
            HandleException(e)
        Finally
        End Try
    End Function

    ' ************************** Utility functions: **************************

    Public Sub RestoreFocusImplementation()
        ' The take-focus attribute is updated before the document is asked to focus, and any error
        ' from the late-bound focus call is ignored.
        UpdateTakeFocus()

        Try
            If Not IsNothing(IEDocumentObject) Then
                CObj(IEDocumentObject).focus()
            End If
        Catch

        Finally
        End Try

    End Sub

    Public Sub RestoreFocus()
        ' Does nothing when the MSHTML library isn't present.
        If Not WebBrowserControl.IsMSHTMLDllPresent Then
            Exit Sub
        End If

        RestoreFocusImplementation()
    End Sub

    Overridable Public Function GetNumberOfGENStartTags(ByVal name As String) As Integer
        Dim pageInformation As PageInfo
        ' Uses the cached page information and builds it only when there is none cached; the
        ' result is 0 when neither exists.
        pageInformation = _pageinfo
        If IsNothing(pageInformation) Then
            pageInformation = GetPageInfo()
        End If

        If IsNothing(pageInformation) Then
            Return 0
        End If

        Return pageInformation.HowManyTimesInMasterDictionary(name)

    End Function

    Private Sub MarkEntirePageDirty()
        ' Hashtable enumeration yields DictionaryEntry values, so the late-bound Value is the
        ' BaseItem.
        For Each item As Object In _lookupTable
            Dim editorItem As BaseItem
            editorItem = CType(item.Value, BaseItem)
            editorItem.IsDirty = True
        Next
        ' After every item is marked dirty, a full render is forced; MarkEntirePageClean only
        ' clears the flags and forces no render.
        ForceSlowRender()
    End Sub

    Private Sub MarkEntirePageClean()
        For Each item As Object In _lookupTable
            Dim editorItem As BaseItem
            editorItem = CType(item.Value, BaseItem)
            editorItem.IsDirty = False
        Next
    End Sub
End Class

End Namespace
