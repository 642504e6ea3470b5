Imports System.Math
Imports System.Threading
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports mshtml


Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports CSharpUtilities

Namespace DesignerUI.PageBuilder

	Partial Public Class HTMLEditor
        Inherits HTMLUpdator

		' Path to the file on disk (without any extension - .html is inferred)
		Private _bufferPosition As Integer
		Private _moveJustDone As Boolean

		Private _maxID As Long
		' Object representing the HTML for the entire file

		Private _isVertical As Boolean

		Private Shared showHtmlGlobal As Boolean
		Private _showHTML As Boolean

		Private _renderDone As Boolean
		Private _doSlowRender As Boolean
        Private _doNotInsertMarkers As Boolean

        ' This is used to keep track of the number of times a table cell has been selected which, in order to prevent incorrect cell selections
        ' from casting in a changed state on the file because of unintended keyboard input.


        Public ReadOnly Property FullFilePath() As String
            Get
                Return _fullFilePath
            End Get
        End Property

        Public ReadOnly Property ShowHTML() As String
            Get
                ' Returns the Boolean as text, "True" or "False".
                Return CStr(_showHTML)
            End Get
        End Property

        Public ReadOnly Property IsTemplate() As Boolean
            Get
                Return _isTemplate
            End Get
        End Property

        Public ReadOnly Property LookupTable() As Hashtable
            Get
                Return _lookupTable
            End Get
        End Property

        Public ReadOnly Property IsEditable() As Boolean
            Get
                Return _isEditable
            End Get
        End Property

        Public ReadOnly Property IsSelectable() As Boolean
            Get
                Return _isSelectable
            End Get
        End Property

        Public ReadOnly Property IsVertical() As Boolean
            Get
                Return _isVertical
            End Get
        End Property

        Private Sub ResetID()
            ' IDs start at 1000000000 after every reset.
            _maxID = 1000000000
        End Sub

        Public Function NewID() As Long
            ' Returns the current value and then advances it: the first call after a reset returns
            ' 1000000000 and the next returns 1000000001.
            Dim oldMaxId As Long = _maxID
            _maxID += 1
            Return oldMaxId
        End Function

        Private Sub DoBodyClick()
            ' Both the document and its body must exist before the click is sent.
            If Not IsNothing(IEDocumentObject) AndAlso Not IsNothing(IEDocumentObject.body) Then
                Try
                    IEDocumentObject.body.click()
                Catch e As Exception
                    ' Ignore the case when body.click() fails.  There are too many cases where this leads to 
                    ' "Operation aborted" errors.
                    DesignerUtilities.LogCaughtException(e, "body click", "HTMLEditor.Render", EventLogEntryType.Warning)
                End Try
            End If
        End Sub

        Private Sub UpdateSelection(ByRef list As ArrayList)
            Try
                If Not IsNothing(IEDocumentObject) Then
                    Dim tItem As BaseItem
                    For Each t As Object In list
                        tItem = CType(t, BaseItem)
                        If tItem.Selected OrElse _mustUpdateUnselectedCells Then
                            Dim body As mshtml.IHTMLElement = CType(CType(IEDocumentObject, Object).getElementById(tItem.ID), mshtml.IHTMLElement)
                            If Not IsNothing(body) Then
                                ' Get the current #forced toggle state
                                ' Only check #forced toggle when we are going to clear it - for performance reasons
                                Dim isCurrentlyForcedToggledOn As Boolean = False
                                Dim currentlyForcedToggledOn As Object
                                ' The attribute is read only when unselected items must be cleared
                                ' too; otherwise the flag stays False and every selected item gets
                                ' the attribute written.
                                If _mustUpdateUnselectedCells Then
                                    currentlyForcedToggledOn = body.getAttribute("ISDToggledOn", 0)
                                    If TypeOf currentlyForcedToggledOn Is Boolean Then
                                        isCurrentlyForcedToggledOn = CBool(currentlyForcedToggledOn)
                                    End If
                                End If

                                If tItem.Selected Then
                                    ' Set the #forced toggle attribute only if currently it is not set
                                    If Not isCurrentlyForcedToggledOn Then
                                        body.setAttribute("ISDForceToggledOn", "true", 0)
                                        If _scrollIntoView Then
                                            If _scrollIntoViewFlag Then
                                                ' True aligns the element with the top of the view
                                                ' and False aligns it with the bottom.
                                                body.scrollIntoView(True)
                                            Else
                                                body.scrollIntoView(False)
                                            End If
                                            ' Both flags are cleared after the first selected item
                                            ' is scrolled to, so at most one item is scrolled into
                                            ' view per pass.
                                            _scrollIntoView = False
                                            _scrollIntoViewFlag = False
                                        End If
                                    End If
                                ElseIf _mustUpdateUnselectedCells Then
                                    ' Explicitly reset the #forced toggle, if it is set
                                    If isCurrentlyForcedToggledOn Then
                                        body.setAttribute("ISDForceToggledOn", "false", 0)
                                    End If
                                End If
                            End If

                        End If
                    Next
                End If
            Catch e As Exception
                ' Ignore the error and move on
                DesignerUtilities.LogCaughtException(e, "setting VE item selection", "HTMLEditor.Render", EventLogEntryType.Warning)
            End Try
        End Sub

        Private Sub DoFastRender(ByRef list As ArrayList)
            Try
                ' Deal with fast render case
                If Not IsNothing(IEDocumentObject) Then
                    Dim sb As New StringBuilder

                    For Each tItem As BaseItem In list
                        Dim item As BaseItem = tItem
                        If item.IsDirty Then
                            Dim body As mshtml.IHTMLElement = CType(CType(IEDocumentObject, Object).getElementById(item.ID), mshtml.IHTMLElement)
                            If Not IsNothing(body) Then
                                ' One builder is reused for every item, so it must be emptied
                                ' before each item's HTML is appended.
                                sb.Remove(0, sb.Length)
                                item.AppendChildrenPreviewHTML(sb)
                                Select Case item.TagName
                                    ' Table parts keep their own element, and so their ID, and
                                    ' only their contents are replaced. Every other item replaces
                                    ' its whole element with its generated preview HTML.
                                    Case "TD", "TH", "TR", "TABLE"
                                        body.innerHTML = sb.ToString()
                                    Case Else
                                        body.outerHTML = sb.ToString()
                                End Select
                                ' Cleared only when the element was found in the document, so an
                                ' item with no matching element stays dirty.
                                item.IsDirty = False
                            End If
                        End If
                    Next
                End If
            Catch e As Exception
                ' Any failure part way through falls back to a full-page render on the next
                ' Render; items already patched are left as they are.
                ForceSlowRender()
                DesignerUtilities.WriteEventLog("Unexpected event during FasterRender", e.Message, "HTMLEditor.DoFastRender", Nothing, EventLogEntryType.Information)
            End Try
        End Sub

        Private Sub DoSlowRender()
            ' Render WHOLE page.  Do not use this unless some drastic editing has
            ' been done such as a tag or marker has been edited and none of the other
            ' IE methods could be employed fluidly.
            Try
                ' The full preview HTML is built before either output path is chosen.
                Dim sb As StringBuilder = PreviewHTML()
                If IsNothing(_browser) Then ' run with IE
                    Try
                        If Not IsNothing(_doc) AndAlso Not IsNothing(_doc) Then
                            ' Without a WebBrowserControl the preview is written straight into the
                            ' document with open, write and close.
                            _doc.open(vbNullString, Nothing, Nothing, Nothing)
                            _doc.write(sb.ToString)
                            _doc.close()
                            If Not IsNothing(_doc) AndAlso Not IsNothing(_doc.body) Then
                                _doc.body.click()
                            End If
                        End If
                    Catch	' Ignore the error - normally ACCESS of OPERATION ABORTED problems
                    End Try
                Else ' not run with IE
                    ' With a WebBrowserControl, the whole content is handed to the control in one
                    ' call.
                    _browser.UpdateContent(sb, False)
                End If
                ' Runs even when the direct write above failed, because that inner error is
                ' swallowed.
                MarkEntirePageClean()
            Catch e As Exception
                DesignerUtilities.LogCaughtException(e, "slow render", "HTMLEditor.Render", EventLogEntryType.Warning)
            End Try
        End Sub

        '<summary>
        ' Invalidates portions of the page that have changed and
        ' repaints the WebBrowserControl that covers the HTML Editor's
        ' client area
        '<param name="fixupMarkers">If there is any chance that the
        ' markers have become invalid, then this param needs to be set to true.
        ' If it is set to false, things will go a bit faster but at the risk
        ' of incorrect rendering.  In case of doubt, use true.
        '</summary>
        Public Overloads Sub Render(Optional ByVal fixupMarkers As Boolean = True)
            ' Remember the current culture so that it can be restored afterwards.
            Dim sysCulture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

            Try

                ' Update the page info stuff
                GetPageInfo()

                ' Set the fact that a render is in progress here
                _renderInProgress = True

                ' Makes sure the ID is stays within a max and min level
                RenumberIDs()

				' Digest must be fixed up (row/column in sync) before lookup table is created
				If fixupMarkers Then
					FixupAllMarkers()
				End If

                ' The lookup table maps the editor area to the display area.
                UpdateLookupTable()	' Makes an array that maps editor area/VE area

                ' Turn ensure currency formatting always is turned on
                DesignerUI.Dialogs.FieldPropertiesDialog.TurnOnCurrentCulture()

                UpdateToolbarEnableState()
                If IsNothing(MostRecentlySelectedItem) Then
                    UpdateSourceText(Nothing)
                Else
                    ' The source view follows the most recently selected item, or shows nothing
                    ' when there is none.
                    UpdateSourceText(MostRecentlySelectedItem.ID)
                End If

                ' Deal With Display Area / ViewEngine Marker Area
                Dim list As ArrayList = LookupList()

                ' Without the MSHTML library no element can be patched in place, so a single dirty
                ' item forces the whole page to be rewritten.
                If Not WebBrowserControl.IsMSHTMLDllPresent AndAlso Not _doSlowRender Then
                    Dim tItem As BaseItem
                    For Each t As Object In list
                        tItem = CType(t, BaseItem)

                        If tItem.IsDirty Then
                            ForceSlowRender()
                            Exit For
                        End If
                    Next
                End If

                Dim slowRenderDone As Boolean = _doSlowRender
                If _doSlowRender Then
                    DoSlowRender()
                Else
                    If WebBrowserControl.IsMSHTMLDllPresent Then
                        DoFastRender(list)
                    End If
                End If

                If WebBrowserControl.IsMSHTMLDllPresent Then
                    UpdateSelection(list)
                    DoBodyClick()
                End If

                ' Cleared only when a slow render was done and the render got this far; otherwise
                ' the flag stays set and the next Render redraws the whole page.
                If slowRenderDone Then
                    _doSlowRender = False
                End If
                _renderDone = True
                UpdateHTMLSnippetEditor()
                RestoreFocus()

            Catch e As Exception
                ' Generic Catcher - handle excetion as if was expected and then log it.
                HandleException(e)
            Finally
                ' Reset in Finally so that a failed render never leaves the editor marked as still
                ' rendering.
                _renderInProgress = False
                Try
                    ' Restored in Finally so that a culture change made during the render never
                    ' outlives it, even when the render throws.
                    System.Threading.Thread.CurrentThread.CurrentCulture = sysCulture
                Catch ex As Exception
                    ' Generic Catcher - handle excetion as if was expected and then log it.
                    HandleException(ex)
                End Try
            End Try
        End Sub

        Private Function GetComponentDefinition(ByVal layoutPath As String) As ComponentDefinition
            Return PagePropertiesPageUtils.GetComponentDefinition(layoutPath)
        End Function

        ' NOTE: If you add variables here, make sure they are not initialized at
		'  their declaration!
        Private Sub Inititalize( _
            Optional ByVal leaveUndoBufferAlone As Boolean = False, _
            Optional ByVal intializeSourceCode As Boolean = True, _
            Optional ByVal intializeControlsCode As Boolean = True)
            _fullFilePath = ""
            _isTemplate = False
            _fileBuffer = ""
            ' The source code and controls code can be kept across a re-initialization by passing
            ' False.
            If intializeSourceCode Then
                _sourceCode = ""
            End If
            If intializeControlsCode Then
                _controlsCode = ""
            End If
            _fileBufferArray = Nothing
            _bufferPosition = 0
            ' The counter is shared, so initializing any editor resets it for all editors.
            _cellSelectionCount = 0
            _pageinfo = Nothing

            ' Must run before the top-level item is built so that it takes the first ID of the
            ' sequence, "ISD1000000000".
            ResetID()

            ' Object representing the HTML for the entire file
            _HTML = New NestedHTMLItem(Me, Nothing, "ISD" & NewID(), "TOP_LEVEL", True, "")
            _lookupTable = New Hashtable(CInt(_fileBuffer.Length / 30))
            _columnIndex = 0

            _mostRecentlySelectedItem = Nothing

            _dragAndDropDone = False

            showHtmlGlobal = Not showHtmlGlobal

            _showHTML = False

            _dragAndDropInProgress = False

            ' When the undo buffer is kept, the count of edits in progress is kept with it.
            If Not leaveUndoBufferAlone Then
                ' Set the order of the edits to zero as there is not basis for having an edit at 1.
                _undoBuffer = New UndoBuffer
                _editsInProgress = 0
            End If
            _autoDelete = DeleteEmptyStatus.DoNotDelete

            _doSlowRender = False
            _mouseDown = False

            _doNotInsertMarkers = False
            _moveJustDone = False
            _cursorJustDone = False

            _rightToLeft = False

            ' The Editor and the resulting application will be the same LTR/RTL
            ' based on the theme chosen for the application.
            If AppWizardUtils.IsAppThemeRightToLeft(ApplicationFunctions.GetApplicationDirectory) Then
                _rightToLeft = True
            End If

            _lastToolboxTarget = Nothing
            _lastToolboxTargetDropDirection = DragDirection.Above

            _editorShouldNotTakeFocus = False

        End Sub

        ' Brings the HTML file from disk into the _fileBuffer
        Private Function ReadLayoutFile() As Boolean
            If _fullFilePath.Trim = "" OrElse Not File.Exists(_fullFilePath) Then
                Return False
            End If

            ' Reached only when the path is non-blank and the file exists; otherwise False is
            ' returned and the buffer is left as it was.
            _fileBuffer = CommonUtils.ReadTextFile(_fullFilePath)
            ' The UTC last-write time is taken from the file at the moment it is read.
            _lastChanged = IO.File.GetLastWriteTimeUtc(_fullFilePath)

            If Not IsEditable Then
				' This page is only for display -- disable various buttons
				'   that would otherwise be enabled.
                Dim tmp As String
                ' The upper-cased copy is used only to find markers without regard to case. It is
                ' not updated after each removal, so every later check still sees the file as
                ' read.
                tmp = _fileBuffer.ToUpper(CultureInfo.InvariantCulture)
                If tmp.IndexOf("<SCRIPT") >= 0 Then
                    PagePropertiesPageUtils.RemoveAllBlocks(_fileBuffer, "<SCRIPT", "</SCRIPT>")
                End If
                If tmp.IndexOf("<%") >= 0 Then
                    PagePropertiesPageUtils.RemoveAllBlocks(_fileBuffer, "<%", "%>")
                End If
                If tmp.IndexOf("<GEN:COMMENT") >= 0 Then
                    PagePropertiesPageUtils.RemoveAllBlocks(_fileBuffer, "<GEN:COMMENT>", "</GEN:COMMENT>")
                End If
                If tmp.IndexOf("<GEN:C") >= 0 Then
                    PagePropertiesPageUtils.RemoveAllBlocks(_fileBuffer, "<GEN:C>", "</GEN:C>")
                End If
                If tmp.IndexOf("ONLOAD=") >= 0 Then
                    ' Replace is case-sensitive, so each event attribute is rewritten in exactly
                    ' the three spellings listed.
                    _fileBuffer = _fileBuffer.Replace("ONLOAD=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("onload=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("Onload=", "ignoreevent=")
                End If
                If tmp.IndexOf("ONUNLOAD=") >= 0 Then
                    _fileBuffer = _fileBuffer.Replace("ONUNLOAD=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("onunload=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("Onunload=", "ignoreevent=")
                End If
                If tmp.IndexOf("ONCLICK=") >= 0 Then
                    _fileBuffer = _fileBuffer.Replace("ONCLICK=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("onclick=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("Onclick=", "ignoreevent=")
                End If
                If tmp.IndexOf("ONDBLCLICK=") >= 0 Then
                    _fileBuffer = _fileBuffer.Replace("ONDBLCLICK=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("ondblclick=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("Ondblclick=", "ignoreevent=")
                End If
                If tmp.IndexOf("ONMOUSEUP=") >= 0 Then
                    _fileBuffer = _fileBuffer.Replace("ONMOUSEUP=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("onmouseup=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("Onmouseup=", "ignoreevent=")
                End If
                If tmp.IndexOf("ONMOUSEDOWN=") >= 0 Then
                    _fileBuffer = _fileBuffer.Replace("ONMOUSEDOWN=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("onmousedown=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("Onmousedown=", "ignoreevent=")
                End If
                If tmp.IndexOf("ONKEYPRESS=") >= 0 Then
                    _fileBuffer = _fileBuffer.Replace("ONKEYPRESS=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("onkeypress=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("Onkeypress=", "ignoreevent=")
                End If
                If tmp.IndexOf("ONKEYDOWN=") >= 0 Then
                    _fileBuffer = _fileBuffer.Replace("ONKEYDOWN=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("onkeydown=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("Onkeydown=", "ignoreevent=")
                End If
                If tmp.IndexOf("ONKEYUP=") >= 0 Then
                    _fileBuffer = _fileBuffer.Replace("ONKEYUP=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("onkeyup=", "ignoreevent=")
                    _fileBuffer = _fileBuffer.Replace("Onkeyup=", "ignoreevent=")
                End If
            End If

            ' Must come after the stripping above so that the character array matches the final
            ' buffer.
            _fileBufferArray = CType(_fileBuffer, Char())

            Return True
        End Function

    End Class 'HTMLEditor

End Namespace 'GalvaVik.DesignerUI.PageBuilder
