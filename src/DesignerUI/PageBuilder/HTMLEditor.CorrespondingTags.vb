' Locates the companion items of a field value on a designer page (its label, its filter, its page
' total and its all-pages total) and moves them along when the value is moved to another table
' cell. Companions are found by enumerating _lookupTable and comparing each candidate's tag name,
' its Table and Field binding read from the component binding's compositor, and its RecordPanelID
' against the record panel's. Label matching adds position rules taken from the panel's
' FieldValueFormat, plus name or caption heuristics. MoveGenTagCollection resolves every companion
' before moving the value. It then places each companion in the destination table at the same row
' and column offset from the value that it had before.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Collections
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Globalization
Imports CSharpUtils
Imports GalvaVik.Logging
Imports GalvaVik.CommentExtractor
Imports ADODB
Imports mshtml
Imports genghis
Imports Compona.Syntax
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Syntax
Imports System.Drawing.Printing


Namespace DesignerUI.PageBuilder

    Partial Public Class HTMLEditor
        Inherits HTMLUpdator


#Region "Helper methods"

        ''' <summary>
        ''' Returns the label that belongs to fieldValue in the given panel, or Nothing. A first
        ''' pass looks for a bound GEN:FIELDLABEL with the same Table and Field. A second pass
        ''' searches the value's own table for a text, literal, label or unbound field label at the
        ''' spot the panel's orientation reserves for labels, and prefers one that also passes a
        ''' name or caption check.
        ''' </summary>
        Private Function FindCorrespondingFieldValueFieldLabel(ByVal panel As RecordInfo, _
          ByVal fieldValue As HTMLItem) As BaseItem
            Debug.Assert(panel IsNot Nothing)

            Dim htmlItem As HTMLItem
            Dim cell As NestedHTMLItem
            Dim cellColumnIndex As Integer
            Dim fieldName As String
            Dim correspondingFieldValueTable As String
            Dim correspondingFieldValueColumn As String

            Dim correspondingHTMLItem As HTMLItem
            Dim correspondingFieldName As String
            Dim compositor As ComponentAttributeGroup
            Dim tableAttr, fieldAttr, attrValue As String
            Dim dbColName, uiColName As String
            Dim enumerator As IDictionaryEnumerator
            Dim columnIndex As Integer

            Dim result As BaseItem
            Dim correspondingItem As BaseItem

            ' The value must sit inside a table, because both passes measure candidates against
            ' this table; a value outside any table has no label.
            cell = fieldValue.FindNearestTable()
            If IsNothing(cell) Then
                Return Nothing
            End If

            If IsNothing(panel) Then
                Return Nothing
            End If

            ' The value's own Table and Field must come from plain attributes of its compositor.
            ' Passthrough values are not accepted here, unlike for the candidates below, so a
            ' value bound only through passthrough attributes gets Nothing.
            fieldName = fieldValue.Attribute("NAME")
            If fieldName = "" Then
                Return Nothing
            End If

            compositor = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, fieldName)
            If IsNothing(compositor) Then
                Return Nothing
            End If

            tableAttr = ""
            fieldAttr = ""
            If compositor.IsAttributePresent("Table") Then
                tableAttr = compositor.GetAttribute("Table")
            Else
                Return Nothing
            End If
            If compositor.IsAttributePresent("Field") Then
                fieldAttr = compositor.GetAttribute("Field")
            Else
                Return Nothing
            End If

            ' columnIndex receives the value's row index and cellColumnIndex its column index. The
            ' candidate checks below compare rows with the first and columns with the second.
            columnIndex = fieldValue.RowIndex()
            cellColumnIndex = fieldValue.ColumnIndex()

            ' First pass: the first bound field label in _lookupTable enumeration order that
            ' passes every check below is returned.
            enumerator = _lookupTable.GetEnumerator()
            Do While enumerator.MoveNext
                result = enumerator.Current.Value
                If result.TagName = "GEN:FIELDLABEL" Then

                    htmlItem = CType(result, HTMLItem)
                    ' A label is considered in three cases: when it sits in the value's table,
                    ' when no above-table filter label is found, or when that filter label lives
                    ' in a different table from this candidate. A label that shares a table with
                    ' the above-table filter label but not with the value is passed over.
                    correspondingHTMLItem = FindCorrespondingFilterFieldLabel(panel, fieldValue, FilterInfo.FilterFormatType.AboveTable)
                    If htmlItem.FindNearestTable() Is cell OrElse _
                    IsNothing(correspondingHTMLItem) OrElse _
                    correspondingHTMLItem.FindNearestTable() IsNot result.FindNearestTable() Then
                        correspondingFieldName = htmlItem.Attribute("NAME")
                        If correspondingFieldName = "" Then
                            Continue Do
                        End If


                        ' A candidate is dropped only when it differs from the value in both row
                        ' and column, so sharing either one is enough. Example: a value at row 2,
                        ' column 3 accepts labels at row 2, column 0 or at row 0, column 3, but
                        ' not at row 1, column 1.
                        If htmlItem.RowIndex() <> columnIndex AndAlso _
                        htmlItem.ColumnIndex() <> cellColumnIndex Then
                            Continue Do
                        End If
                        compositor = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, correspondingFieldName)
                        If IsNothing(compositor) Then
                            Continue Do
                        End If

                        ' Table and Field are resolved in this order: plain attribute, then
                        ' passthrough, then the passthrough with the InternalUse: prefix. When
                        ' none exists the string stays empty.
                        correspondingFieldValueTable = ""
                        correspondingFieldValueColumn = ""
                        If compositor.IsAttributePresent("Table") Then
                            correspondingFieldValueTable = compositor.GetAttribute("Table")
                        ElseIf compositor.IsPassthroughAttributePresent("Table") Then
                            correspondingFieldValueTable = compositor.GetPassthroughAttribute("Table")
                        ElseIf compositor.IsPassthroughAttributePresent("InternalUse:Table") Then
                            correspondingFieldValueTable = compositor.GetPassthroughAttribute("InternalUse:Table")
                        End If

                        If compositor.IsAttributePresent("Field") Then
                            correspondingFieldValueColumn = compositor.GetAttribute("Field")
                        ElseIf compositor.IsPassthroughAttributePresent("Field") Then
                            correspondingFieldValueColumn = compositor.GetPassthroughAttribute("Field")
                        ElseIf compositor.IsPassthroughAttributePresent("InternalUse:Field") Then
                            correspondingFieldValueColumn = compositor.GetPassthroughAttribute("InternalUse:Field")
                        End If
                        ' The binding and the panel must both match. The panel test uses Is, so
                        ' both RecordPanelID references must be the very same object.
                        If correspondingFieldValueTable = tableAttr AndAlso correspondingFieldValueColumn = fieldAttr Then
                            If htmlItem.RecordPanelID Is panel.Item.RecordPanelID Then
                                Return htmlItem
                            End If
                        End If
                    End If

                End If
            Loop

            ' Second pass: a positional search inside the value's own table, which keeps a
            ' fallback when no candidate also matches by name.
            cell = fieldValue.FindNearestTable()
            ' Holds the latest candidate found at the expected position. It is returned only when
            ' no candidate there also passes a name or caption match.
            Dim correspondingItemToReturn As BaseItem = Nothing


            enumerator = _lookupTable.GetEnumerator()
            Do While enumerator.MoveNext
                result = enumerator.Current.Value
                ' Only items in the same table as the value are candidates in this pass.
                If result.FindNearestTable() Is cell Then

                    ' Reset for each item, so that an unmatched case or a jump to SkipField leaves
                    ' nothing to check by position.
                    correspondingItem = Nothing
                    Dim doMatch As Boolean = False
                    Select Case result.TagName
                        Case "TEXT"
                            ' Optional text is ignored. Required text always becomes a positional
                            ' candidate, and it is a strong match when its upper-cased text equals
                            ' the upper-cased display form of Field, bare or followed by ":", "
                            ' ID" or " ID:".
                            If result.IsOptional = False Then
                                correspondingItem = result


                                Dim text As TextItem = CType(result, TextItem)
                                ' Example: if FormatDisplayName yields "Customer", then
                                ' "customer", "Customer:", "Customer ID" and "CUSTOMER ID:" all
                                ' set doMatch.
                                dbColName = DesignerUtilities.FormatDisplayName(fieldAttr).ToUpper(CultureInfo.InvariantCulture)
                                uiColName = text.Text.ToUpper(CultureInfo.InvariantCulture)
                                If uiColName = dbColName OrElse _
                                  uiColName = dbColName & ":" OrElse _
                                  uiColName = dbColName & " ID" OrElse _
                                  uiColName = dbColName & " ID:" Then

                                    doMatch = True
                                End If
                            End If
                        ' Literals and labels are positional candidates only. doMatch stays False
                        ' for them, so they can win only as the fallback.
                        Case "GEN:LITERAL", "GEN:LABEL"
                            correspondingItem = result
                        Case "GEN:FIELDLABEL"

                            htmlItem = CType(result, HTMLItem)
                            correspondingHTMLItem = FindCorrespondingFilterFieldLabel(panel, fieldValue, FilterInfo.FilterFormatType.AboveTable)
                            ' Same acceptance test as in the first pass.
                            If htmlItem.FindNearestTable() Is cell OrElse _
                            IsNothing(correspondingHTMLItem) OrElse _
                            correspondingHTMLItem.FindNearestTable() IsNot result.FindNearestTable() Then
                                correspondingFieldName = htmlItem.Attribute("NAME")
                                If correspondingFieldName = "" Then
                                    Continue Do
                                End If


                                ' Same row-or-column rule as in the first pass.
                                If htmlItem.RowIndex() <> columnIndex AndAlso _
                                htmlItem.ColumnIndex() <> cellColumnIndex Then
                                    Continue Do
                                End If
                                compositor = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, correspondingFieldName)
                                If IsNothing(compositor) Then
                                    Continue Do
                                End If

                                correspondingFieldValueTable = ""
                                correspondingFieldValueColumn = ""
                                If compositor.IsAttributePresent("Table") Then
                                    correspondingFieldValueTable = compositor.GetAttribute("Table")
                                ElseIf compositor.IsPassthroughAttributePresent("Table") Then
                                    correspondingFieldValueTable = compositor.GetPassthroughAttribute("Table")
                                ElseIf compositor.IsPassthroughAttributePresent("InternalUse:Table") Then
                                    correspondingFieldValueTable = compositor.GetPassthroughAttribute("InternalUse:Table")
                                End If

                                If compositor.IsAttributePresent("Field") Then
                                    correspondingFieldValueColumn = compositor.GetAttribute("Field")
                                ElseIf compositor.IsPassthroughAttributePresent("Field") Then
                                    correspondingFieldValueColumn = compositor.GetPassthroughAttribute("Field")
                                ElseIf compositor.IsPassthroughAttributePresent("InternalUse:Field") Then
                                    correspondingFieldValueColumn = compositor.GetPassthroughAttribute("InternalUse:Field")
                                End If
                                ' The rule here is the reverse of the first pass. A field label
                                ' bound to both a table and a field, or one from another panel, is
                                ' skipped, so this branch only keeps unbound labels of the same
                                ' panel. The jump lands with correspondingItem still Nothing, so
                                ' nothing is recorded.
                                If correspondingFieldValueTable <> "" AndAlso correspondingFieldValueColumn <> "" Then
                                    GoTo SkipField
                                End If
                                If htmlItem.RecordPanelID IsNot panel.Item.RecordPanelID Then
                                    GoTo SkipField
                                End If

                                ' Every unbound label that reaches this point is a positional
                                ' candidate. The checks below only decide whether it is also a
                                ' strong match.
                                correspondingItem = htmlItem


                                'Heuristic
                                '1. Look at the corresponding field schema names
                                '2. Look at the corresponding field value's value in the designer, if any
                                Dim shortColumnName As String = fieldName.Replace("0", "").Replace("1", "").Replace("2", "").Replace("3", "")
                                ' Every 0, 1, 2 and 3 is removed from both names before the prefix
                                ' test; other digits are kept. Example: "Amount1" becomes "Amount"
                                ' and "Amount12Label" becomes "AmountLabel", which starts with it
                                ' and so counts as a match.
                                Dim shortCorrespondingFieldName As String = correspondingFieldName.Replace("0", "").Replace("1", "").Replace("2", "").Replace("3", "")
                                If shortCorrespondingFieldName.StartsWith(shortColumnName) Then
                                    doMatch = True
                                    Exit Select
                                End If

                                ' Failing the name test, the label's passthrough Text is
                                ' upper-cased and compared with the display form of the value's
                                ' Field, bare or followed by ":".
                                dbColName = DesignerUtilities.FormatDisplayName(fieldAttr).ToUpper(CultureInfo.InvariantCulture)
                                Dim correspondingFieldValueAttr As ComponentAttributeGroup
                                correspondingFieldValueAttr = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, correspondingFieldName)
                                If IsNothing(correspondingFieldValueAttr) Then
                                    Exit Select
                                End If

                                If correspondingFieldValueAttr.IsPassthroughAttributePresent("Text", True) Then
                                    attrValue = correspondingFieldValueAttr.GetPassthroughAttribute("Text").ToUpper(CultureInfo.InvariantCulture)
                                    If attrValue = dbColName OrElse attrValue = dbColName & ":" Then
                                        doMatch = True
                                        Exit Select
                                    End If
                                End If

                            End If
                    End Select



' Candidates from the Select arrive here, and so do skipped field labels, which carry no item. The
' panel orientation then decides where a label must sit relative to the value.
SkipField:
                    If Not IsNothing(correspondingItem) Then
                        Dim deltaCol As Integer
                        Dim deltaRow As Integer

                        deltaCol = 0
                        deltaRow = 0
                        ' Above-and-below layouts expect the label one row up, side-by-side one
                        ' column to the left, and single-cell in the very same cell. Example: a
                        ' side-by-side value at row 4, column 2 needs its label at row 4, column
                        ' 1. Any other format keeps both deltas at 0.
                        Select Case panel.FieldValueFormat
                            Case RecordInfo.FieldValueOrientationType.AboveAndBelowHorizontal
                                deltaCol = 0
                                deltaRow = -1
                            Case RecordInfo.FieldValueOrientationType.AboveAndBelowVertical
                                deltaCol = 0
                                deltaRow = -1
                            Case RecordInfo.FieldValueOrientationType.SideBySide
                                deltaCol = -1
                                deltaRow = 0
                            Case RecordInfo.FieldValueOrientationType.SingleCell
                                deltaCol = 0
                                deltaRow = 0
                        End Select
                        ' A candidate anywhere other than the expected position is ignored, even
                        ' when its name or caption matched.
                        If correspondingItem.ColumnIndex() = fieldValue.ColumnIndex() + deltaCol AndAlso _
                        correspondingItem.RowIndex() = fieldValue.RowIndex() + deltaRow Then
                            correspondingItemToReturn = correspondingItem


                            ' A candidate at the right position that also matched by name or
                            ' caption ends the search at once. Otherwise a later candidate at that
                            ' position can still replace the fallback.
                            If doMatch = True Then
                                Return correspondingItem
                            End If

                        End If
                    End If
                End If
            Loop

            ' Nothing when no candidate in the value's table sat at the expected position.
            Return correspondingItemToReturn
        End Function

        'To return the filter corresponding to the given fieldname & tablename of the panel
        Private Function FindCorrespondingFilter(ByVal panel As RecordInfo, _
          ByVal tableName As String, _
          ByVal fieldName As String, _
          ByVal filterFormat As FilterInfo.FilterFormatType) As HTMLItem
            Dim enumerator As IDictionaryEnumerator
            Dim result As BaseItem
            Dim htmlItem As HTMLItem
            Dim correspondingItem As HTMLItem
            Dim correspondingFieldName As String
            Dim compositor As ComponentAttributeGroup
            Dim correspondingFieldValueTable, correspondingFieldValueColumn As String

            If IsNothing(panel) Then
                Return Nothing
            End If


            ' The matching field value must be found first, because its table decides whether a
            ' filter counts as above the table or inside it.
            correspondingItem = FindCorrespondingFieldValue(panel, tableName, fieldName)
            If IsNothing(correspondingItem) Then
                Return Nothing
            End If


            ' Returns the first GEN:FIELDFILTER in enumeration order whose resolved Table and
            ' Field equal the arguments, whose RecordPanelID is the panel's, and whose table fits
            ' the requested format.
            enumerator = _lookupTable.GetEnumerator()
            Do While enumerator.MoveNext
                result = enumerator.Current.Value
                If result.TagName = "GEN:FIELDFILTER" Then
                    htmlItem = CType(result, HTMLItem)
                    correspondingFieldName = htmlItem.Attribute("NAME")
                    If correspondingFieldName = "" Then
                        Continue Do
                    End If

                    compositor = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, correspondingFieldName)
                    If IsNothing(compositor) Then
                        Continue Do
                    End If

                    correspondingFieldValueTable = ""
                    correspondingFieldValueColumn = ""
                    If compositor.IsAttributePresent("Table") Then
                        correspondingFieldValueTable = compositor.GetAttribute("Table")
                    ElseIf compositor.IsPassthroughAttributePresent("Table") Then
                        correspondingFieldValueTable = compositor.GetPassthroughAttribute("Table")
                    ElseIf compositor.IsPassthroughAttributePresent("InternalUse:Table") Then
                        correspondingFieldValueTable = compositor.GetPassthroughAttribute("InternalUse:Table")
                    End If

                    If compositor.IsAttributePresent("Field") Then
                        correspondingFieldValueColumn = compositor.GetAttribute("Field")
                    ElseIf compositor.IsPassthroughAttributePresent("Field") Then
                        correspondingFieldValueColumn = compositor.GetPassthroughAttribute("Field")
                    ElseIf compositor.IsPassthroughAttributePresent("InternalUse:Field") Then
                        correspondingFieldValueColumn = compositor.GetPassthroughAttribute("InternalUse:Field")
                    End If

                    If correspondingFieldValueTable <> tableName OrElse _
                    correspondingFieldValueColumn <> fieldName Then
                        Continue Do
                    End If
                    If htmlItem.RecordPanelID IsNot panel.Item.RecordPanelID Then
                        Continue Do
                    End If

                    ' AboveTable asks for a filter outside the value's table. Every other format
                    ' asks for one inside the same table.
                    If filterFormat = FilterInfo.FilterFormatType.AboveTable Then

                        'Scan for a field filter outside the table of the given field value
                        If htmlItem.FindNearestTable() IsNot correspondingItem.FindNearestTable() Then
                            Return htmlItem
                        End If
                    Else

                        'Scan for a field filter in the same table as the given field value
                        If htmlItem.FindNearestTable() Is correspondingItem.FindNearestTable() Then
                            Return htmlItem
                        End If
                    End If


                End If
            Loop

            Return Nothing
        End Function

        'To return the filter corresponding to the given fieldValue & fieldlabel of the panel
        Private Function FindCorrespondingFilter(ByVal panel As RecordInfo, _
          ByVal fieldValue As HTMLItem, _
          ByVal fieldLabel As BaseItem, _
          ByVal filterFormat As FilterInfo.FilterFormatType) As HTMLItem

            Dim cell As NestedHTMLItem = Nothing
            If IsNothing(panel) Then
                Return Nothing
            End If

            If Not IsNothing(fieldLabel) Then
                cell = fieldLabel.FindNearestCell()
            End If

            ' The value must be bound through plain Table and Field attributes; if it is not, no
            ' filter is returned.
            Dim fieldName As String = fieldValue.Attribute("NAME")
            If fieldName = "" Then
                Return Nothing
            End If

            Dim compositor As ComponentAttributeGroup = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, fieldName)
            If IsNothing(compositor) Then
                Return Nothing
            End If

            Dim tableAttr As String = ""
            Dim fieldAttr As String = ""
            If compositor.IsAttributePresent("Table") Then
                tableAttr = compositor.GetAttribute("Table")
            Else
                Return Nothing
            End If
            If compositor.IsAttributePresent("Field") Then
                fieldAttr = compositor.GetAttribute("Field")
            Else
                Return Nothing
            End If
            Dim columnIndex As Integer = fieldValue.RowIndex()
            Dim cellColumnIndex As Integer = fieldValue.ColumnIndex()

            ' A filter element must first match on its resolved binding and its panel. The panel's
            ' own filter list then decides whether its format fits.
            Dim enumerator As IDictionaryEnumerator = _lookupTable.GetEnumerator()
            Do While enumerator.MoveNext
                Dim result As BaseItem = enumerator.Current.Value
                If result.TagName = "GEN:FIELDFILTER" Then
                    Dim htmlItem As HTMLItem = CType(result, HTMLItem)
                    Dim correspondingFieldName As String = htmlItem.Attribute("NAME")
                    If correspondingFieldName <> "" Then
                        Dim attributes As ComponentAttributeGroup
                        attributes = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, correspondingFieldName)
                        If Not IsNothing(attributes) Then
                            Dim correspondingFieldValueTable As String
                            Dim correspondingFieldValueColumn As String

                            correspondingFieldValueTable = ""
                            correspondingFieldValueColumn = ""
                            If attributes.IsAttributePresent("Table") Then
                                correspondingFieldValueTable = attributes.GetAttribute("Table")
                            ElseIf attributes.IsPassthroughAttributePresent("Table") Then
                                correspondingFieldValueTable = attributes.GetPassthroughAttribute("Table")
                            ElseIf attributes.IsPassthroughAttributePresent("InternalUse:Table") Then
                                correspondingFieldValueTable = attributes.GetPassthroughAttribute("InternalUse:Table")
                            End If

                            If attributes.IsAttributePresent("Field") Then
                                correspondingFieldValueColumn = attributes.GetAttribute("Field")
                            ElseIf attributes.IsPassthroughAttributePresent("Field") Then
                                correspondingFieldValueColumn = attributes.GetPassthroughAttribute("Field")
                            ElseIf attributes.IsPassthroughAttributePresent("InternalUse:Field") Then
                                correspondingFieldValueColumn = attributes.GetPassthroughAttribute("InternalUse:Field")
                            End If
                            ' Candidates may be bound through plain, passthrough or InternalUse:
                            ' passthrough attributes, tried in that order.
                            If correspondingFieldValueTable = tableAttr AndAlso correspondingFieldValueColumn = fieldAttr Then
                                If htmlItem.RecordPanelID Is panel.Item.RecordPanelID Then
                                    Dim filterIndex As Integer
                                    Dim filter As FilterInfo

                                    ' Filters are fetched by index from 0 until GetFilter returns
                                    ' Nothing, with 9999 as the last index tried. The filter whose
                                    ' Item is this element decides the outcome. A matching Format
                                    ' returns the element. A different Format stops this scan, and
                                    ' the outer loop moves on to the next element. An element
                                    ' missing from the panel's list is never returned.
                                    filterIndex = 0
                                    Do While filterIndex <= 9999
                                        filter = panel.GetFilter(filterIndex)
                                        If IsNothing(filter) Then
                                            Exit Do
                                        End If

                                        If htmlItem Is filter.Item Then
                                            If filterFormat <> filter.Format Then
                                                Exit Do
                                            Else
                                                Return htmlItem
                                            End If
                                        End If
                                        filterIndex += 1
                                    Loop
                                End If
                            End If
                        End If
                    End If
                End If
            Loop

            Return Nothing
        End Function

        'To find the total(page or all) corresponding to the given fieldvalue
        Private Function FindCorrespondingTotal(ByVal panel As RecordInfo, _
          ByVal fieldValue As HTMLItem, ByVal isPageTotal As Boolean) As HTMLItem

            ' Resolves the value's plain Table and Field attributes and delegates to the overload
            ' below. A value lacking either one gets Nothing.
            Dim fieldValueName As String = fieldValue.Attribute("NAME")
            If fieldValueName = "" Then
                Return Nothing
            End If

            Dim compositor As ComponentAttributeGroup = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, fieldValueName)
            If IsNothing(compositor) Then
                Return Nothing
            End If

            Dim tableAttr As String = ""
            Dim fieldAttr As String = ""
            If compositor.IsAttributePresent("Table") Then
                tableAttr = compositor.GetAttribute("Table")
            Else
                Return Nothing
            End If
            If compositor.IsAttributePresent("Field") Then
                fieldAttr = compositor.GetAttribute("Field")
            Else
                Return Nothing
            End If

            Return FindCorrespondingTotal(panel, tableAttr, fieldAttr, isPageTotal)
        End Function

        'To find the total(page or all total) corresponding to the given table & field name of the recordpanel
        Private Function FindCorrespondingTotal(ByVal panel As RecordInfo, _
         ByVal tableName As String, ByVal fieldName As String, _
         ByVal isPageTotal As Boolean) As HTMLItem

            ' isPageTotal selects the SCOPE a statistic must carry: "CurrentPage" for the page
            ' total and "AllPages" otherwise. A statistic with any other scope never matches.
            Dim withDefaultScope As String = "AllPages"
            If isPageTotal = True Then
                withDefaultScope = "CurrentPage"
            End If

            If panel Is Nothing Then
                Return Nothing
            End If

            Dim enumerator As IDictionaryEnumerator = _lookupTable.GetEnumerator()
            Do While enumerator.MoveNext
                Dim result As BaseItem = enumerator.Current.Value
                If result.TagName = "GEN:FIELDSTATISTIC" Then
                    Dim htmlItem As HTMLItem = CType(result, HTMLItem)
                    Dim correspondingFieldName As String = htmlItem.Attribute("NAME")
                    If correspondingFieldName <> "" AndAlso htmlItem.Attribute("SCOPE") = withDefaultScope Then
                        Dim attributes As ComponentAttributeGroup
                        attributes = PagePropertiesPageUtils.GetCompositor(Me.ComponentBinding, correspondingFieldName)
                        If Not IsNothing(attributes) Then
                            Dim correspondingFieldValueTable As String
                            Dim correspondingFieldValueColumn As String

                            correspondingFieldValueTable = ""
                            correspondingFieldValueColumn = ""

                            ' Unlike filters and labels, statistics are matched only through
                            ' passthrough attributes. A plain Table or Field attribute on a
                            ' statistic is not consulted.
                            If attributes.IsPassthroughAttributePresent("Table") Then
                                correspondingFieldValueTable = attributes.GetPassthroughAttribute("Table")
                            ElseIf attributes.IsPassthroughAttributePresent("InternalUse:Table") Then
                                correspondingFieldValueTable = attributes.GetPassthroughAttribute("InternalUse:Table")
                            End If

                            If attributes.IsPassthroughAttributePresent("Field") Then
                                correspondingFieldValueColumn = attributes.GetPassthroughAttribute("Field")
                            ElseIf attributes.IsPassthroughAttributePresent("InternalUse:Field") Then
                                correspondingFieldValueColumn = attributes.GetPassthroughAttribute("InternalUse:Field")
                            End If
                            ' The first statistic in enumeration order with equal table, field and
                            ' panel is returned.
                            If correspondingFieldValueTable = tableName AndAlso correspondingFieldValueColumn = fieldName Then
                                If htmlItem.RecordPanelID Is panel.Item.RecordPanelID Then
                                    Return htmlItem
                                End If
                            End If
                        End If
                    End If
                End If
            Loop

            Return Nothing
        End Function


#End Region


#Region "UpdateFieldValueFormat"

        ''' <summary>
        ''' Returns False when the record has no primary table and True otherwise. When the
        ''' orientation equals OriginalFieldValueFormat, it returns before gathering any column
        ''' indices.
        ''' </summary>
        Private Function UpdateFieldValueFormat(ByRef record As RecordInfo) As Boolean
            Dim cell As NestedHTMLItem

            cell = DeterminePrimaryHTMLTableForRecord(record)
            If IsNothing(cell) Then
                Return False
            End If

            If record.OriginalFieldValueFormat = record.FieldValueFormat Then
                Debug.WriteLine("Nothing changed")
                Return True
            End If

            ' Column indices of the labels and the values in the record's primary table.
            Dim fieldLabelColumnIndices As ArrayList = _
              DetermineFieldLabelColumnIndices(record, cell)
            Dim fieldValueColumnIndices As ArrayList = _
              DetermineFieldValueColumnIndices(record, cell)
            Dim oldFieldValueOffset As Integer = 0
            Dim newFieldValueOffset As Integer = 1


            Return True
        End Function

        ''' <summary>
        ''' Moves fieldValue to the end of destinationCell and carries its label, above-column
        ''' filter, page total and all-pages total into the destination table. Each companion keeps
        ''' the row and column offset from the value that it had before the move.
        ''' </summary>
        Private Function MoveGenTagCollection(ByVal fieldValue As BaseItem, ByVal destinationCell As NestedHTMLItem)

            'Move field value
            Dim correspondingFieldLabel As BaseItem = FindCorrespondingFieldValueFieldLabel(fieldValue.RecordPanel, fieldValue)
            ' Like the label lookup above, these lookups run before anything moves, because each
            ' one compares the table membership and cell positions that the moves change. Only an
            ' AboveColumn filter is looked for.
            Dim correspondingFilter As HTMLItem = FindCorrespondingFilter(fieldValue.RecordPanel, fieldValue, correspondingFieldLabel, FilterInfo.FilterFormatType.AboveColumn)
            Dim correspondingPageTotal As HTMLItem = FindCorrespondingTotal(fieldValue.RecordPanel, fieldValue, True)
            Dim correspondingAllPagesTotal As HTMLItem = FindCorrespondingTotal(fieldValue.RecordPanel, fieldValue, False)
            Dim shouldMoveFieldLabel As Boolean = False
            Dim struct As Object
            Dim columnIndex As Integer
            Dim cellColumnIndex As Integer

            ' The value's old indices are captured before the move. Each new companion position is
            ' the value's new position plus the companion's old position minus these indices.
            columnIndex = fieldValue.RowIndex()
            cellColumnIndex = fieldValue.ColumnIndex()

            If Not IsNothing(correspondingFieldLabel) Then
                ' When label and value share one cell, both offsets come to 0, so the label lands
                ' in the destination cell as well.
                shouldMoveFieldLabel = correspondingFieldLabel.FindNearestCell() Is fieldValue.FindNearestCell()
            End If
            ' The value is appended as the last child of the destination cell.
            Me.MoveItem(destinationCell, destinationCell.GetNumberOfChildren(), fieldValue)
            destinationCell.Selected = True
            ' Set only when nothing was recorded yet, so an earlier selection is kept.
            If IsNothing(MostRecentlySelectedItem) Then
                MostRecentlySelectedItem = destinationCell
            End If

            'Move field label
            If Not IsNothing(correspondingFieldLabel) Then
                Dim correspondingFieldLabelColumnIndex As Integer
                Dim correspondingFieldLabelCellColumnIndex As Integer

                Dim correspondingCell As NestedHTMLItem
                Dim table As HTMLItem

                correspondingFieldLabelColumnIndex = correspondingFieldLabel.RowIndex()
                correspondingFieldLabelCellColumnIndex = correspondingFieldLabel.ColumnIndex()

                ' Example: a label at row 1, column 3 with the value at row 1, column 4, after the
                ' value moves to row 6, column 2, gives row 6 + (1 - 1) = 6 and column 2 + (3 - 4)
                ' = 1.
                Dim newRowIndexOfCorrespondingFieldLabelCell As Integer = fieldValue.RowIndex() + (correspondingFieldLabelColumnIndex - columnIndex)
                Dim newColumnIndexOfCorrespondingFieldLabelCell As Integer = fieldValue.ColumnIndex() + (correspondingFieldLabelCellColumnIndex - cellColumnIndex)
                ' Negative results are clamped to 0, so a companion whose offset would fall off
                ' the top or left edge lands in the first row or column.
                If newRowIndexOfCorrespondingFieldLabelCell < 0 Then
                    newRowIndexOfCorrespondingFieldLabelCell = 0
                End If
                If newColumnIndexOfCorrespondingFieldLabelCell < 0 Then
                    newColumnIndexOfCorrespondingFieldLabelCell = 0
                End If

                table = destinationCell.FindNearestTable()
                If Not IsNothing(table) Then
                    correspondingCell = Nothing
                    ' When the destination table has no cell at the computed position, the label
                    ' stays where it was.
                    If table.FindColumnByRowAndColumn( _
                    newRowIndexOfCorrespondingFieldLabelCell, _
                    newColumnIndexOfCorrespondingFieldLabelCell, _
                    correspondingCell) Then
                        Dim newFieldLabelItemIndex As Integer

                        newFieldLabelItemIndex = correspondingCell.GetNumberOfChildren()
                        ' A label that shared the value's cell is inserted at the value's item
                        ' index instead of being appended at the end.
                        If shouldMoveFieldLabel Then
                            newFieldLabelItemIndex = fieldValue.ItemIndex()
                        End If
                        Me.MoveItem(correspondingCell, newFieldLabelItemIndex, correspondingFieldLabel)
                        correspondingCell.Selected = True
                    End If
                End If
            End If

            'Move filter
            If Not IsNothing(correspondingFilter) Then
                Dim correspondingFilterColumnIndex As Integer
                Dim correspondingFilterCellColumnIndex As Integer
                Dim correspondingCell As NestedHTMLItem
                Dim table As HTMLItem

                correspondingFilterColumnIndex = correspondingFilter.RowIndex()
                correspondingFilterCellColumnIndex = correspondingFilter.ColumnIndex()

                ' The row is based on the moved value's new row plus the filter's old offset. A
                ' filter at row 1 with the value moved from row 2 to row 5 gives 5 + (1 - 2) = 4.
                Dim newRowIndexOfCorrespondingFilterCell As Integer = fieldValue.RowIndex() + (correspondingFilterColumnIndex - columnIndex)
                Dim newColumnIndexOfCorrespondingFilterCell As Integer = fieldValue.ColumnIndex() + (correspondingFilterCellColumnIndex - cellColumnIndex)
                If newRowIndexOfCorrespondingFilterCell < 0 Then
                    newRowIndexOfCorrespondingFilterCell = 0
                End If
                If newColumnIndexOfCorrespondingFilterCell < 0 Then
                    newColumnIndexOfCorrespondingFilterCell = 0
                End If

                table = destinationCell.FindNearestTable()
                If Not IsNothing(table) Then
                    correspondingCell = Nothing
                    ' As with the label, a missing target cell leaves the filter in place.
                    ' Otherwise the filter is appended as the last child of that cell.
                    If table.FindColumnByRowAndColumn( _
                    newRowIndexOfCorrespondingFilterCell, _
                    newColumnIndexOfCorrespondingFilterCell, _
                    correspondingCell) Then
                        Me.MoveItem(correspondingCell, correspondingCell.GetNumberOfChildren(), correspondingFilter)
                        correspondingCell.Selected = True
                    End If
                End If
            End If

            'Move page total
            If Not IsNothing(correspondingPageTotal) Then
                Dim correspondingPageTotalColumnIndex As Integer
                Dim correspondingPageTotalCellColumnIndex As Integer
                Dim correspondingCell As NestedHTMLItem
                Dim table As HTMLItem

                correspondingPageTotalColumnIndex = correspondingPageTotal.RowIndex()
                correspondingPageTotalCellColumnIndex = correspondingPageTotal.ColumnIndex()

                ' Totals follow the same offset rule. Example: a page total two rows below the
                ' value stays two rows below it after the move, unless clamping or a missing cell
                ' intervenes.
                Dim newRowIndexOfCorrespondingPageTotalCell As Integer = fieldValue.RowIndex() + (correspondingPageTotalColumnIndex - columnIndex)
                Dim newColumnIndexOfCorrespondingPageTotalCell As Integer = fieldValue.ColumnIndex() + (correspondingPageTotalCellColumnIndex - cellColumnIndex)
                If newRowIndexOfCorrespondingPageTotalCell < 0 Then
                    newRowIndexOfCorrespondingPageTotalCell = 0
                End If
                If newColumnIndexOfCorrespondingPageTotalCell < 0 Then
                    newColumnIndexOfCorrespondingPageTotalCell = 0
                End If

                table = destinationCell.FindNearestTable()
                If Not IsNothing(table) Then
                    correspondingCell = Nothing
                    If table.FindColumnByRowAndColumn( _
                    newRowIndexOfCorrespondingPageTotalCell, _
                    newColumnIndexOfCorrespondingPageTotalCell, _
                    correspondingCell) Then
                        Me.MoveItem(correspondingCell, correspondingCell.GetNumberOfChildren(), correspondingPageTotal)
                        correspondingCell.Selected = True
                    End If
                End If
            End If

            'Move all pages total
            If Not IsNothing(correspondingAllPagesTotal) Then
                Dim correspondingAllPagesTotalColumnIndex As Integer
                Dim correspondingAllPagesTotalCellColumnIndex As Integer
                Dim correspondingCell As NestedHTMLItem
                Dim table As HTMLItem

                correspondingAllPagesTotalColumnIndex = correspondingAllPagesTotal.RowIndex()
                correspondingAllPagesTotalCellColumnIndex = correspondingAllPagesTotal.ColumnIndex()

                ' The all-pages total is placed independently of the page total, and each needs
                ' its own target cell to exist in the destination table.
                Dim newRowIndexOfCorrespondingAllPagesTotalCell As Integer = fieldValue.RowIndex() + (correspondingAllPagesTotalColumnIndex - columnIndex)
                Dim newColumnIndexOfCorrespondingAllPagesTotalCell As Integer = fieldValue.ColumnIndex() + (correspondingAllPagesTotalCellColumnIndex - cellColumnIndex)
                If newRowIndexOfCorrespondingAllPagesTotalCell < 0 Then
                    newRowIndexOfCorrespondingAllPagesTotalCell = 0
                End If
                If newColumnIndexOfCorrespondingAllPagesTotalCell < 0 Then
                    newColumnIndexOfCorrespondingAllPagesTotalCell = 0
                End If


                table = destinationCell.FindNearestTable()
                If Not IsNothing(table) Then
                    correspondingCell = Nothing
                    If table.FindColumnByRowAndColumn( _
                    newRowIndexOfCorrespondingAllPagesTotalCell, _
                    newColumnIndexOfCorrespondingAllPagesTotalCell, _
                    correspondingCell) Then
                        Me.MoveItem(correspondingCell, correspondingCell.GetNumberOfChildren(), correspondingAllPagesTotal)
                        correspondingCell.Selected = True
                    End If
                End If
            End If

            Return struct
        End Function

#End Region

    End Class

End Namespace
