' Defines the node kinds of the editor's page tree: a base item with default rendering and search
' hooks, plus marker, text and HTML tag items built on it. Most base members return neutral
' answers (0, False, Nothing or True), and the row, column and nearest-table queries climb the
' ParentItem chain until some item returns a result or the root is reached. Preview output goes
' through AppendPreviewHTML, which skips hidden items, delegates to AppendLayoutHTML and sends any
' exception to Editor.HandleException. HTMLItem normalizes its raw tag text when constructed. It
' also has helpers that resolve a compositor's menu file path and strip server-side blocks,
' selected tags and onxxx event attributes from tag text.
Option Strict On
Option Explicit On

Imports System
Imports System.Collections
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI.PageBuilder

Partial Public Class HTMLEditor
    Inherits HTMLUpdator


#Region "BaseItem"

    Partial Public MustInherit Class BaseItem

        '<checks if we're dealing with a TR tag that is completed in both start and end tag>
        Public Function IsTRTagComplete() As Boolean
            ' True only for a TR whose direct parent is a TABLE; a TR with no parent, or nested
            ' under anything else such as a TBODY item, gives False.
            Return TagName = "TR" AndAlso Not IsNothing(ParentItem) AndAlso _
                    ParentItem.TagName = "TABLE"
        End Function

#Region "Layout information (works now for any element even if it's within color nodes)"

        '<Summary>
        ' Re-assign all the IDs this subtree according to the rules of assigning ID attributes.
        ' This code modification is made in order to prevent broken links.
        '</Summary>
        Overridable Sub UpdateIDAttributes()
            'The base class doesn't need to modify its IDs so we allow derived classes to override.
        End Sub

        '<summary>Append the layout HTML for this element to the given string builder. populate the
        'appended property indicating that this tag was indeed appended we populate it now since this
        'code does not have to do this operation</summary>
        Overridable Sub AppendLayoutHTML(ByRef builder As Text.StringBuilder, _
                    Optional ByVal IDToOverride As String = "", _
                    Optional ByRef HTMLToOverride As String = "")
            ' The base item writes nothing to the builder; it only records that the layout pass
            ' reached it, so the override parameters are ignored here.
            AppendedLayoutHTML = True
        End Sub

        ' Append the preview HTML for this element to the given string builder.
        Overridable Sub AppendPreviewHTML(ByRef builder As Text.StringBuilder)
            ' Ignore exceptions since this could be called during the background sessionization.
            Try
                ' Hidden items contribute nothing to the preview, and the check happens before any
                ' layout output is produced.
                If IsTagHidden() = True Then
                    Exit Sub
                End If
                ' Preview output for a plain item is exactly its layout output; derived items
                ' change the preview by overriding AppendLayoutHTML or this method.
                AppendLayoutHTML(builder)
            Catch ex As Exception
                Editor.HandleException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' For the base item this renders the item itself through AppendPreviewHTML, so the hidden
        ''' check runs twice with the same result.
        ''' </summary>
        Overridable Sub AppendChildrenPreviewHTML(ByRef builder As Text.StringBuilder)
            ' Ignore exceptions since this could be called during the background sessionization.
            Try
                If IsTagHidden() = True Then
                    Exit Sub
                End If
                AppendPreviewHTML(builder)
            Catch ex As Exception
                Editor.HandleException(ex)
            End Try
        End Sub

#End Region


#Region "Searching"
        ' ====================================================================================================
        '
        ' Searching
        '
        ' ====================================================================================================

        Overridable Function GetNumberOfGENStartTags() As Integer
            ' The GEN counters and lookups return zero or False at this level, so an item that
            ' does not override them counts as containing no GEN tags.
            Return 0
        End Function

        Overridable Function GetNumberOfGENFieldLabelStartTags() As Integer
            Return 0
        End Function

        Overridable Function GetNumberOfGENFieldValueStartTags() As Integer
            Return 0
        End Function

        Overridable Function GetNumberOfGENFieldFilterStartTags() As Integer
            Return 0
        End Function

        Overridable Function FindItemByGENStartTagIndex(ByVal GENStartTagIndex As Integer, _
                    ByRef item As BaseItem) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Called once per item in document order with the same ByRef state, and finds the
        ''' unselected items just before and just after the selected item that share its tag name.
        ''' The selected item sets foundSelectedItem. Earlier matches keep overwriting previousItem,
        ''' so it ends as the last match before the selection, while nextItem keeps the first match
        ''' after it.
        ''' </summary>
        Overridable Sub FindNearestUnselectedItem(ByVal desiredTagName As String, _
                    ByRef foundSelectedItem As Boolean, _
                    ByRef previousItem As BaseItem, _
                    ByRef nextItem As BaseItem)
            If Selected = True Then
                If foundSelectedItem = False Then
                    ' Parsed as (desiredTagName = TagName) = False, that is, the names differ; a
                    ' selected item with a different name still counts when both names are GEN:
                    ' tags, so any GEN: tag can act as the anchor.
                    If desiredTagName = TagName = False Then
                        If desiredTagName.StartsWith("GEN:") AndAlso _
                            TagName.StartsWith("GEN:") Then
                            foundSelectedItem = True
                        End If
                    Else
                        foundSelectedItem = True
                    End If
                End If
            Else
                ' Only selectable start tags whose name equals desiredTagName exactly can become a
                ' neighbour; end tags and text never qualify.
                If IsStartTag = False Then Exit Sub
                If desiredTagName = TagName = False Then Exit Sub
                If IsSelectable = False Then Exit Sub
                If foundSelectedItem = True Then
                    ' Only the first qualifying item after the selection is kept; later ones are
                    ' ignored because nextItem is already set.
                    If IsNothing(nextItem) = True Then
                        nextItem = Me
                    End If
                Else
                    previousItem = Me
                End If
            End If
        End Sub

        Overridable Function FindItem(ByVal itemID As String, ByRef item As BaseItem, _
                    ByRef index As Integer) As Boolean
            ' A leaf matches only when the requested ID equals its own IDPrefix, and its index is
            ' whatever its parent reports through ItemIndex.
            If itemID = IDPrefix Then
                item = Me
                index = ItemIndex()
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' A leaf holds a single position, so only index 0 can refer to it.
        ''' </summary>
        Overridable Function FindItem(ByVal itemIndex As Integer, ByRef item As BaseItem) As Boolean
            ' Only index 0 matches, and then item is set to this item.
            If itemIndex = 0 Then
                item = Me
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Row and column lookups have no meaning for a plain item: the finders return False and
        ''' leave the ByRef outputs untouched, and the counts are zero.
        ''' </summary>
        Overridable Function FindRowByID(ByVal itemID As String, ByRef row As BaseItem, _
                    ByRef rowIndex As Integer) As Boolean
            Return False
        End Function

        Overridable Function FindRowByIndex(ByVal rowIndex As Integer, ByRef row As BaseItem, _
                    Optional ByVal ignoreSpan As Boolean = False) As Boolean
            Return False
        End Function

        Overridable Function GetNumberOfRows() As Integer
            Return 0
        End Function

        Overridable Function GetNumberOfColumns() As Integer
            Return 0
        End Function

        Overridable Function GetMinimumNumberOfColumns() As Integer
            Return 0
        End Function

        Overridable Function FindColumnByRowAndColumn(ByVal rowIndex As Integer, _
            ByVal columnIndex As Integer, ByRef cell As NestedHTMLItem) As Boolean
            Return False
        End Function

        Overridable Function FindColumnByID(ByVal itemID As String, ByRef cell As BaseItem, _
                    ByRef cellIndex As Integer) As Boolean
            Return False
        End Function

        Overridable Function FindColumnByIndex(ByVal cellIndex As Integer, ByRef cell As BaseItem, _
          Optional ByVal ignoreSpan As Boolean = False) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Removes the item through its parent when it has one, then marks it dirty. The base
        ''' always returns False whether or not a parent removed anything.
        ''' </summary>
        Overridable Function Delete() As Boolean
            If IsNothing(ParentItem) = False Then
                ParentItem.DeleteChild(Me)
            End If
            IsDirty = True
            Return False
        End Function

        ''' <summary>
        ''' The base has no children to remove, so it only marks itself dirty and reports False.
        ''' </summary>
        Protected Overridable Function DeleteChild(ByVal item As BaseItem) As Boolean
            IsDirty = True
            Return False
        End Function

        Overridable Function DeleteAllChildren() As Boolean
            IsDirty = True
            Return False
        End Function

        ''' <summary>
        ''' Nothing to select below a leaf.
        ''' </summary>
        Overridable Sub SelectAllChildren()
        End Sub

        ''' <summary>
        ''' Asks the parent to locate this item by ID and returns the index the parent writes back.
        ''' A root item, or one the parent does not find, gets 0, the same value as a real first
        ''' position.
        ''' </summary>
        Overridable Function ItemIndex() As Integer
            If IsNothing(ParentItem) = False Then
                Dim ret_ItemIndex As Integer
                Dim discard As BaseItem = Nothing
                ret_ItemIndex = 0
                If ParentItem.FindItem(ID, discard, ret_ItemIndex) = True Then
                    Return ret_ItemIndex
                End If
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Row and column positions are inherited from the ancestors: each level defers upward
        ''' until an override answers, and the root yields 0.
        ''' </summary>
        Overridable Function ColumnIndex() As Integer
            If IsNothing(ParentItem) = False Then
                Return ParentItem.ColumnIndex
            End If
            Return 0
        End Function

        Overridable Function GENStartTagIndex(ByVal item As BaseItem) As Integer
            Return 0
        End Function

        Overridable Function RowIndex() As Integer
            If IsNothing(ParentItem) = False Then
                Return ParentItem.RowIndex
            End If
            Return 0
        End Function

        ''' <summary>
        ''' A selected cell takes priority over a selected tag; the tag search runs only when no
        ''' cell is found.
        ''' </summary>
        Function FindMostRecentlySelectedItem() As BaseItem
            Dim foundItem As BaseItem = FindMostRecentlySelectedCell()

            If IsNothing(foundItem) Then
                foundItem = FindMostRecentlySelectedTag()
            End If

            Return foundItem
        End Function

        Overridable Function FindMostRecentlySelectedCell() As BaseItem
            Return Nothing
        End Function

        Overridable Function FindMostRecentlySelectedTag() As BaseItem
            Return Nothing
        End Function

        Overridable Function FindLastSelectableTag() As BaseItem
            Return Nothing
        End Function

        ''' <summary>
        ''' Same priority as the most-recent search: first selected cell, then first selected tag.
        ''' </summary>
        Function FindFirstSelectedItem() As BaseItem
            Dim foundItem As BaseItem = FindFirstSelectedCell()

            If IsNothing(foundItem) Then
                foundItem = FindFirstSelectedTag()
            End If

            Return foundItem
        End Function

        Overridable Function FindFirstSelectedTag() As BaseItem
            ' A leaf is its own first selected tag when it is selected.
            If Selected = True Then
                Return Me
            End If
            Return Nothing
        End Function

        Overridable Function FindFirstSelectedCell() As BaseItem
            Return Nothing
        End Function

        Overridable Function FindFirstSelectableTag() As BaseItem
            Return Nothing
        End Function

        Overridable Function FindPreviousSelectableTag(ByVal item As BaseItem) As BaseItem
            Return Nothing
        End Function

        Overridable Function FindPreviousRowSelectableTag(ByVal currentRow As BaseItem, _
                    ByVal currentCell As BaseItem) As BaseItem
            Return Nothing
        End Function

        Overridable Function FindNextSelectableTag(ByVal item As BaseItem) As BaseItem
            Return Nothing
        End Function

        Overridable Function FindNextRowSelectableTag(ByVal currentRow As BaseItem, _
                    ByVal currentCell As BaseItem) As BaseItem
            Return Nothing
        End Function

        ''' <summary>
        ''' The child checks answer True for an item with no children, so a leaf never blocks an
        ''' all-selected or all-empty test. AreAnyNestableChildrenSelected also returns True here.
        ''' </summary>
        Overridable Function AreAllNestableChildrenSelectedOrEmpty() As Boolean
            Return True
        End Function

        Overridable Function AreAllNestableChildrenSelected() As Boolean
            Return True
        End Function

        Overridable Function AreAnyNestableChildrenSelected() As Boolean
            Return True
        End Function

        Overridable Function AreAllChildrenEmpty(Optional ByVal ignoreTotalsHeadings As Boolean = False) As Boolean
            Return True
        End Function

        Overridable Function AreAllGENStartTagsSelected() As Boolean
            ' True unless this item is an unselected GEN: start tag; end tags and non-GEN tags
            ' never make the answer False.
            Return TagName.StartsWith("GEN:") = False OrElse IsStartTag = False OrElse Selected = True
        End Function

        ''' <summary>
        ''' The base answers True, so an item that does not override this counts as having visible
        ''' text.
        ''' </summary>
        Overridable Function IsThereNonWhitespaceText() As Boolean
            Return True
        End Function

        Overridable Function GetNumberOfChildren() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' Climbs ParentItem until an item overriding this returns a table; at the root the result
        ''' is Nothing. The row and cell finders below work the same way.
        ''' </summary>
        Overridable Function FindNearestTable() As NestedHTMLItem
            If IsNothing(ParentItem) Then
                Return Nothing
            Else
                Return ParentItem.FindNearestTable()
            End If
        End Function

        Overridable Function FindNearestRow() As NestedHTMLItem
            If IsNothing(ParentItem) Then
                Return Nothing
            Else
                Return ParentItem.FindNearestRow()
            End If
        End Function

        Overridable Function FindNearestCell() As NestedHTMLItem
            If IsNothing(ParentItem) Then
                Return Nothing
            Else
                Return ParentItem.FindNearestCell()
            End If
        End Function
#End Region

    End Class

#End Region

#Region "MarkerItem"

    ' A special item used to see where areas are that have been deleted.  These items
    ' should not be rendered in preview or layout mode.
    Private Class MarkerItem
        Inherits BaseItem

        ''' <summary>
        ''' Says what a marker stands for: a deleted region, an inserted region or a bookmark.
        ''' </summary>
        Enum MarkerType
            Deleted
            Inserted
            Bookmark
        End Enum

        Private _type As MarkerType

        Public Sub New(ByVal editor As HTMLEditor, ByVal parentItem As BaseItem, _
                       ByVal ID As String, ByVal type As MarkerType)
            ' Every marker carries the fixed tag name "MARKER", so tag-name searches can tell it
            ' apart from real elements.
            MyBase.New(editor, parentItem, "MARKER", ID)
            Me.Type = type
        End Sub

        Public Property Type() As MarkerType
            Get
                Return _type
            End Get
            Set(ByVal Value As MarkerType)
                _type = Value
            End Set
        End Property

        ''' <summary>
        ''' Lets callers recognise markers without a type check.
        ''' </summary>
        Public Overrides ReadOnly Property IsMarker() As Boolean
            Get
                Return True
            End Get
        End Property

    End Class

#End Region


#Region "TextItem"

    ''' <summary>
    ''' A run of literal text in the tree, stored with the fixed tag name "TEXT".
    ''' </summary>
    Private Class TextItem
        Inherits BaseItem

        ''' <summary>
        ''' Set only by the constructor; the Text property exposes it read-only.
        ''' </summary>
        Private _text As String

        Public Sub New(ByVal editor As HTMLEditor, ByVal parentItem As BaseItem, _
                    ByVal ID As String, ByVal text As String)
            MyBase.New(editor, parentItem, "TEXT", ID)
            _text = text
        End Sub

        Public ReadOnly Property Text() As String
            Get
                Return _text
            End Get
        End Property

        Public Overrides ReadOnly Property IsText() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Reports whether the text holds nothing but spaces, CR, LF, vertical tabs and tabs, and
        ''' also SpecialNBSP when treatNbspAsWhitespace is True. For example, two spaces and a CRLF
        ''' reduce to "" and give True, while "a " reduces to "a" and gives False. Empty text also
        ''' gives True.
        ''' </summary>
        Public Overrides ReadOnly Property IsWhiteSpace(Optional ByVal treatNbspAsWhitespace As Object = True) As Boolean
            Get
                ' Build the string without spaces, linefeeds, etc.
                Dim temp As String = _text
                temp = temp.Replace(" ", "")
                temp = temp.Replace(ControlChars.Cr, "")
                temp = temp.Replace(ControlChars.Lf, "")
                temp = temp.Replace(ControlChars.VerticalTab, "")
                temp = temp.Replace(ControlChars.Tab, "")

                ' Remove &nbsp; also.  Actually it's a special character that we'll convert later.
                If CBool(treatNbspAsWhitespace) = True Then
                    ' The parameter is typed Object, so CBool converts it; passing something that
                    ' cannot convert to Boolean throws here.
                    temp = temp.Replace(SpecialNBSP, "")
                    temp = temp.Replace(SpecialNBSP, "")
                End If
                Return temp.Length = 0
            End Get
        End Property

        ' This may be overridden for classes that know how to render themselves as HTML preview
        Overrides Sub AppendLayoutHTML(ByRef builder As Text.StringBuilder, _
                    Optional ByVal IDToOverride As String = "", _
                    Optional ByRef HTMLToOverride As String = "")
            ' The flag is set before writing so the item is marked as appended whichever branch
            ' runs.
            AppendedLayoutHTML = True
            ' When the caller names this item's ID, the supplied HTML replaces the stored text for
            ' this one rendering only; _text itself stays unchanged.
            If ID = IDToOverride Then
                builder.Append(HTMLToOverride)
            Else
                builder.Append(_text)
            End If
        End Sub

        ' Append the preview HTML for this element to the given string builder.
        Overrides Sub AppendPreviewHTML(ByRef builder As Text.StringBuilder)
            ' Ignore exceptions since this could be called during the background sessionization.
            Try
                Dim whiteSpace As Boolean

                If IsTagHidden() = True Then
                    Exit Sub
                End If
                '<we need this only for the debugger to return the value>
                whiteSpace = Me.IsWhiteSpace
                AppendLayoutHTML(builder)
            Catch ex As Exception
                Editor.HandleException(ex)
            End Try
        End Sub

    End Class

#End Region


#Region "HTMLItem"

    Partial Public Class HTMLItem
        Inherits BaseItem

        ''' <summary>
        ''' Semicolon-delimited so a lookup can search for ";" + name + ";" and match whole tag
        ''' names only; for example ";T;" cannot match inside ";TD;".
        ''' </summary>
        Public Const IDableTags As String = ";TD;TH;TR;TABLE;"

        ''' <summary>
        ''' Set only by the constructor.
        ''' </summary>
        Private _isStartTag As Boolean
        ''' <summary>
        ''' The tag's raw markup as stored after the constructor's consolidation step.
        ''' </summary>
        Private _tagHTML As String
        Private _tagPreviewHTML As String
        Private _tagGENPreviewHTML As String
        Private _attributes As Hashtable

        Public Overrides ReadOnly Property IsStartTag() As Boolean
            Get
                Return _isStartTag
            End Get
        End Property

        ''' <summary>
        ''' Builds a tag item from its raw markup. Tags whose names are listed in TagsToConsolidate
        ''' are first rewritten into self-closing form. IDs are then updated, but only when markup
        ''' exists.
        ''' </summary>
        Public Sub New(ByVal editor As HTMLEditor, ByVal parentItem As BaseItem, _
                       ByVal ID As String, ByVal tagName As String, _
                       ByVal isStartTag As Boolean, ByVal tagHTML As String)
            MyBase.New(editor, parentItem, tagName, ID)

            _attributes = Nothing

            Dim setIsStartTag As Boolean = True

            ' For example, <ns:TAG a="1"> has no slash, so " /" is inserted before the last ">"
            ' and it becomes <ns:TAG a="1" />. In <ns:TAG a="1"/> the slash lies after the last
            ' quote, so the text is left as it is. A slash that appears only inside a quoted value
            ' sits before the last quote, so it does not stop the insertion.
            If TagsToConsolidate.IndexOf(";" + tagName + ";") >= 0 Then
                'consolidate the tag in the following form "<namespace:TAG />"
                Dim closingBracket As Int32 = tagHTML.LastIndexOf(">")
                Dim slash As Int32 = tagHTML.LastIndexOf("/")
                Dim quote As Int32 = tagHTML.LastIndexOf("""")

                ' Markup without any ">" is left as it is.
                If closingBracket >= 0 Then
                    If slash <= 0 OrElse slash <= quote Then
                        tagHTML = tagHTML.Substring(0, closingBracket) + " /" + _
                                  tagHTML.Substring(closingBracket)
                    End If
                End If
            End If

            _tagHTML = tagHTML
            ' setIsStartTag is always True at this point, so the caller's isStartTag is always
            ' stored.
            If setIsStartTag Then _isStartTag = isStartTag

            _attributes = Nothing
            ' Empty markup returns here, before UpdateIDAttributes runs and before
            ' _tagGENPreviewHTML is set.
            If _tagHTML = "" Then Exit Sub

            UpdateIDAttributes()
            _tagGENPreviewHTML = ""
        End Sub

#Region "Layout information (works now for any element even if it's within color nodes)"

        ' Disables an attribute within a tag by just prefixing the attribute name with a string.
        Private Sub DisableAttribute(ByRef HTML As String, ByRef upperHTML As String, _
            ByVal attribute As String)

            Dim attributeIndex As Integer

            ' Adding "=" makes the search match an attribute assignment, not a name that merely
            ' starts the same way. For example, "ONDRAG=" does not match inside "ONDRAGEND=".
            attribute = attribute + "="
            ' The search runs on the upper-case copy so the match ignores case, and the returned
            ' index is valid in HTML because both strings have the same layout.
            attributeIndex = upperHTML.IndexOf(attribute)
            If attributeIndex < 0 Then
                Exit Sub
            End If

            ' Disable the first instance of this attribute
            upperHTML = upperHTML.Substring(0, attributeIndex) + "IGNORE" + _
                        upperHTML.Substring(attributeIndex)
            ' Both strings receive the same prefix at the same index so they stay aligned for
            ' later calls. For example, <a onclick="x"> becomes <a IGNOREonclick="x">. Only the
            ' first occurrence changes.
            HTML = HTML.Substring(0, attributeIndex) + "IGNORE" + _
                        HTML.Substring(attributeIndex)
        End Sub

        ''' <summary>
        ''' Strips every &lt;% ... %&gt; block from HTML in place. For example, &lt;td
        ''' &lt;%=x%&gt;&gt; becomes &lt;td &gt;. When the text starts with "&lt;%", the whole
        ''' string is cleared instead. An opening "&lt;%" with no later "%&gt;" stops the loop and
        ''' leaves the rest of the text as it is.
        ''' </summary>
        Private Sub RemoveServerSideTags(ByRef HTML As String)
            ' Remove server-side tags.  This REALLY should be fixed.  We could potentially
            ' remove tags inside quotes and the taskwizard queries theoretically should have been
            ' transformed into GEN tags long ago.  But since those queries are now emitted
            ' in XSLT within a comment, it's virtually impossible to detect.  So, we just do
            ' lame things to remove the tags.
            Dim startTagIndex As Integer
            Dim endTagIndex As Integer

            ' look for the first occurance of the web server tag start
            startTagIndex = HTML.IndexOf("<%")

            If startTagIndex = 0 Then
                HTML = ""
            Else
                startTagIndex = HTML.IndexOf("<%")

                While startTagIndex >= 0
                    endTagIndex = HTML.IndexOf("%>", startTagIndex)
                    ' if No end-tag found bail out
                    If endTagIndex < 0 Then
                        Exit While
                    End If

                    ' hack server side tag out of HTML
                    HTML = HTML.Substring(0, startTagIndex) + HTML.Substring(endTagIndex + 2)
                    ' The search restarts from the beginning because the removal shifts every
                    ' later index.
                    startTagIndex = HTML.IndexOf("<%")
                End While
            End If
        End Sub

        ' Removes a particular tag
        Private Sub RemoveTag(ByRef HTML As String, ByRef upperHTML As String, ByVal tag As String)

            ' Removes every occurrence of a tag's opening markup, from the tag prefix up to the
            ' next ">", from both strings at once. The tag argument must be upper case because
            ' matching is done on upperHTML. For example, tag "<GEN:LABEL" turns <gen:label
            ' x>Name</gen:label> into Name</gen:label>. The "</GEN:LABEL" prefix needs its own
            ' call because "<GEN:LABEL" does not match it.
            Try
                Dim tagIndex As Integer
                Dim preTagHTML As String
                Dim preTagUpperHTML As String
                Dim postTagHTML As String
                Dim postTagUpperHTML As String

                ' Loop through and remove all instances of the tag
                tagIndex = upperHTML.IndexOf(tag)

                Do While tagIndex >= 0
                    ' Look for the first close bracket
                    Dim tagEndIndex As Integer = upperHTML.IndexOf(">", tagIndex + tag.Length)
                    ' Stops at the first occurrence with no closing ">"; earlier removals are kept
                    ' and later occurrences stay.
                    If (tagEndIndex < 0) Then
                        ' The tag is broken, don't bother with it.
                        Exit Sub
                    End If

                    preTagHTML = ""
                    preTagUpperHTML = ""
                    postTagHTML = ""
                    postTagUpperHTML = ""

                    If tagIndex > 0 Then
                        preTagHTML = HTML.Substring(0, tagIndex)
                        preTagUpperHTML = upperHTML.Substring(0, tagIndex)
                    End If
                    ' When ">" is the last character, nothing follows the tag and the post parts
                    ' stay empty.
                    If tagEndIndex + 1 < HTML.Length Then
                        postTagHTML = HTML.Substring(tagEndIndex + 1)
                        postTagUpperHTML = upperHTML.Substring(tagEndIndex + 1)
                    End If

                    ' Remove the start tag from the HTML
                    upperHTML = preTagUpperHTML + postTagUpperHTML
                    HTML = preTagHTML + postTagHTML

                    tagIndex = upperHTML.IndexOf(tag)
                Loop
            Catch ex As Exception
            End Try
        End Sub

        '<this function removes the path for the compositor's Layout attribute and 
        '  prepends the path of the designer to this as all compositors lie in the
        'subpages directory>
        Public Function GetMenuPath() As String
            ' Resolves the file path of the menu named by this tag's compositor. The path comes
            ' from the compositor's Layout attribute when the compositor exists and has one;
            ' otherwise it is empty.
            Dim compositorName As String
            Dim compositor As ComponentAttributeGroup
            Dim menuLocation As String

            compositorName = Me("NAME")
            compositor = Nothing
            menuLocation = ""
            'populate the menu locations only if we have a bound component for the given tag name
            If Editor.ComponentBinding.IsCompositorExisting(compositorName) Then
                compositor = PagePropertiesPageUtils.GetCompositor(Editor.ComponentBinding, Me("NAME"))
                If Not IsNothing(compositor) Then
                    If compositor.IsAttributePresent("Layout") Then
                        menuLocation = compositor.GetAttribute("Layout")
                    End If
                End If
            End If
            'paths in the compositor menu are specified relative to the application directory
            '<if the path of the designer is in the application directory get the absolute 
            'path by simple manipulation of strings>
            If menuLocation.StartsWith("..\") Then
                menuLocation = menuLocation.Substring(3)
                menuLocation = ApplicationFunctions.GetApplicationDirectory + "\" + menuLocation
            Else
                '<paths are relative to the application directory>
                Dim slashIndex As Integer = Editor.FullFilePath.LastIndexOf("\")

                If slashIndex >= 0 Then
                    menuLocation = Editor.FullFilePath.Substring(0, slashIndex) + _
                                    "\" + menuLocation
                End If
            End If
            'replace "/" with "\"
            menuLocation = menuLocation.Replace("/", "\")
            Return menuLocation
        End Function

        ''' <summary>
        ''' Produces preview-ready tag markup in a fixed order: server-side blocks first, then GEN
        ''' label and field-value tags, BODY, HEAD and external LINK tags, and finally onxxx event
        ''' attributes. Each removal updates tagHTML and upperHTML together through ByRef, so every
        ''' later IndexOf test sees the current text.
        ''' </summary>
        Private Function PreprocessHTMLTag(ByVal tagHTML As String) As String
            Dim upperHTML As String = tagHTML.ToUpper(Globalization.CultureInfo.InvariantCulture)

            'Removed server-side tags first.
            RemoveServerSideTags(tagHTML)
            ' Recomputed because RemoveServerSideTags changed only tagHTML; an outdated upper-case
            ' copy would give wrong indices to RemoveTag and DisableAttribute.
            upperHTML = tagHTML.ToUpper(Globalization.CultureInfo.InvariantCulture)

            ' remove generator's tags since they mess up stuff in preview panel
            If upperHTML.IndexOf("GEN:") >= 0 Then

                ' remove the generator fieldvalue start tag
                RemoveTag(tagHTML, upperHTML, "<GEN:FIELDVALUE")
                ' Remove the gen fieldvalue end tag
                RemoveTag(tagHTML, upperHTML, "</GEN:FIELDVALUE")

                ' remove the generator fieldlabel start tag
                RemoveTag(tagHTML, upperHTML, "<GEN:LABEL")
                ' Remove the gen fieldlabel end tag
                RemoveTag(tagHTML, upperHTML, "</GEN:LABEL")
            End If

            ' remove BODY's tags since they mess up styles in preview pane
            If upperHTML.IndexOf("BODY") >= 0 Then
                RemoveTag(tagHTML, upperHTML, "<BODY")
                RemoveTag(tagHTML, upperHTML, "</BODY")
            End If

            ' removing the HEAD tag to prevent the editor from deleting the character codings.
            If upperHTML.IndexOf("HEAD") >= 0 Then
                RemoveTag(tagHTML, upperHTML, "<HEAD")
                RemoveTag(tagHTML, upperHTML, "</HEAD")
            End If

            ' removing the LINKS pointing to HTTP sites for all pages.
            If upperHTML.IndexOf("LINK") >= 0 AndAlso TagName = "LINK" AndAlso _
                Me("HREF").StartsWith("http:") = True Then
                RemoveTag(tagHTML, upperHTML, "<LINK")
                RemoveTag(tagHTML, upperHTML, "</LINK")
            End If

            ' Now disable any JavaScript onxxx attributes since they completely screw up the
            ' HTML editor, especially the onclick code.
            If upperHTML.IndexOf("ON") < 0 OrElse TagName.StartsWith("GEN:") OrElse _
                TagName.StartsWith("%") OrElse TagName.StartsWith("!") Then
                Return tagHTML
            End If

            ' Each group is scanned only when its three-letter prefix occurs somewhere in the
            ' text. This skips most lookups for tags without event attributes and has no effect on
            ' the result, because every name in a group starts with that prefix.
            If upperHTML.IndexOf("ONA") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONABORT")
                DisableAttribute(tagHTML, upperHTML, "ONACTIVATE")
                DisableAttribute(tagHTML, upperHTML, "ONAFTERPRINT")
                DisableAttribute(tagHTML, upperHTML, "ONAFTERUPDATE")
            End If
            If upperHTML.IndexOf("ONB") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONBEFOREACTIVATE")
                DisableAttribute(tagHTML, upperHTML, "ONBEFORECOPY")
                DisableAttribute(tagHTML, upperHTML, "ONBEFORECUT")
                DisableAttribute(tagHTML, upperHTML, "ONBEFOREDEACTIVATE")
                DisableAttribute(tagHTML, upperHTML, "ONBEFOREEDITFOCUS")
                DisableAttribute(tagHTML, upperHTML, "ONBEFOREPASTE")
                DisableAttribute(tagHTML, upperHTML, "ONBEFOREPRINT")
                DisableAttribute(tagHTML, upperHTML, "ONBEFOREUNLOAD")
                DisableAttribute(tagHTML, upperHTML, "ONBEFOREUPDATE")
                DisableAttribute(tagHTML, upperHTML, "ONBLUR")
                DisableAttribute(tagHTML, upperHTML, "ONBOUNCE")
            End If
            If upperHTML.IndexOf("ONC") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONCELLCHANGE")
                DisableAttribute(tagHTML, upperHTML, "ONCHANGE")
                DisableAttribute(tagHTML, upperHTML, "ONCLICK")
                DisableAttribute(tagHTML, upperHTML, "ONCONTEXTMENU")
                DisableAttribute(tagHTML, upperHTML, "ONCONTROLSELECT")
                DisableAttribute(tagHTML, upperHTML, "ONCOPY")
                DisableAttribute(tagHTML, upperHTML, "ONCUT")
            End If
            If upperHTML.IndexOf("OND") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONDATAAVAILABLE")
                DisableAttribute(tagHTML, upperHTML, "ONDATACHANGED")
                DisableAttribute(tagHTML, upperHTML, "ONDATASETCOMPLETE")
                DisableAttribute(tagHTML, upperHTML, "ONDBLCLICK")
                DisableAttribute(tagHTML, upperHTML, "ONDEACTIVATE")
                DisableAttribute(tagHTML, upperHTML, "ONDRAG")
                DisableAttribute(tagHTML, upperHTML, "ONDRAGEND")
                DisableAttribute(tagHTML, upperHTML, "ONDRAGENTER")
                DisableAttribute(tagHTML, upperHTML, "ONDRAGLEAVE")
                DisableAttribute(tagHTML, upperHTML, "ONDRAGOVER")
                DisableAttribute(tagHTML, upperHTML, "ONDRAGSTART")
                DisableAttribute(tagHTML, upperHTML, "ONDROP")
            End If
            If upperHTML.IndexOf("ONE") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONERROR")
                DisableAttribute(tagHTML, upperHTML, "ONERRORUPDATE")
            End If
            If upperHTML.IndexOf("ONF") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONFILTERCHANGE")
                DisableAttribute(tagHTML, upperHTML, "ONFINISH")
                DisableAttribute(tagHTML, upperHTML, "ONFOCUS")
                DisableAttribute(tagHTML, upperHTML, "ONFOCUSIN")
                DisableAttribute(tagHTML, upperHTML, "ONFOCUSOUT")
            End If
            ' ONHELP and ONUNLOAD are checked unconditionally because they have no prefix group;
            ' each check costs a single IndexOf.
            DisableAttribute(tagHTML, upperHTML, "ONHELP")
            If upperHTML.IndexOf("ONK") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONKEYDOWN")
                DisableAttribute(tagHTML, upperHTML, "ONKEYPRESS")
                DisableAttribute(tagHTML, upperHTML, "ONKEYUP")
            End If
            If upperHTML.IndexOf("ONL") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONLAYOUTCOMPLETE")
                DisableAttribute(tagHTML, upperHTML, "ONLOAD")
                DisableAttribute(tagHTML, upperHTML, "ONLOSECAPTURE")
            End If
            If upperHTML.IndexOf("ONM") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONMOUSEDOWN")
                DisableAttribute(tagHTML, upperHTML, "ONMOUSEENTER")
                DisableAttribute(tagHTML, upperHTML, "ONMOUSELEAVE")
                DisableAttribute(tagHTML, upperHTML, "ONMOUSEMOVE")
                DisableAttribute(tagHTML, upperHTML, "ONMOUSEOUT")
                DisableAttribute(tagHTML, upperHTML, "ONMOUSEOVER")
                DisableAttribute(tagHTML, upperHTML, "ONMOUSEUP")
                DisableAttribute(tagHTML, upperHTML, "ONMOUSEWHEEL")
                DisableAttribute(tagHTML, upperHTML, "ONMOVE")
                DisableAttribute(tagHTML, upperHTML, "ONMOVEEND")
                DisableAttribute(tagHTML, upperHTML, "ONMOVESTART")
            End If
            If upperHTML.IndexOf("ONP") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONPASTE")
                DisableAttribute(tagHTML, upperHTML, "ONPROPERTYCHANGE")
            End If
            If upperHTML.IndexOf("ONR") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONREADYSTATECHANGE")
                DisableAttribute(tagHTML, upperHTML, "ONRESET")
                DisableAttribute(tagHTML, upperHTML, "ONRESIZE")
                DisableAttribute(tagHTML, upperHTML, "ONRESIZEEND")
                DisableAttribute(tagHTML, upperHTML, "ONRESIZESTART")
                DisableAttribute(tagHTML, upperHTML, "ONROWENTER")
                DisableAttribute(tagHTML, upperHTML, "ONROWEXIT")
                DisableAttribute(tagHTML, upperHTML, "ONROWDELETE")
                DisableAttribute(tagHTML, upperHTML, "ONROWINSERTED")
            End If
            If upperHTML.IndexOf("ONS") >= 0 Then
                DisableAttribute(tagHTML, upperHTML, "ONSCROLL")
                DisableAttribute(tagHTML, upperHTML, "ONSELECTIONCHANGE")
                DisableAttribute(tagHTML, upperHTML, "ONSELECTSTART")
                DisableAttribute(tagHTML, upperHTML, "ONSTART")
                DisableAttribute(tagHTML, upperHTML, "ONSTOP")
                DisableAttribute(tagHTML, upperHTML, "ONSUBMIT")
            End If
            DisableAttribute(tagHTML, upperHTML, "ONUNLOAD")

            Return tagHTML
        End Function

#End Region

    End Class


#End Region


End Class

End Namespace
