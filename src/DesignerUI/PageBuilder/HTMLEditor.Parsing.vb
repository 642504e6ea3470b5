' Builds an editable item tree from the page layout markup held in _fileBuffer and
' _fileBufferArray, and reads and writes the editor's selection and collapsed groups as text.
' ParseLayoutHTML resets IDs and the lookup table, creates a root item and calls ParseItem
' repeatedly. ParseItem sends each position to ParseTag at "<" or to ParseText otherwise. Nested
' items become the new parent, while ParseTag can also move the ByRef parent to close or insert
' table rows and tables. ParseTag also carries a commented-out flag between calls. The selection
' and collapsed-group strings name GEN items by NAME, or name other items by their position in
' LookupList, so they only stay meaningful while the tree keeps the same shape.
Option Strict Off
Option Explicit On 

Namespace DesignerUI.PageBuilder

    Partial Public Class HTMLEditor
        Inherits HTMLUpdator

        '***********************************************************************************
        'PARSER SPECIFIC
        '***********************************************************************************

        Private Const TagsToConsolidate As String = ";GEN:FIELDLABEL;GEN:FIELDVALUE;GEN:BUTTON;GEN:LINKBUTTON;GEN:IMAGEBUTTON;GEN:PUSHBUTTON;GEN:FIELDSTATISTIC;GEN:FIELDFILTER;GEN:DATEFILTER;GEN:SEARCHFILTER;GEN:TEMPLATE;GEN:IMAGE;GEN:HEADER;GEN:FOOTER;GEN:MENU;GEN:PAGINGCONTROL;GEN:TEXT;GEN:PAGINATION;GEN:HTML;GEN:CATEGORYFILTER;GEN:INSERT;GEN:SELECTION;GEN:LITERAL;GEN:USE;GEN:LABEL;GEN:HYPERLINK;"

        ''' <summary>
        ''' Cleared by ResetSkipAppendHtmlFlags before every preview render, so each call to
        ''' PreviewHTML starts with it False.
        ''' </summary>
        Private _skipAppendingHTML As Boolean

#Region "BindTags"
        '	ParseTag: parse html and return item at current buffer position (<>)
        Private Function ParseTag(ByRef parentItem As NestedHTMLItem, ByRef item As BaseItem, ByRef tagIsCommentedOut As Boolean) As Boolean
            ' Reads one tag starting at the "<" under _bufferPosition, returns the new item (or
            ' Nothing) through item, can move parentItem up or down the tree, and leaves
            ' _bufferPosition just past the tag. It always returns True, so only ParseItem's
            ' bounds check or an exception ends the parse.
            Dim workChar As Char             ' next character we are processing
            Dim RemainderOfStartTag As String
            Dim StartTag As Boolean
            Dim SkipPastClosingDelimiter As Integer
            Dim SkipPastClosingBracket As Integer
            Dim quoteIndex As Integer
            Dim ItemHTML As String
            Dim GenTagName As String
            Dim index As Integer
            Dim tagNameEndPos As Integer
            Dim apostropheIndex As Integer
            ' The buffer position points at the "<" that opened this tag, and every offset below
            ' is measured from it.
            Dim SkipPastTagName As Integer = _bufferPosition

            ' Gives a first guess at the tag's end: the first ">" after the "<". The quote scan
            ' below replaces this guess when a double quote appears before it.
            SkipPastClosingBracket = _fileBuffer.IndexOf(">", SkipPastTagName)
            StartTag = True

            ' IndexOf returns -1 when no ">" follows, so the rest of the buffer becomes one text
            ' item. Moving to the buffer length makes ParseItem return False on its next call.
            If SkipPastClosingBracket <= SkipPastTagName Then
                item = New TextItem(Me, parentItem, "ISD" & NewID().ToString, _fileBuffer.Substring(_bufferPosition))
                _bufferPosition = _fileBuffer.Length
                Return True
            End If

            ' Only the double-quote position decides whether the slower character scan runs. A ">"
            ' inside a quoted attribute value would otherwise end the tag too early.
            quoteIndex = _fileBuffer.IndexOf("""", SkipPastTagName)
            apostropheIndex = _fileBuffer.IndexOf("'", SkipPastTagName)
            ' A value of 1 makes the Substring below include the closing ">" itself. The
            ' unterminated-quote recovery sets it to 0 and supplies a synthetic ending instead.
            SkipPastClosingDelimiter = 1
            RemainderOfStartTag = ""                    'any leftover stuff we do not understand

            If quoteIndex >= SkipPastTagName AndAlso quoteIndex < SkipPastClosingBracket Then
                Dim quoteLevel As Boolean
                Dim apostropheLevel As Boolean
                Dim nestLevel As Integer
                Dim backSlashPosition As Integer
                backSlashPosition = -1
                quoteLevel = False
                apostropheLevel = False
                nestLevel = 0

                ' Scans character by character from just after "<". Quotes and apostrophes toggle
                ' only at nest level 0, and only when the other kind is not open. Each inner "<"
                ' raises the nest level and each ">" lowers it, so markup embedded inside the tag
                ' is skipped.
                SkipPastClosingBracket = SkipPastTagName + 1
                ' The scan stops one character before the end of the buffer. If it ends this way,
                ' SkipPastClosingBracket is the last index and the tag takes the rest of the
                ' buffer.
                While SkipPastClosingBracket + 1 < _fileBufferArray.Length
                    Select Case _fileBufferArray.GetValue(SkipPastClosingBracket)
                        Case ControlChars.Quote
                            If nestLevel = 0 AndAlso Not apostropheLevel Then
                                quoteLevel = Not (quoteLevel)
                            End If
                            backSlashPosition = -1
                        Case Chr(39)
                            If nestLevel = 0 AndAlso Not quoteLevel Then
                                apostropheLevel = Not (apostropheLevel)
                            End If
                            backSlashPosition = -1
                        Case Chr(60)
                            ' A "<" at level 0 after a ">" that was seen inside quotes means the
                            ' quote was never closed. The tag is cut at that remembered ">", and a
                            ' quote plus ">" are appended. Example: for `<a title="x>text<b>`, the
                            ' result is `<a title="x">`, and parsing resumes at "text".
                            If nestLevel = 0 AndAlso backSlashPosition >= 0 Then
                                SkipPastClosingBracket = backSlashPosition
                                RemainderOfStartTag = ControlChars.Quote & ">"
                                SkipPastClosingDelimiter = 0
                                Exit While
                            End If
                            nestLevel = nestLevel + 1
                            backSlashPosition = -1
                        Case Chr(62)
                            If nestLevel > 0 Then
                                nestLevel = nestLevel - 1
                                backSlashPosition = -1
                            Else
                                ' A ">" outside any quotes at level 0 is the real end of the tag,
                                ' and the scan stops with SkipPastClosingBracket on it.
                                If Not quoteLevel AndAlso Not apostropheLevel Then
                                    Exit While
                                End If
                                ' While inside quotes, the first ">" is remembered as a possible
                                ' cut point for recovery. A second ">" forgets it again.
                                If backSlashPosition >= 0 Then
                                    backSlashPosition = -1
                                Else
                                    backSlashPosition = SkipPastClosingBracket
                                End If
                            End If
                    End Select
                    SkipPastClosingBracket = SkipPastClosingBracket + 1
                End While
            End If

            'skip past any whitespace
            tagNameEndPos = SkipPastTagName + 1
            ' Every character at or below a space counts as whitespace here, including control
            ' characters. This allows "< td" or "</ td" to still give the name TD.
            While _fileBufferArray.GetValue(tagNameEndPos) <= " "c
                tagNameEndPos = tagNameEndPos + 1
            End While

            'check if </
            If _fileBufferArray.GetValue(tagNameEndPos) = "/" Then
                ' Marks a closing tag. The "/" is skipped along with any whitespace after it, so
                ' the name can be read.
                StartTag = False
                tagNameEndPos = tagNameEndPos + 1
                'skip past any whitespace
                While _fileBufferArray.GetValue(tagNameEndPos) <= " "c
                    tagNameEndPos = tagNameEndPos + 1
                End While
            End If

            'tagNameEndPos is the beginning of tagname
            index = tagNameEndPos + 1
            'find end of tag name (space or >)
            workChar = _fileBufferArray.GetValue(index)
            ' The name ends at whitespace or ">" only. "<td class=x>" gives TD, while "<br/>"
            ' gives "BR/".
            While workChar > " "c AndAlso workChar <> ">"
                index = index + 1
                workChar = _fileBufferArray.GetValue(index)
            End While

            ' Names are compared in upper case with the invariant culture, so "gen:FieldValue" and
            ' "GEN:FIELDVALUE" match the same cases below.
            GenTagName = _fileBuffer.Substring(tagNameEndPos, index - tagNameEndPos).ToUpper(System.Globalization.CultureInfo.InvariantCulture)

            ' handle the case of <!-- by searching for the end of the comment
            If GenTagName.StartsWith("!--") Then
                ' For comments, the end moves to the ">" of "-->", found at the match plus 2, and
                ' this overrides the quote scan. With no terminator, the comment runs to the end
                ' of the buffer.
                SkipPastClosingBracket = _fileBuffer.IndexOf("-->", tagNameEndPos + 1)
                If SkipPastClosingBracket < 0 Then
                    SkipPastClosingBracket = _fileBuffer.Length - 1
                Else
                    SkipPastClosingBracket = SkipPastClosingBracket + 2
                End If
            ElseIf GenTagName.StartsWith("%--") Then
                ' "%--" must be tested before "%", because both start with "%". Adding 3 lands on
                ' the ">" of "--%>".
                SkipPastClosingBracket = _fileBuffer.IndexOf("--%>", tagNameEndPos + 1)
                If SkipPastClosingBracket < 0 Then
                    SkipPastClosingBracket = _fileBuffer.Length - 1
                Else
                    SkipPastClosingBracket = SkipPastClosingBracket + 3
                End If
            ElseIf GenTagName.StartsWith("%") Then
                ' For a server block, the end is the character after the next "%", which is
                ' normally the ">" of "%>". With no "%", the block runs to the end of the buffer.
                SkipPastClosingBracket = _fileBuffer.IndexOf("%", tagNameEndPos + 1)
                If SkipPastClosingBracket < 0 Then
                    SkipPastClosingBracket = _fileBuffer.Length - 1
                Else
                    SkipPastClosingBracket = SkipPastClosingBracket + 1
                End If
            End If

            ' Takes the raw tag text from "<" through the end character, plus any recovery suffix.
            ' Example: a tag at positions 10 to 13 gives a length of 13 - 10 + 1 = 4, as in
            ' "<td>".
            ItemHTML = _fileBuffer.Substring(SkipPastTagName, SkipPastClosingBracket - SkipPastTagName + SkipPastClosingDelimiter) _
             & RemainderOfStartTag

            ' The semicolons around the name keep partial matches out, so only TD, TH, TR and
            ' TABLE take the table-repair path.
            If ";TD;TH;TR;TABLE;".IndexOf(";" & GenTagName & ";") >= 0 Then
                If StartTag Then                 '<td etc>

                    ' Each flag stays True until the walk up the parent chain meets the element
                    ' that satisfies it. The walk stops once every flag is False.
                    Dim inTdShouldCloseTh As Boolean = False
                    Dim inThShouldCloseTd As Boolean = False
                    Dim inTrShouldCloseTr As Boolean = False
                    Dim inTableShouldCloseTable As Boolean = False

                    ' A new TD closes an open TD parent, and a new TH closes an open TH parent. A
                    ' new TR closes everything up to and including the nearest TR. TABLE sets no
                    ' flag, so it just nests under the current parent.
                    Select Case GenTagName
                        Case "TD"
                            inTdShouldCloseTh = (parentItem.TagName = "TD")
                        Case "TH"
                            inThShouldCloseTd = (parentItem.TagName = "TH")
                        Case "TR"
                            inTdShouldCloseTh = True
                            inThShouldCloseTd = True
                            inTrShouldCloseTr = True
                    End Select

                    ' The walk never goes past the root. A TABLE stops it before that table is
                    ' closed, so a new row can never close its own table.
                    Do While Not IsNothing(parentItem) AndAlso Not parentItem Is _HTML ' search up the stack for a td or table
                        If Not inTdShouldCloseTh AndAlso Not inThShouldCloseTd AndAlso Not inTrShouldCloseTr AndAlso Not inTableShouldCloseTable Then Exit Do
                        ' Each item passed over, including non-table items, gets a lower-case end
                        ' tag such as "</td>", and the parent moves up. Example: with
                        ' TABLE>TR>TD>SPAN open, a new <tr> closes SPAN, TD and TR, and leaves
                        ' TABLE as the parent.
                        If parentItem.TagName = "TD" Then
                            inTdShouldCloseTh = False
                        ElseIf parentItem.TagName = "TH" Then
                            inThShouldCloseTd = False
                        ElseIf parentItem.TagName = "TR" Then
                            inTdShouldCloseTh = False
                            inThShouldCloseTd = False
                            inTrShouldCloseTr = False
                        ElseIf parentItem.TagName = "TABLE" Then
                            Exit Do
                        End If

                        ' close tags we stop on
                        parentItem.EndTagHTML = "</" & parentItem.TagName.ToLower & ">"
                        parentItem = parentItem.ParentItem
                    Loop

                    ' A cell with no row gets a TR made for it, unless the parent is the root. A
                    ' row with no table is then wrapped in a new TABLE. Example: <div><td> becomes
                    ' DIV>TABLE>TR>TD.
                    If GenTagName = "TD" OrElse GenTagName = "TH" Then
                        ' auto-add the <tr> in case user forgot it
                        If parentItem.TagName <> "TR" AndAlso Not parentItem Is _HTML Then
                            ' The synthetic TR becomes the parent, so the new cell is created
                            ' inside it.
                            parentItem = New NestedHTMLItem(Me, parentItem, "ISD" & NewID().ToString, "TR", True, "<tr>")
                            parentItem.TagIsCommentedOut = tagIsCommentedOut
                        End If

                        ' auto-add the <table> in case user forgot it
                        If Not IsNothing(parentItem.ParentItem) AndAlso parentItem.ParentItem.TagName <> "TABLE" AndAlso Not parentItem.ParentItem Is _HTML Then
                            ' The row is taken out of its old parent and added to a TABLE created
                            ' under that same old parent. parentItem keeps pointing at the row,
                            ' not at the table.
                            Dim grandParent As BaseItem
                            grandParent = parentItem.ParentItem
                            If parentItem.ParentItem.IsNested Then
                                Dim tmpParentItem As NestedHTMLItem = CType(parentItem.ParentItem, NestedHTMLItem)
                                tmpParentItem.RemoveItem(parentItem)
                            End If
                            Dim tableItem As BaseItem
                            tableItem = New NestedHTMLItem(Me, grandParent, "ISD" & NewID().ToString, "TABLE", True, "<table>")
                            tableItem.TagIsCommentedOut = tagIsCommentedOut
                            tableItem.AddItem(parentItem)
                        End If
                    End If

                    ' Table start tags become nested items, so ParseLayoutHTML makes them the
                    ' parent for the content that follows.
                    item = New NestedHTMLItem(Me, parentItem, "ISD" & NewID().ToString, GenTagName, StartTag, ItemHTML)
                    item.TagIsCommentedOut = tagIsCommentedOut
                Else                    ' </td...>
                    'find first parent with a TD or TH

                    Dim inTdShouldCloseTh As Boolean = False
                    ' For end tags, a stray </td> or </th> whose parent is not that same cell sets
                    ' no flag and changes nothing. </tr> and </table> walk up until they reach
                    ' their own element.
                    Dim inThShouldCloseTd As Boolean = False
                    Dim inTrShouldCloseTr As Boolean = False
                    Dim inTableShouldCloseTable As Boolean = False

                    '</td> should cause all following invalid tags to be closed
                    Select Case GenTagName
                        ' </table> does not set inThShouldCloseTd, but reaching a TR or TABLE
                        ' clears every flag anyway.
                        Case "TD"
                            inTdShouldCloseTh = (parentItem.TagName = "TD")
                        Case "TH"
                            inThShouldCloseTd = (parentItem.TagName = "TH")
                        Case "TR"
                            inTdShouldCloseTh = True
                            inThShouldCloseTd = True
                            inTrShouldCloseTr = True
                        Case "TABLE"
                            inTdShouldCloseTh = True
                            inTrShouldCloseTr = True
                            inTableShouldCloseTable = True
                    End Select

                    ' This walk has no root guard. If no matching element exists above, parentItem
                    ' can become Nothing, and ParseLayoutHTML then falls back to the root.
                    Do While Not IsNothing(parentItem)
                        If Not inTdShouldCloseTh AndAlso Not inThShouldCloseTd AndAlso Not inTrShouldCloseTr AndAlso Not inTableShouldCloseTable Then Exit Do
                        'close intermediate tags
                        If parentItem.TagName = "TD" Then
                            inTdShouldCloseTh = False
                        ElseIf parentItem.TagName = "TH" Then
                            inThShouldCloseTd = False
                        ElseIf parentItem.TagName = "TR" Then
                            inTdShouldCloseTh = False
                            inThShouldCloseTd = False
                            inTrShouldCloseTr = False
                        ElseIf parentItem.TagName = "TABLE" Then
                            inTdShouldCloseTh = False
                            inThShouldCloseTd = False
                            inTrShouldCloseTr = False
                            inTableShouldCloseTable = False
                        End If

                        ' Only the item whose name matches gets the end tag text exactly as
                        ' written in the buffer. Items passed over on the way keep whatever end
                        ' tag they already had.
                        If GenTagName = parentItem.TagName Then
                            parentItem.EndTagHTML = ItemHTML
                        End If

                        parentItem = parentItem.ParentItem
                    Loop
                    ' A table end tag produces no item of its own, because its text now lives in
                    ' the matched element's EndTagHTML.
                    item = Nothing
                End If
            Else
                'consolidate gen tags on serialize
                Dim tagShouldBeConsolidated As Boolean
                ' Any non-table tag name works here, including GEN tags, plain HTML and server
                ' blocks.
                tagShouldBeConsolidated = False
                ' End tags of GEN names listed in TagsToConsolidate produce no item, and they do
                ' not move the parent.
                If Not StartTag AndAlso TagsToConsolidate.IndexOf(";" & GenTagName & ";") >= 0 Then
                    tagShouldBeConsolidated = True
                End If
                If tagShouldBeConsolidated Then
                    item = Nothing
                Else
                    ' Start tags in the list get their name rewritten to a fixed mixed case, while
                    ' TagName stays upper case.
                    If TagsToConsolidate.IndexOf(";" & GenTagName & ";") >= 0 Then

                        Dim newGenTagName As String
                        newGenTagName = ""
                        Select Case GenTagName
                            Case "GEN:FIELDLABEL"
                                newGenTagName = "GEN:FieldLabel"
                            Case "GEN:FIELDVALUE"
                                newGenTagName = "GEN:FieldValue"
                            Case "GEN:BUTTON"
                                newGenTagName = "GEN:Button"
                            Case "GEN:LINKBUTTON"
                                newGenTagName = "GEN:LinkButton"
                            Case "GEN:IMAGEBUTTON"
                                newGenTagName = "GEN:ImageButton"
                            Case "GEN:PUSHBUTTON"
                                newGenTagName = "GEN:PushButton"
                            Case "GEN:RECORD"
                                newGenTagName = "GEN:Record"
                            Case "GEN:TABLE"
                                newGenTagName = "GEN:Table"
                            Case "GEN:FIELDSTATISTIC"
                                newGenTagName = "GEN:FieldStatistic"
                            Case "GEN:FIELDFILTER"
                                newGenTagName = "GEN:FieldFilter"
                            Case "GEN:DATEFILTER"
                                newGenTagName = "GEN:DateFilter"
                            Case "GEN:SEARCHFILTER"
                                newGenTagName = "GEN:SearchFilter"
                            Case "GEN:TEMPLATE"
                                newGenTagName = "GEN:Template"
                            Case "GEN:IMAGE"
                                newGenTagName = "GEN:Image"
                            Case "GEN:INSERT"
                                newGenTagName = "GEN:Insert"
                            Case "GEN:HEADER"
                                newGenTagName = "GEN:Header"
                            Case "GEN:FOOTER"
                                newGenTagName = "GEN:Footer"
                            Case "GEN:MENU"
                                newGenTagName = "GEN:Menu"
                            Case "GEN:PAGINGCONTROL"
                                newGenTagName = "GEN:PagingControl"
                            Case "GEN:PAGINATION"
                                newGenTagName = "GEN:Pagination"
                            Case "GEN:HTML"
                                newGenTagName = "GEN:HTML"
                            Case "GEN:TEXT"
                                newGenTagName = "GEN:Text"
                            Case "GEN:CATEGORYFILTER"
                                newGenTagName = "GEN:CategoryFilter"
                            Case "GEN:SELECTION"
                                newGenTagName = "GEN:Selection"
                            Case "GEN:LITERAL"
                                newGenTagName = "GEN:Literal"
                            Case "GEN:USE"
                                newGenTagName = "GEN:Use"
                            Case "GEN:LABEL"
                                newGenTagName = "GEN:Label"
                            Case "GEN:HYPERLINK"
                                newGenTagName = "GEN:Hyperlink"
                            Case Else
                                ' Every name in TagsToConsolidate needs a case here. A name added
                                ' to the list without a case throws, and ParseItem then stops the
                                ' whole parse.
                                Throw New Exception("Missing gen:tag handling")
                        End Select

                        If newGenTagName <> "" Then
                            If StartTag Then
                                ' The cut length is "<" plus the name. Upper-casing these ASCII
                                ' names does not change their length, so only the name is
                                ' replaced. Example: "<gen:fieldvalue name=x>" becomes
                                ' "<GEN:FieldValue name=x>".
                                ItemHTML = "<" & newGenTagName & ItemHTML.Substring(Len("<" & newGenTagName))
                            Else
                                ItemHTML = "</" & newGenTagName & ItemHTML.Substring(Len("</" & newGenTagName))
                            End If
                        End If
                    End If

                    ' Non-table tags, including server blocks and comments, become HTMLItem
                    ' entries under the current parent.
                    item = New HTMLItem(Me, parentItem, "ISD" & NewID().ToString, GenTagName, StartTag, ItemHTML)
                    item.TagIsCommentedOut = tagIsCommentedOut
                End If
            End If

            If Not IsNothing(item) Then item.TagIsCommentedOut = tagIsCommentedOut

            ' handle open commented out tags - plain HTML, gen:tag, and server tags
            Select Case GenTagName
                ' The commented-out flag changes only after the item has been created. An opening
                ' GEN:COMMENT or GEN:C item is therefore not marked, but everything after it,
                ' including its closing tag, is marked until that closing tag clears the flag.
                Case "GEN:COMMENT", "GEN:C"
                    If StartTag Then
                        tagIsCommentedOut = True
                    Else
                        tagIsCommentedOut = False
                    End If
            End Select

            ' Parsing resumes after the tag's end character. In the unterminated-quote case, that
            ' is right after the remembered ">".
            _bufferPosition = SkipPastClosingBracket + 1

            Return True
        End Function

        Public Sub RenumberIDs()
        End Sub

        ''' <summary>
        ''' Finds items tagged MARKER in _lookupTable, calls FixUpCell on each and then deletes it.
        ''' It runs up to three passes, with count going 1, 2, 3 and stopping at 4, and it stops
        ''' early when a pass finds no markers.
        ''' </summary>
        Private Sub FixupAllMarkers()
            Dim lkup As Object
            Dim item As BaseItem
            Dim list As ArrayList
            lkup = Nothing
            item = Nothing

            Dim count As Integer
            count = 0
            ' The routine does nothing before a lookup table exists.
            If IsNothing(_lookupTable) Then Exit Sub

            ' iterate through the markers a few times
            count = 1
            ' Markers are gathered into a separate list first, so Delete runs only after the For
            ' Each over _lookupTable has finished.
            Do
                list = New ArrayList(100)
                If IsNothing(list) Then Exit Sub
                For Each lkup In _lookupTable
                    If Not IsNothing(lkup) Then
                        If Not IsNothing(lkup.Value) Then
                            item = CType(lkup.Value, BaseItem)
                            If Not IsNothing(item) Then
                                If item.TagName = "MARKER" Then
                                    list.Add(item)
                                End If
                            End If
                        End If
                    End If
                Next
                If IsNothing(list) OrElse list.Count = 0 Then
                    Exit Do
                End If

                For Each item In list
                    If Not IsNothing(item) Then
                        item.FixUpCell(item)        'fix it up         
                        item.Delete()
                    End If
                Next

                count = count + 1

            Loop Until count > 3
        End Sub

        ''' <summary>
        ''' Joins the selected items with ";". GEN items give their NAME attribute, or their
        ''' position when the name is empty. Other items give their position only when
        ''' includeAllItems is True. Example: a selected DIV at position 4 and a selected GEN button
        ''' named Save give "4;Save".
        ''' </summary>
        Private Function GetSelectedItems(Optional ByVal includeAllItems As Boolean = True) As String
            Dim item As BaseItem
            Dim list As ArrayList
            Dim itemNumber As Integer
            Dim selectedItems As String
            selectedItems = ""

            RenumberIDs()
            ' Positions are indexes into this freshly built list. SetSelectedItems reads them back
            ' against a list built the same way.
            list = LookupList()
            itemNumber = 0

            For Each item In list
                If item.Selected Then
                    If item.TagName.StartsWith("GEN:") Then
                        If selectedItems <> "" Then selectedItems = selectedItems & ";"
                        Dim htmlItem As HTMLItem = CType(item, HTMLItem)
                        Dim name As String = htmlItem("NAME")
                        If name <> "" Then
                            selectedItems = selectedItems & name
                        Else
                            selectedItems = selectedItems & CType(itemNumber, String)
                        End If
                    ElseIf includeAllItems Then
                        If selectedItems <> "" Then selectedItems = selectedItems & ";"
                        selectedItems = selectedItems & CType(itemNumber, String)
                    End If
                End If

                ' The counter advances for every item, selected or not, so each number equals the
                ' item's index in the list.
                itemNumber = itemNumber + 1
            Next

            Return selectedItems
        End Function

        ''' <summary>
        ''' Returns the names of collapsed panels, joined by ";", in the enumeration order of
        ''' _lookupTable. Collapsed panels without a NAME are left out, so SetCollapsedGroups cannot
        ''' restore them.
        ''' </summary>
        Private Function GetCollapsedGroups() As String
            Dim item As BaseItem
            Dim collection As Object
            Dim collapsedGroups As String
            collapsedGroups = ""

            RenumberIDs()

            For Each collection In _lookupTable
                item = CType(collection.Value, BaseItem)

                If item.IsAPanel AndAlso item.IsTagCollapsed Then
                    Dim htmlItem As HTMLItem = CType(collection.Value, HTMLItem)
                    ' The cast to HTMLItem relies on the panel items being HTMLItem instances.
                    Dim name As String = htmlItem("NAME")
                    If name <> "" Then
                        If collapsedGroups <> "" Then collapsedGroups = collapsedGroups & ";"
                        collapsedGroups = collapsedGroups & name
                    End If
                End If

            Next

            Return collapsedGroups
        End Function

        ''' <summary>
        ''' Collapses each named group that is not already collapsed. Groups that are not named are
        ''' never expanded. An empty string returns at once and changes nothing.
        ''' </summary>
        Private Sub SetCollapsedGroups(ByVal collapsedGroupsString As String, Optional ByVal addToUndoHistory As Boolean = True)
            If collapsedGroupsString = "" Then Exit Sub

            Dim items() As String
            items = collapsedGroupsString.Split(New Char() {";"})

            Dim itemName As String
            Dim item As BaseItem
            For Each itemName In items
                item = FindGENItemByName(itemName)
                ' Toggling only uncollapsed groups makes repeat calls harmless, because a second
                ' toggle would expand the group again.
                If Not IsNothing(item) AndAlso Not item.IsTagCollapsed Then
                    ToggleGroup(item, addToUndoHistory)
                End If
            Next itemName
        End Sub

        ''' <summary>
        ''' Replaces the current selection with the items in a string produced by GetSelectedItems.
        ''' Numeric tokens are LookupList positions, and any other token is a GEN item NAME.
        ''' </summary>
        Private Sub SetSelectedItems(ByRef selectedItems As String)
            RenumberIDs()

            Dim itemNumbers() As String
            itemNumbers = selectedItems.Split(New Char() {";"})

            Dim itemName As String
            Dim item As BaseItem
            Dim list As ArrayList
            Dim itemNumber As Int64
            Dim index As Integer

            ' Deselection happens before the empty check, so an empty string clears the selection.
            DeselectAll(False)

            If selectedItems = "" Then Exit Sub

            ' The first token that resolves to an item becomes MostRecentlySelectedItem. Tokens
            ' that do not resolve are skipped.
            MostRecentlySelectedItem = Nothing
            Dim firstItem As Boolean = True
            list = LookupList()
            index = 0
            For Each itemName In itemNumbers
                ' A leading digit marks a position. Example: for "3;Save", item 3 is selected and
                ' becomes the most recent item, and then the GEN item named Save is selected.
                If Char.IsDigit(itemName.Substring(0, 1)) Then
                    itemNumber = System.Int64.Parse(itemName)
                    ' Positions at or beyond the list length are ignored. This can happen when the
                    ' tree has shrunk since the string was saved.
                    If itemNumber < list.Count Then
                        item = CType(list(CType(itemNumber, Int32)), BaseItem)
                        item.Selected = True
                        If firstItem Then
                            firstItem = False
                            MostRecentlySelectedItem = item
                        End If
                    End If
                Else
                    Dim gentag As BaseItem = FindGENItemByName(itemName)
                    If Not IsNothing(gentag) Then
                        gentag.Selected = True
                        If firstItem Then
                            firstItem = False
                            MostRecentlySelectedItem = gentag
                        End If
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Creates a text item from _bufferPosition up to the next "&lt;", or up to the end of the
        ''' buffer. Text items never change the parent.
        ''' </summary>
        Private Function ParseText(ByRef parentItem As NestedHTMLItem, ByRef item As BaseItem, ByRef tagIsCommentedOut As Boolean) As Boolean
            Dim len As Integer
            Dim nextIndex As Integer

            'get next close tag <
            nextIndex = _fileBuffer.IndexOf("<", _bufferPosition)

            If nextIndex < 0 Then        'more text
                item = New TextItem(Me, parentItem, "ISD" & NewID().ToString, _fileBuffer.Substring(_bufferPosition))
                item.TagIsCommentedOut = tagIsCommentedOut
                ' Length makes ParseItem's end check stop the loop on the next call.
                _bufferPosition = _fileBuffer.Length
                Return True
            End If

            ' ParseItem calls this only when the current character is not "<", so nextIndex is
            ' then greater than _bufferPosition. Returning False here would end the
            ' ParseLayoutHTML loop.
            If nextIndex > _bufferPosition Then
                len = nextIndex - _bufferPosition
                item = New TextItem(Me, parentItem, "ISD" & NewID().ToString, _fileBuffer.Substring(_bufferPosition, len))
                item.TagIsCommentedOut = tagIsCommentedOut
                _bufferPosition = nextIndex
                Return True
            End If

            Return False
        End Function

        '	ParseItem: parse html and return next significant item
        Private Function ParseItem(ByRef parentItem As NestedHTMLItem, ByRef item As BaseItem, ByRef tagIsCommentedOut As Boolean) As Boolean
            ' Returns the next item through item, and returns False to end ParseLayoutHTML's loop.
            Try
                'we should never return these depending upon bufferPosition past end | end -1
                If _bufferPosition >= _fileBufferArray.Length Then
                    ' Reaching the end of the buffer is the normal way the loop stops.
                    Return False
                End If

                ' A "<" always goes to ParseTag, and any other character goes to ParseText.
                If _fileBufferArray.GetValue(_bufferPosition) = Chr(60) Then      ' "<"
                    ParseItem = ParseTag(parentItem, item, tagIsCommentedOut)
                Else
                    ParseItem = ParseText(parentItem, item, tagIsCommentedOut)
                End If
            Catch ex As Exception
                ' Any exception from parsing is reported and stops the loop, which leaves the tree
                ' as it was built up to that point.
                HandleException(ex)
                ParseItem = False
            End Try
        End Function

        ''' <summary>
        ''' Rebuilds the whole item tree from _fileBuffer. The ByRef parentItem and
        ''' tagIsCommentedOut carry the parser's state from one ParseItem call to the next.
        ''' </summary>
        Private Sub ParseLayoutHTML()
            ' Marker insertion stays off for the whole parse and is turned back on at the end.
            DoNotInsertMarkers = True
            Dim item As BaseItem
            Dim parentItem As NestedHTMLItem
            Dim tagIsCommentedOut As Boolean
            tagIsCommentedOut = False

            ' IDs restart, so the "ISD" IDs created during this parse begin again from the reset
            ' value.
            ResetID()
            _forcePageInfoRebuild = True
            ' The lookup table is replaced with an empty one, sized at one entry per 30 characters
            ' of buffer. Example: a 3000-character buffer gives a capacity of 100.
            _lookupTable = New Hashtable(CType(_fileBuffer.Length / 30, Integer))

            ' The root item has no parent and no HTML text, and it is where the walks in ParseTag
            ' stop.
            _HTML = New NestedHTMLItem(Me, Nothing, "ISD" & NewID(), "TOP_LEVEL", True, "")

            item = Nothing
            parentItem = _HTML
            _bufferPosition = 0

            ' Only items reporting IsNested become the new parent. End tags move the parent
            ' through ParseTag's ByRef argument instead.
            While ParseItem(parentItem, item, tagIsCommentedOut)
                If Not IsNothing(item) Then
                    If item.IsNested Then parentItem = CType(item, NestedHTMLItem)
                End If

                ' An end-tag walk can run past the root and leave Nothing, so the parent falls
                ' back to the root.
                If IsNothing(parentItem) Then parentItem = _HTML
            End While

            ForceSlowRender()

            RenumberIDs()

            DoNotInsertMarkers = False
            Return
        End Sub

        ''' <summary>
        ''' Rebuilds _lookupTable from the current tree, starting at the root.
        ''' </summary>
        Private Sub UpdateLookupTable()
            _lookupTable = New Hashtable(CType(_fileBuffer.Length / 30, Integer))
            _HTML.AddItemToLookupTable(_lookupTable)
        End Sub

        ''' <summary>
        ''' Flattens the tree into a new list on every call. Its order defines the positions used in
        ''' the selection strings.
        ''' </summary>
        Private Function LookupList() As ArrayList
            Dim list As New ArrayList(CType(_fileBuffer.Length / 30, Integer))
            _HTML.AddItemToLookupList(list)
            Return list
        End Function

        ''' <summary>
        ''' Linear search that returns the first item with a matching ID, or Nothing when no item
        ''' matches.
        ''' </summary>
        Private Function FindItemInLookupList(ByVal list As ArrayList, ByVal ID As String) As BaseItem
            Dim item As BaseItem
            For Each lkup As Object In list
                item = CType(lkup, BaseItem)
                If item.ID = ID Then Return item
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Same search as FindItemInLookupList, but it returns the zero-based index, or -1 when no
        ''' item matches.
        ''' </summary>
        Private Function FindItemIndexInLookupList(ByVal list As ArrayList, ByVal ID As String) As Integer
            Dim item As BaseItem
            Dim index As Integer = 0
            For Each lkup As Object In list
                item = CType(lkup, BaseItem)
                If item.ID = ID Then Return index
                index = index + 1
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Serializes the tree back to layout markup through AppendLayoutHTML, passing two empty
        ''' strings.
        ''' </summary>
        Friend Function LayoutHTML() As String
            Dim builder As System.Text.StringBuilder
            Try
                builder = New System.Text.StringBuilder(DefaultLayoutBuilderSize)
                Me.AppendLayoutHTML(builder, "", "")
                Return builder.ToString()
            Catch ex As Exception
                HandleException(ex)
                ' On failure, callers get the string "False", which is CStr of the Boolean, rather
                ' than an exception.
                Return CStr(False)
            End Try
        End Function

        ''' <summary>
        ''' Must run before each AppendPreviewHTML call. PreviewHTML does this for you.
        ''' </summary>
        Private Sub ResetSkipAppendHtmlFlags()
            _skipAppendingHTML = False
        End Sub

        ''' <summary>
        ''' Renders preview markup into a builder sized at eight times the buffer length. It returns
        ''' Nothing when rendering fails.
        ''' </summary>
        Private Function PreviewHTML() As System.Text.StringBuilder
            Try
                ' The menu highlight is copied to PagePropertiesPageUtils before rendering, so the
                ' preview code can read it there.
                PagePropertiesPageUtils._highlightMenu = _highlightMenu
                Dim builder As New System.Text.StringBuilder(_fileBuffer.Length * 8)
                ResetSkipAppendHtmlFlags()
                AppendPreviewHTML(builder)
                Return builder
            Catch ex As Exception
                HandleException(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Shows the source of the most recently selected item in the snippet editor, or clears it
        ''' when nothing is selected.
        ''' </summary>
        Public Sub UpdateHTMLSnippetEditor()
            Try
                ' The Finally block makes EndEdit(True) run after the early Return and after
                ' errors too. Exceptions here are swallowed.
                BeginEdit()
                If IsNothing(_mostRecentlySelectedItem) Then
                    UpdateSourceText(Nothing)
                    Return
                End If
                UpdateSourceText(_mostRecentlySelectedItem.ID)
            Catch ex As Exception
            Finally
                EndEdit(True)
            End Try
        End Sub

#End Region

    End Class

End Namespace
