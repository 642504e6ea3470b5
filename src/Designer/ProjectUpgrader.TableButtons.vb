' Rewrites generated page markup held in a string so that table controls get a standard set of row
' buttons and button-bar buttons, and updates the component definitions that go with them.
' ProcessTableButtons pulls the row view and row edit cells out of a table's item template. It
' puts them back ahead of any newly created row copy and row delete cells, then widens header and
' totals colspans by the number of copy and delete entries. ExtractButtonMarkup and BuildButtonBar
' cut out and rebuild the buttons of a button bar. All locating goes through FindMatchIndex and
' FindMatchLength, which are case-insensitive regex searches giving -1 and 0 when nothing matches.
' InsertButtonMarkup is the shared writer that advances its insert position by reference, and
' AreTableButtonsEnabled decides from options, edition features and the component definition
' whether a missing button may be created.
Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes
Imports GalvaVik.Designer.ButtonActionCatalog

Namespace Designer
Partial Friend Class ProjectUpgrader

    ''' <summary>
    ''' Returns True when it reinserted or created a row cell or changed a colspan. Returns False
    ''' when the item template or its first row is missing, or when any step throws, because the
    ''' empty Catch lets the function end with its default value. html and rowButtons are changed in
    ''' place, and rowButtons ends up holding the cut cells plus the names of any new copy and
    ''' delete buttons.
    ''' </summary>
    Private Function ProcessTableButtons(ByRef html As String, _
                       ByRef tableControlName As String, _
                       ByRef pageType As String, _
                       ByRef rowButtons As System.Collections.ArrayList, _
                       ByRef cd As ComponentDefinitions.ComponentDefinition) As Boolean

        Try
            ' If the tr or th elements have styles defined they appear between the table header tag GEN:ItemTemplate
            ' and tr element.  I am now assuming that the there is not more than one attribute after the the 
            ' tr GEN:ITEMTEMPLATE.
            Dim itemTemplateStart As Integer = FindMatchIndex(html, "\s*<\s*GEN:ITEMTEMPLATE\s*", 0, False)
            Dim found As Boolean = False
            Dim inside As Boolean = False
            ' Spaces for readablity of generated html
            Dim tds As String = "<td class=""tic"" scope=""row""><GEN:ImageButton NAME="""
            ' Fixed order in which the row cells are placed: view, edit, copy, delete, whatever
            ' order the template had.
            Dim buttonNameList As New System.Collections.ArrayList

            buttonNameList.Add(ButtonActionTypes.RowViewButton.ToString())
            buttonNameList.Add(ButtonActionTypes.RowEditButton.ToString())
            buttonNameList.Add(ButtonActionTypes.RowCopyButton.ToString())
            buttonNameList.Add(ButtonActionTypes.RowDeleteButton.ToString())

            If itemTemplateStart > -1 Then
                Dim itemTemplateEnd As Integer = FindMatchIndex(html, "\s*<\s*/\s*GEN:ITEMTEMPLATE\s*", itemTemplateStart, False)
                ' The first tr opening after the template start marks the row whose cells are
                ' scanned and where the cells are put back.
                Dim rowStart As Integer = FindMatchIndex(html, "\s*<\s*tr\s*\S*>", itemTemplateStart, False)

                If rowStart > -1 Then
                    Dim buttonIndex As Integer

                    buttonIndex = FindMatchIndex(html, "\s*<\s*GEN:IMAGEBUTTON\s*", rowStart)

                    ' only until the end of the row template GEN:ITEMTEMPLATE is found
                    While (buttonIndex > -1) And (buttonIndex < itemTemplateEnd)
                        ' Searching right to left from the button finds the nearest td opening
                        ' before it, so the whole enclosing cell can be cut.
                        Dim cellStart As Integer = FindMatchIndex(html, "\s*<\s*td\s*", buttonIndex, True)
                        Dim cellEnd As Integer = FindMatchIndex(html, "\s*</\s*td\s*>", buttonIndex)
                        Dim cellEndLength As Integer = FindMatchLength(html, "\s*</\s*td\s*>", buttonIndex)
                        Dim nameStart As Integer = FindMatchIndex(html, "\s*NAME\s*=\s*""", buttonIndex)
                        Dim nameLength As Integer = FindMatchLength(html, "\s*Name\s*=\s*""", buttonIndex)
                        Dim nameEnd As Integer = FindMatchIndex(html, """", nameStart + nameLength)
                        Dim buttonName As String = html.Substring(nameStart + nameLength, nameEnd - (nameStart + nameLength))
                        Dim actionType As String = DesignerUtilities.GetButtonActionType(buttonName)
                        ' Example: a control named OrdersTableControl gives tablePrefix Orders. A
                        ' name without tableControl makes IndexOf return -1, Substring throws, and
                        ' the Catch makes the whole call return False.
                        Dim tablePrefix As String = tableControlName.Substring(0, tableControlName.IndexOf("tableControl", 0, StringComparison.InvariantCultureIgnoreCase))
                        Dim rowPrefix As String = ""

                        ' A button named OrdersRecordRowEditButton gives rowPrefix Orders and is
                        ' taken, while ItemsRecordRowEditButton gives Items and is skipped. A name
                        ' without RecordRow keeps an empty rowPrefix, which matches only an empty
                        ' tablePrefix.
                        If buttonName.IndexOf("RecordRow", 0, StringComparison.InvariantCultureIgnoreCase) > -1 Then
                            rowPrefix = buttonName.Substring(0, buttonName.IndexOf("RecordRow", 0, StringComparison.InvariantCultureIgnoreCase))
                        End If

                        ' Only row edit and row view buttons whose prefix matches this table are
                        ' cut out; every other button is stepped over and left where it is.
                        If actionType.Equals("false") = False And _
                           (actionType.Equals(ButtonActionTypes.RowEditButton.ToString()) Or actionType.Equals(ButtonActionTypes.RowViewButton.ToString())) _
                           AndAlso tablePrefix = rowPrefix Then

                            Dim cellLength As Integer = cellEnd + cellEndLength - cellStart
                            rowButtons.Add(html.Substring(cellStart, cellLength))
                            html = html.Remove(cellStart, cellLength)
                            ' Cutting the cell shifts all later text left, so the template end
                            ' moves back by the same length to stay on the same closing tag. The
                            ' next search restarts at cellStart, where the following text now
                            ' begins.
                            itemTemplateEnd -= cellLength

                            inside = True
                            buttonIndex = FindMatchIndex(html, "\s*<\s*GEN:IMAGEBUTTON\s*", cellStart)
                        Else
                            ' Moving one character past the current match goes on to the next
                            ' button without touching the markup.
                            buttonIndex = FindMatchIndex(html, "\s*<\s*GEN:IMAGEBUTTON\s*", buttonIndex + 1)
                        End If

                    End While

                    ' FindMatchLength searches from itemTemplateStart with the same pattern, so it
                    ' measures the same tr match that gave rowStart; their sum is the position
                    ' just after the row's opening tag, where the cells go in as the row's first
                    ' cells.
                    inside = InsertButtonMarkup(html, tableControlName, pageType, tds, rowStart + FindMatchLength(html, "\s*<\s*tr\s*\S*>", itemTemplateStart), rowButtons, buttonNameList, cd, True)

                    ' Only copy and delete entries count: the view and edit cells were cut and put
                    ' back, so they add no column. Each copy or delete entry, new here or passed
                    ' in, adds one, and an entry holding both texts still counts once.
                    Dim countRowDeleteCopy As Integer = 0
                    For Each ele As String In rowButtons
                        If ele.Contains(ButtonActionTypes.RowCopyButton.ToString()) Then
                            countRowDeleteCopy = countRowDeleteCopy + 1
                        ElseIf ele.Contains(ButtonActionTypes.RowDeleteButton.ToString()) Then
                            countRowDeleteCopy = countRowDeleteCopy + 1
                        End If
                    Next

                    ' The match ends just after colspan=", so IncrementColspanValue reads the
                    ' digits right there. Example: colspan="3" with two new cells becomes
                    ' colspan="5".
                    Dim colspanIndex As Integer = FindMatchIndex(html, "<th \s*class\s*=\s*""thc""\s*\S*\s*colspan=""", 0)
                    Dim colspanLength As Integer = FindMatchLength(html, "<th \s*class\s*=\s*""thc""\s*\S*\s*colspan=""", 0)

                    If colspanIndex <= -1 Then
                        ' Try header_cell: 6.0
                        colspanIndex = FindMatchIndex(html, "<th \s*class\s*=\s*""header_cell""\s*\S*\s*colspan=""", 0)
                        colspanLength = FindMatchLength(html, "<th \s*class\s*=\s*""header_cell""\s*\S*\s*colspan=""", 0)
                    End If

                    If (colspanIndex > -1) Then
                        IncrementColspanValue(html, colspanIndex, colspanLength, countRowDeleteCopy)
                        inside = True
                    End If

                    ' Totals cells are found through the FieldStatistic components inside this
                    ' table: each one's Name is located in the markup, and the nearest totals td
                    ' before it, searched backwards, is the cell to widen.
                    Dim listOfAttributes As New ArrayList(2)
                    listOfAttributes.Add(New NameValuePair("Type", "FieldStatistic"))
                    listOfAttributes.Add(New NameValuePair("InsideControl", tableControlName))

                    Dim compositors As IList = cd.SelectCompositors(listOfAttributes)
                    Dim appliedColspan As New ArrayList
                    For Each component As ComponentDefinitions.ComponentAttributeGroup In compositors
                        ' The name is used as a regex pattern and its first occurrence anywhere in
                        ' html is taken. A name not found gives -1, and the backwards search from
                        ' -1 throws inside FindMatchIndex, which returns -1, so that component is
                        ' skipped.
                        Dim nameIndex As Integer = FindMatchIndex(html, component.GetAttribute("Name"), 0)
                        colspanIndex = FindMatchIndex(html, "<td \s*class\s*=\s*""tpttc""\s*\S*\s*colspan=""", nameIndex, True)
                        colspanLength = FindMatchLength(html, "<td \s*class\s*=\s*""tpttc""\s*\S*\s*colspan=""", nameIndex, True)

                        If colspanIndex <= -1 Then
                            ' Try totals_cell: 6.0
                            colspanIndex = FindMatchIndex(html, "<td \s*class\s*=\s*""totals_cell""\s*\S*\s*colspan=""", nameIndex, True)
                            colspanLength = FindMatchLength(html, "<td \s*class\s*=\s*""totals_cell""\s*\S*\s*colspan=""", nameIndex, True)
                        End If

                        ' Several statistics can sit in the same totals cell; recording the cell's
                        ' start index stops it from being widened twice.
                        If (colspanIndex > -1) AndAlso Not appliedColspan.Contains(colspanIndex) Then
                            IncrementColspanValue(html, colspanIndex, colspanLength, countRowDeleteCopy)
                            appliedColspan.Add(colspanIndex)
                            inside = True
                        End If
                    Next
                End If
            End If

            Return inside
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' index and length come from a match that ends at the opening quote of a colspan value. The
    ''' digits up to the next quote are parsed, removed and replaced by their sum with increment, so
    ''' colspan="4" with increment 2 becomes colspan="6". The text is converted to Integer
    ''' implicitly, so a value that is not a number throws, and nothing here catches it. A negative
    ''' index leaves html unchanged.
    ''' </summary>
    Private Function IncrementColspanValue(ByRef html As String, ByVal index As Integer, ByVal length As Integer, ByVal increment As Integer)
        If index > -1 Then
            Dim quoteIndex As Integer = FindMatchIndex(html, """", index + length, False)
            Dim colspan As Integer = html.Substring(index + length, quoteIndex - (index + length))
            html = html.Remove(index + length, quoteIndex - (index + length))
            html = html.Insert(index + length, (colspan + increment).ToString())
        End If
    End Function

    ''' <summary>
    ''' Cuts every GEN:BUTTON that starts before endIndex out of html, from startIndex on. Buttons
    ''' with a table-level action (add, delete, edit, export, new, save) are recorded only by name
    ''' in tableButtons, and every other button's removed markup is kept whole in otherButtons.
    ''' Returns where the last table-level button was removed, or the first button's position if
    ''' none was table-level. Returns -1 when no button lies in range or a step throws; html and the
    ''' lists then keep the changes made so far.
    ''' </summary>
    Private Function ExtractButtonMarkup(ByRef html As String, _
                       ByVal startIndex As Integer, _
                       ByVal endIndex As Integer, _
                       ByRef tableButtons As System.Collections.ArrayList, _
                       ByRef otherButtons As System.Collections.ArrayList) As Integer
        Try
            Dim selfCloseIndex As Integer = -1
            Dim buttonIndex As Integer = FindMatchIndex(html, "<\s*GEN:BUTTON\s*", startIndex, False)
            Dim insertIndex As Integer = -1

            ' insertIndex starts at the first button, so it is a usable restart point for the
            ' search at the end of the loop even before anything is removed.
            If (buttonIndex > -1) And (buttonIndex < endIndex) Then
                insertIndex = buttonIndex
            End If

            While (buttonIndex > -1) And (buttonIndex < endIndex)
                ' lengthBefore lets the pass measure how much text it removed.
                Dim lengthBefore As Integer = html.Length
                ' The enclosing td is used only when it opens after startIndex and before the
                ' button, so a cell that opened outside the range is never cut.
                Dim cellStart As Integer = FindMatchIndex(html, "\s*<\s*td\s*", buttonIndex, True)
                Dim cellEnd As Integer = FindMatchIndex(html, "</\s*td\s*>\s*", buttonIndex)
                Dim cellEndLength As Integer = FindMatchLength(html, "</\s*td\s*>\s*", buttonIndex)
                Dim nameStart As Integer = FindMatchIndex(html, "\s*NAME\s*=\s*""", buttonIndex)
                Dim nameLength As Integer = FindMatchLength(html, "\s*NAME\s*=\s*""", buttonIndex)
                Dim nameEnd As Integer = FindMatchIndex(html, """", nameStart + nameLength)
                Dim buttonName As String = html.Substring(nameStart + nameLength, nameEnd - (nameStart + nameLength))
                Dim closeTagIndex As Integer = FindMatchIndex(html, "</\s*GEN:BUTTON\s*", buttonIndex)
                Dim nextButtonIndex As Integer = FindMatchIndex(html, "<\s*GEN:BUTTON\s*", buttonIndex + 1)
                ' A closing tag that comes after the next button's opening belongs to that button,
                ' so this one is treated as having none.
                If (nextButtonIndex > -1) And (closeTagIndex > nextButtonIndex) Then closeTagIndex = -1

                ' No closing tag before the next button is taken to mean a self-closing element,
                ' which is cut through "/>".
                If closeTagIndex < 0 Then
                    selfCloseIndex = FindMatchIndex(html, "/>", buttonIndex)
                End If

                Dim actionType As String = DesignerUtilities.GetButtonActionType(buttonName)

                If actionType.Equals("false") = False And _
                (actionType.Equals(ButtonActionTypes.AddButton.ToString()) Or _
                 actionType.Equals(ButtonActionTypes.DeleteButton.ToString()) Or _
                 actionType.Equals(ButtonActionTypes.EditButton.ToString()) Or _
                 actionType.Equals(ButtonActionTypes.ExportButton.ToString()) Or _
                 actionType.Equals(ButtonActionTypes.NewButton.ToString()) Or _
                 actionType.Equals(ButtonActionTypes.SaveButton.ToString())) Then

                    tableButtons.Add(buttonName)
                    ' The whole enclosing cell is removed only when its td opens inside the range
                    ' before the button and closes before endIndex. Otherwise just the button
                    ' element goes, through its closing tag or its "/>", and either way
                    ' insertIndex moves to where the removed text began.
                    If (cellStart > startIndex) And (cellStart < buttonIndex) And (cellEnd < endIndex) Then

                        html = html.Remove(cellStart, cellEnd + cellEndLength - cellStart)
                        insertIndex = cellStart
                    Else
                        If closeTagIndex > 0 Then
                            html = html.Remove(buttonIndex, closeTagIndex + FindMatchLength(html, "</\s*GEN:BUTTON\s*", buttonIndex) - buttonIndex)
                        Else
                            html = html.Remove(buttonIndex, selfCloseIndex + FindMatchLength(html, "/>", buttonIndex) - buttonIndex)
                        End If

                        insertIndex = buttonIndex
                    End If
                Else
                    ' The same cut rules apply here, but the removed text is stored unchanged,
                    ' which is the form in which BuildButtonBar writes otherButtons after the
                    ' right edge.
                    Dim markup As String

                    If (cellStart > startIndex) And (cellStart < buttonIndex) And (cellEnd < endIndex) Then
                        markup = html.Substring(cellStart, cellEnd + cellEndLength - cellStart)
                        html = html.Remove(cellStart, cellEnd + cellEndLength - cellStart)
                    Else
                        If closeTagIndex > 0 Then
                            markup = html.Substring(buttonIndex, closeTagIndex + FindMatchLength(html, "</\s*GEN:BUTTON\s*", buttonIndex) - buttonIndex)
                            html = html.Remove(buttonIndex, closeTagIndex + FindMatchLength(html, "</\s*GEN:BUTTON\s*", buttonIndex) - buttonIndex)
                        Else
                            markup = html.Substring(buttonIndex, selfCloseIndex + FindMatchLength(html, "/>", buttonIndex) - buttonIndex)
                            html = html.Remove(buttonIndex, selfCloseIndex + FindMatchLength(html, "/>", buttonIndex) - buttonIndex)
                        End If
                    End If

                    otherButtons.Add(markup)
                End If

                ' Moving endIndex back by the removed length keeps the bound on the same text. The
                ' next search starts at insertIndex rather than past the old button, because the
                ' removal has shifted everything after it.
                endIndex -= lengthBefore - html.Length
                buttonIndex = FindMatchIndex(html, "<\s*GEN:BUTTON\s*", insertIndex)
            End While

            Return insertIndex

        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' With rightToLeft the regex runs backwards from startAt, so the result is the closest match
    ''' ending at or before startAt; otherwise it is the first match at or after startAt. pattern is
    ''' a regular expression, and a startAt outside the text throws, giving -1.
    ''' </summary>
    Private Function FindMatchIndex(ByRef text As String, _
                       ByVal pattern As String, _
                       ByVal startAt As Integer, _
                       Optional ByVal rightToLeft As Boolean = False) As Integer
        ' IgnoreCase is always on, so "NAME" and "Name" patterns behave alike. No match returns
        ' -1. Any exception is swallowed and the function then returns -1.
        Try
            Dim result As Integer = -1

            If rightToLeft Then
                Dim reverseRegex As New System.Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.RightToLeft)

                If reverseRegex.IsMatch(text, startAt) Then
                    result = (reverseRegex.Match(text, startAt)).Index
                End If
            Else
                Dim regex As New System.Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                If regex.IsMatch(text, startAt) Then
                    result = (regex.Match(text, startAt)).Index
                End If
            End If

            Return result

        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Runs the same search as FindMatchIndex and returns the match length instead, or 0 when
    ''' nothing matches; on an exception the empty Catch leaves the default 0. Callers add this
    ''' length to the matching index to reach the position just after the match, so both calls need
    ''' the same pattern, start and direction.
    ''' </summary>
    Private Function FindMatchLength(ByRef text As String, _
                ByVal pattern As String, _
                ByVal startAt As Integer, _
                Optional ByVal rightToLeft As Boolean = False) As Integer
        Try
            Dim result As Integer = 0

            If rightToLeft Then
                Dim reverseRegex As New System.Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.RightToLeft)

                If reverseRegex.IsMatch(text, startAt) Then
                    result = (reverseRegex.Match(text, startAt)).Length
                End If
            Else
                Dim regex As New System.Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                If regex.IsMatch(text, startAt) Then
                    result = (regex.Match(text, startAt)).Length
                End If
            End If

            Return result

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Walks buttonNames in order. For each name it either puts back the first existingButtons
    ''' entry whose text contains that name, or, when none does and AreTableButtonsEnabled approves,
    ''' creates a new uniquely named button cell. insertAt is advanced past everything written, so
    ''' entries follow buttonNames order and the caller can keep inserting at the same variable.
    ''' Returns True when anything was written, and False when nothing was or a step threw.
    ''' </summary>
    Private Function InsertButtonMarkup(ByRef html As String, _
                       ByVal controlName As String, _
                       ByVal pageType As String, _
                       ByVal cellPrefix As String, _
                       ByRef insertAt As Integer, _
                       ByRef existingButtons As System.Collections.ArrayList, _
                       ByRef buttonNames As System.Collections.ArrayList, _
                       ByRef cd As ComponentDefinitions.ComponentDefinition, _
                       ByVal insertRaw As Boolean) As Boolean
        Try
            Dim found As Boolean = False

            Dim inserted As Boolean = False

            Dim cellSuffix As String = """/></td>"
            Dim recordPrefix As String

            ' Example: OrdersTableControl and OrdersTable both give the prefix Orders; a name
            ' containing neither keeps the whole name as prefix.
            Dim index As Integer = controlName.IndexOf("TableControl", 0, StringComparison.InvariantCultureIgnoreCase)

            If index > -1 Then
                recordPrefix = controlName.Substring(0, index)
            Else
                index = controlName.IndexOf("Table", 0, StringComparison.InvariantCultureIgnoreCase)
                If index > -1 Then
                    recordPrefix = controlName.Substring(0, index)
                Else
                    recordPrefix = controlName
                End If
            End If

            For Each buttonName As String In buttonNames

                If Not (existingButtons Is Nothing) Then
                    For Each existing As String In existingButtons
                        ' Matching is by substring, and a used entry stays in the list, so one
                        ' entry can satisfy several names. insertRaw decides whether the entry is
                        ' a full cell written as is or a bare name wrapped in cellPrefix and the
                        ' closing suffix.
                        If existing.Contains(buttonName) Then
                            If insertRaw Then
                                html = html.Insert(insertAt, vbCrLf & existing)
                                insertAt += vbCrLf.Length + existing.Length
                            Else
                                html = html.Insert(insertAt, vbCrLf & cellPrefix & existing & cellSuffix)
                                insertAt += vbCrLf.Length + cellPrefix.Length + existing.Length + cellSuffix.Length
                            End If

                            inserted = True
                            found = True
                            Exit For
                        End If
                    Next
                End If

                Dim newName As String = ""

                If found = False Then
                    If AreTableButtonsEnabled(buttonName, controlName, pageType, cd) = True Then
                        ' Row copy and row delete names get Record between the prefix and the
                        ' button text, so prefix Orders gives OrdersRecord followed by the button
                        ' text. Other buttons are the prefix plus the button text, and
                        ' GetUniqueCompositorName is asked for a unique form starting from 1.
                        If (buttonName = ButtonActionTypes.RowCopyButton.ToString() _
                            Or buttonName = ButtonActionTypes.RowDeleteButton.ToString()) Then

                            newName = GetUniqueCompositorName(recordPrefix & "Record" & buttonName, 1, cd)
                            html = html.Insert(insertAt, (vbCrLf & cellPrefix & newName & cellSuffix))
                            insertAt += vbCrLf.Length + cellPrefix.Length + newName.Length + cellSuffix.Length
                            ' New names go into existingButtons so the caller can see them;
                            ' ProcessTableButtons counts these to widen its colspans.
                            existingButtons.Add(newName)
                        Else
                            newName = GetUniqueCompositorName(recordPrefix & buttonName, 1, cd)
                            html = html.Insert(insertAt, (vbCrLf & cellPrefix & newName & cellSuffix))
                            insertAt += vbCrLf.Length + cellPrefix.Length + newName.Length + cellSuffix.Length
                            existingButtons.Add(newName)
                        End If

                        inserted = True
                    End If
                End If

                ' found is reset so the next name starts unmatched.
                found = False

            Next

            InsertButtonMarkup = inserted
        Catch es As Exception
        End Try
    End Function

    ''' <summary>
    ''' Writes a whole button bar at insertAt in this order: left edge and divider image cells, the
    ''' standard buttons listed below through InsertButtonMarkup, the right divider and edge, then
    ''' each otherButtons markup raw. existingButtons entries are bare names wrapped here in prbbc
    ''' cells, the same form ExtractButtonMarkup collects into tableButtons. Returns True once all
    ''' insertions finish, even if no button was written, and False if any step throws.
    ''' </summary>
    Private Function BuildButtonBar(ByRef html As String, _
                        ByVal insertAt As Integer, _
                        ByVal endIndex As Integer, _
                        ByVal controlName As String, _
                       ByVal pageType As String, _
                       ByRef existingButtons As System.Collections.ArrayList, _
                        ByRef otherButtons As System.Collections.ArrayList, _
                       ByRef cd As ComponentDefinitions.ComponentDefinition) As Boolean
        Try
            Dim leftEdge As String
            Dim tableEnd As Integer
            Dim result
            Dim cellPrefix As String
            Dim buttonNames As System.Collections.ArrayList

            buttonNames = New System.Collections.ArrayList
            buttonNames.Add(ButtonActionTypes.NewButton.ToString())
            buttonNames.Add(ButtonActionTypes.AddButton.ToString())
            buttonNames.Add(ButtonActionTypes.EditButton.ToString())
            buttonNames.Add(ButtonActionTypes.CopyButton.ToString())
            buttonNames.Add(ButtonActionTypes.DeleteButton.ToString())
            buttonNames.Add(ButtonActionTypes.SaveButton.ToString())
            buttonNames.Add(ButtonActionTypes.PDFButton.ToString())
            buttonNames.Add(ButtonActionTypes.ExportExcelButton.ToString())
            buttonNames.Add(ButtonActionTypes.ExportButton.ToString())
            buttonNames.Add(ButtonActionTypes.RefreshButton.ToString())
            buttonNames.Add(ButtonActionTypes.ResetButton.ToString())

            result = False
            cellPrefix = "<td class=""prbbc""><GEN:ImageButton NAME="""
            tableEnd = -1
            tableEnd = FindMatchIndex(html, "\s*</\s*GEN:TABLE\s*", endIndex)

            leftEdge = "<td class=""prbbc""><img src=""../Images/ButtonBarEdgeL.gif""></td>" & _
                "<td class=""prbbc""><img src=""../Images/ButtonBarDividerL.gif""></td>"

            html = html.Insert(insertAt, vbCrLf & leftEdge)
            insertAt += vbCrLf.Length + leftEdge.Length

            ' insertAt is passed by reference, so after this call it already points past the last
            ' button cell and the right edge follows directly.
            result = InsertButtonMarkup(html, controlName, pageType, cellPrefix, insertAt, existingButtons, buttonNames, cd, False)

            Dim rightEdge As String

            rightEdge = "<td class=""prbbc""><img src=""../Images/ButtonBarDividerR.gif""></td>" & _
                  "<td class=""prbbc""><img src=""../Images/ButtonBarEdgeR.gif""></td>"

            html = html.Insert(insertAt, vbCrLf & rightEdge)
            insertAt += vbCrLf.Length + rightEdge.Length

            For Each markup As String In otherButtons

                html = html.Insert(insertAt, vbCrLf & markup)
                insertAt += vbCrLf.Length + markup.Length

            Next

            result = True

            Return result
        Catch ex As Exception
            Dim message As String
            message = ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Approves only the two page types tested, and only names containing the copy, row copy,
    ''' refresh, reset, PDF, export-to-Excel or row delete texts; any other name or page type gives
    ''' False. Each case needs its option set under that page type's TableButtons path, and all but
    ''' row delete also need an edition feature. Copy additionally needs IsCopyAllowed and row
    ''' delete IsDeleteAllowed. Option values go through CBool, so a value that cannot convert
    ''' throws to the caller.
    ''' </summary>
    Private Function AreTableButtonsEnabled(ByVal buttonName As String, ByVal controlName As String, ByVal pageType As String, ByRef cd As ComponentDefinitions.ComponentDefinition) As Boolean
        Dim copyButton As Boolean = CBool(AppInfoSettings.Current.GetOptionValue("CopyButton", "NewPageOptions/DataDisplay/ShowTable/Parent/TableButtons"))
        Dim rowCopyButton As Boolean = CBool(AppInfoSettings.Current.GetOptionValue("RowCopyButton", "NewPageOptions/DataDisplay/ShowTable/Parent/TableButtons"))
        Dim refreshButton As Boolean = CBool(AppInfoSettings.Current.GetOptionValue("RefreshButton", "NewPageOptions/DataDisplay/ShowTable/Parent/TableButtons"))
        Dim resetButton As Boolean = CBool(AppInfoSettings.Current.GetOptionValue("ResetButton", "NewPageOptions/DataDisplay/ShowTable/Parent/TableButtons"))
        Dim pdfButton As Boolean = CBool(AppInfoSettings.Current.GetOptionValue("PDFButton", "NewPageOptions/DataDisplay/ShowTable/Parent/TableButtons"))
        Dim exportExcelButton As Boolean = CBool(AppInfoSettings.Current.GetOptionValue("ExportExcelButton", "NewPageOptions/DataDisplay/ShowTable/Parent/TableButtons"))
        Dim deleteButton As Boolean = CBool(AppInfoSettings.Current.GetOptionValue("DeleteButton", "NewPageOptions/DataDisplay/ShowTable/Parent/TableButtons"))

        ' VB evaluates And before Or, so each name test pairs with its own option. Contains is
        ' used, so any name including the CopyButton text passes on the copy option alone, and PDF
        ' also needs one of the two framework checks.
        If pageType = "Show Multiple Records" And _
           (EditionManager.IsFeatureAvailable(EditionManager.Features.QuickButtons) And _
            ((buttonName.Contains(ButtonActionTypes.CopyButton.ToString()) And copyButton Or _
              buttonName.Contains(ButtonActionTypes.RowCopyButton.ToString()) And rowCopyButton) AndAlso IsCopyAllowed(controlName, cd)) Or _
            EditionManager.IsFeatureAvailable(EditionManager.Features.RefreshButton) And _
            (buttonName.Contains(ButtonActionTypes.RefreshButton.ToString()) And refreshButton Or _
             buttonName.Contains(ButtonActionTypes.ResetButton.ToString()) And resetButton) Or _
            EditionManager.IsFeatureAvailable(EditionManager.Features.Reporting) And _
            (buttonName.Contains(ButtonActionTypes.PDFButton.ToString()) And pdfButton And _
             (DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo()) Or _
             buttonName.Contains(ButtonActionTypes.ExportExcelButton.ToString()) And exportExcelButton) Or _
            buttonName.Contains(ButtonActionTypes.RowDeleteButton.ToString()) And deleteButton And IsDeleteAllowed(controlName, cd)) Then
            Return True
        End If

        ' For the edit page type, the refresh, reset and delete options are read again from the
        ' edit table path; copy, PDF and Excel are not offered there.
        refreshButton = CBool(AppInfoSettings.Current.GetOptionValue("RefreshButton", "NewPageOptions/DataEntry/EditTable/Parent/TableButtons"))
        resetButton = CBool(AppInfoSettings.Current.GetOptionValue("ResetButton", "NewPageOptions/DataEntry/EditTable/Parent/TableButtons"))
        deleteButton = CBool(AppInfoSettings.Current.GetOptionValue("DeleteButton", "NewPageOptions/DataEntry/EditTable/Parent/TableButtons"))

        If pageType = "Edit Multiple Records" And _
           (EditionManager.IsFeatureAvailable(EditionManager.Features.RefreshButton) And _
            (buttonName.Contains(ButtonActionTypes.RefreshButton.ToString()) And refreshButton Or _
             buttonName.Contains(ButtonActionTypes.ResetButton.ToString()) And resetButton) Or _
            buttonName.Contains(ButtonActionTypes.RowDeleteButton.ToString()) And deleteButton And IsDeleteAllowed(controlName, cd)) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns what AddMissingAttributes reports for components of type Record when
    ''' InternalUse:DataSourceArg is given as the required attribute with True as the last argument;
    ''' an exception leaves the default False.
    ''' </summary>
    Private Function HasRecordDataSource(ByRef cd As ComponentDefinitions.ComponentDefinition) As Boolean

        Try
            Dim typeAttributes As New ArrayList(1)
            typeAttributes.Add(New NameValuePair("Type", "Record"))
            Dim requiredAttributes As New ArrayList(7)
            requiredAttributes.Add(New NameValuePair("InternalUse:DataSourceArg", ""))
            If AddMissingAttributes(cd, typeAttributes, requiredAttributes, True) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' For each name, creates an ImageButton compositor when none exists and AreTableButtonsEnabled
    ''' approves it. For every compositor that then exists, it applies button actions when the table
    ''' control has a Table attribute. Compositors that were already present are also set to type
    ''' ImageButton with their Layout attribute removed. Returns True if at least one named
    ''' compositor exists; an exception stops the loop and returns False, keeping changes already
    ''' made.
    ''' </summary>
    Private Function EnsureImageButtons(ByRef buttonNames As ArrayList, _
        ByVal controlName As String, _
        ByVal pageType As String, _
                       ByRef cd As ComponentDefinitions.ComponentDefinition) As Boolean
        Try
            Dim inside As Boolean = False

            For Each buttonName As String In buttonNames
                Dim nameAttributes As New ArrayList(1)
                nameAttributes.Add(New NameValuePair("Name", buttonName))
                Dim created As Boolean = False

                If Not cd.IsCompositorExisting(buttonName) And AreTableButtonsEnabled(buttonName, controlName, pageType, cd) Then
                    CompositorHelper.EnsureCompositor(buttonName, "ImageButton", cd)
                    created = True
                End If

                If cd.IsCompositorExisting(buttonName) Then
                    Dim button As ComponentDefinitions.ComponentAttributeGroup = cd.GetCompositor(buttonName)
                    Dim tableName As String = ""
                    Dim control As ComponentDefinitions.ComponentAttributeGroup = cd.GetCompositor(controlName)

                    If control.IsAttributePresent("Table") Then
                        tableName = control.GetAttribute("Table")
                        ApplyButtonActions(button, controlName, tableName, pageType, buttonName)
                    End If

                    inside = True

                    If created = False Then
                        button.CreateOrUpdateAttribute("Type", "ImageButton")
                        button.RemoveAttribute("Layout")
                    End If
                End If

            Next
            EnsureImageButtons = inside
        Catch ex As Exception
        End Try
    End Function
End Class
End Namespace
