' Holds the document state of the HTML design editor: the markup as text and as a char array, the
' item tree under RootItem with its id index ItemsById, the selection, and the drag, drop and
' framed-page fields. ResetDocument clears this state and creates a fresh root container.
' LoadSourceFile or ReparseSource then fill SourceHtml and SourceChars, and the parser walks
' SourceChars from Position through ParseNextItem. In the other direction, RenderHtml writes the
' tree back to text, and UpdateAspxCodeFile stores that text as SourceHtml. The Shared fields,
' such as the tip switches, SelectionCount and IsEvenPass, are common to every editor instance.
Imports System.Text
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports BaseClasses.Utils
Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions

Namespace DesignerUI.Editing

Partial Friend Class HtmlEditor
    Implements EditorBase

    ''' <summary>
    ''' Status-bar tip texts. ShowTip shows at most one of them per call, and each is gated by its
    ''' Shared Show… flag below.
    ''' </summary>
    Friend Const TipEnterToEdit As String = "Tip: press Enter to edit this panel, Alt+Enter to edit this item's properties, or right-click for more options."
    Friend Const TipMoveWithAlt As String = "Tip: you can move this item by holding the Alt key down while pressing the cursor keys."
    Friend Const TipUndoRedo As String = "Tip: you can undo and redo your changes with the toolbar's blue button."
    Friend Const TipDragDrop As String = "Tip: single items can be moved around faster by dragging and dropping with the mouse."
    Friend Const TipMultiSelect As String = "Tip: multiple items can be selected faster by ctrl-clicking."
    Friend Const TipTableSelect As String = "Tip: a rectangle of table cells can be selected faster by clicking the topmost cell and then shift-clicking the bottommost."
    Friend Const TipDragCancel As String = "Tip: you can drag and drop this item with the mouse (Esc key to Cancel.)"
    ''' <summary>
    ''' Initial character capacity of the StringBuilder that RenderHtml writes the whole tree into.
    ''' </summary>
    Friend Const InitialBufferSize As Integer = 50000
    ''' <summary>
    ''' First value NextSequence hands out after ResetSequence. The root container created in
    ''' ResetDocument takes it, so its id is "ISD1000000000" and the counter moves on to 1000000001.
    ''' </summary>
    Friend Const SequenceStart As Integer = 1000000000
    ''' <summary>
    ''' Generated tag names with a semicolon on both ends, so that a lookup of ";" &amp; tag &amp;
    ''' ";" matches only whole names. ";GEN:IMAGE;" is found, while a bare "GEN:IMAGE" would also
    ''' hit inside ";GEN:IMAGEBUTTON;". TagItem's constructor searches this list case-insensitively.
    ''' </summary>
    Friend Const GeneratedTagList As String = ";GEN:FIELDLABEL;GEN:FIELDVALUE;GEN:BUTTON;GEN:LINKBUTTON;GEN:IMAGEBUTTON;GEN:PUSHBUTTON;GEN:FIELDSTATISTIC;GEN:FIELDFILTER;GEN:DATEFILTER;GEN:SEARCHFILTER;GEN:TEMPLATE;GEN:IMAGE;GEN:HEADER;GEN:FOOTER;GEN:MENU;GEN:PAGINGCONTROL;GEN:TEXT;GEN:PAGINATION;GEN:HTML;GEN:CATEGORYFILTER;GEN:INSERT;GEN:SELECTION;GEN:LITERAL;GEN:USE;GEN:LABEL;GEN:HYPERLINK;"
    ''' <summary>
    ''' Value UpdateChecksum writes in place of a computed checksum. Once it is stored, every later
    ''' call keeps it.
    ''' </summary>
    Friend Const CustomizedMarker As String = "CUSTOMIZED"

    Friend Const NbspEntity As String = "&nbsp;"
    Friend Const BrTag As String = "<Br>"

    Friend Shared UsedNames As Hashtable
    Friend Shared ReservedNames As Hashtable

    Friend Const LabelFrom As String = "From"
    Friend Const LabelTo As String = "To"
    Friend Const LabelText As String = "Text"

#Region "Fields"

    '   FRAMED PAGE
    Friend BodyHtml As String
    ''' <summary>
    ''' HeaderHtml, BodyHtml and FooterHtml are set by SetContent (Nothing becomes "") or by the
    ''' UpdateFile…To methods. ResetDocument always clears the header, but clears body and footer
    ''' only when asked to.
    ''' </summary>
    Friend HeaderHtml As String
    Friend FooterHtml As String

    ''' <summary>
    ''' Preview control whose ReloadPreview runs first in CommitChanges. It may be Nothing, and
    ''' CommitChanges then skips the reload.
    ''' </summary>
    Friend Browser As HtmlPreviewControl = Nothing
    ''' <summary>
    ''' Path of the loaded file. ReparseSource saves it and restores it around ResetDocument, which
    ''' would otherwise blank it.
    ''' </summary>
    Friend FilePath2 As String = ""
    Friend IsLoadedFlag As Boolean = False
    ''' <summary>
    ''' Current page markup. LoadSourceFile and ReparseSource set it and copy it into SourceChars.
    ''' UpdateAspxCodeFile replaces it with the freshly rendered tree.
    ''' </summary>
    Friend SourceHtml As String = ""
    ''' <summary>
    ''' Char copy of SourceHtml that the parser reads at index Position. It must be refreshed
    ''' whenever SourceHtml is reassigned before parsing, as ReparseSource and LoadSourceFile do.
    ''' </summary>
    Friend SourceChars() As Char = New Char() {}
    ''' <summary>
    ''' Parser cursor into SourceChars. ResetDocument sets it back to 0.
    ''' </summary>
    Friend Position As Integer = 0
    ''' <summary>
    ''' One-shot hint flags. ShowTip clears PendingMoveHint or PendingDragHint when it shows the
    ''' matching tip.
    ''' </summary>
    Friend PendingDragHint As Boolean = False
    Friend PendingMoveHint As Boolean = False
    Friend SuppressDragHint As Boolean = False

    '   PAGE
    Friend ElementLookupCache As RecordSet = Nothing
    ''' <summary>
    ''' Next id number. NextSequence returns it and then increments it.
    ''' </summary>
    Friend SequenceCounter As Long = SequenceStart

    'ROOT TREE
    Friend RootItem As ContainerItem = Nothing
    ''' <summary>
    ''' Items keyed by id, rebuilt from the tree by RebuildItemIndex. CommitChanges and
    ''' ActivateAllItems iterate over this table, so an item that is not indexed is skipped by both.
    ''' </summary>
    Friend ItemsById As Hashtable = Nothing
    Friend ItemCounter As Integer = 0
    Friend SelectedItem As EditorItem = Nothing
    Friend FocusedItem As EditorItem = Nothing
    Friend IsReadyFlag As Boolean = False
    Friend IsEditableFlag As Boolean = True
    Friend IsDirtyFlag As Boolean = False
    Friend IsReadOnlyFlag As Boolean = False
    Friend ModifiedFlag As Boolean = False
    ''' <summary>
    ''' Component definition. SetContent replaces it, and UpdateChecksum stores the "CheckSum"
    ''' self-attribute in it.
    ''' </summary>
    Friend Definition As ComponentDefinition = Nothing
    Friend ItemPrefix As String = ""
    Friend ItemSuffix As String = ""
    Friend SectionPrefix As String = ""
    Friend SectionSuffix As String = ""
    Friend StartMarker As String = ""
    Friend EndMarker As String = ""
    Friend LastTagName As String = ""
    Friend LastAttributeName As String = ""
    Friend LastTextValue As String = ""
    Friend IsInitialized As Boolean = False
    Friend IsRefreshing As Boolean = False
    Friend IsPasting As Boolean = False
    Friend IsInserting As Boolean = False
    Friend IsCutting As Boolean = False
    Friend IsDragging As Boolean = False
    Friend IsResizing As Boolean = False
    Friend IsSetupPending As Boolean = False
    Friend IsFocusEnabled As Boolean = True
    Friend IsSelectionRectangle As Boolean = False
    Friend IsTextEdit As Boolean = False
    Friend SavedCursor As Cursor = Cursor.Current
    Friend NeedsRefresh As Boolean = False
    Friend IsDraggable As Boolean = False
    Friend DropPendingFlag As Boolean = False
    Friend SkipSave As Boolean = False
    Friend CurrentStep As String = ""
    Friend PreviousStep As String = ""
    Friend DropTargetId As String = Nothing
    Friend DropDirectionValue As DragDirection = DragDirection.Below
    Friend IsDropHandled As Boolean = False
    Friend LastIndex As Integer = -1
    Friend IsSelectingRow As Boolean = False
    Friend IsTableChanged As Boolean = False
    Friend LastWriteTime As DateTime = DateTime.Now
    ''' <summary>
    ''' Read by ShouldDeleteEmptyRowsAndColumns. After a prompt, the answer is stored back here, so
    ''' the user is asked only once until ResetDocument sets DoNotDelete again.
    ''' </summary>
    Friend DeleteEmptyRule As DeleteEmptyStatus = DeleteEmptyStatus.DoNotDelete
    Friend RightToLeftFlag As Boolean = False
    Friend ChangeCount As Integer = 0
    ''' <summary>
    ''' Client script block that declares the ISD-prefixed JavaScript globals, each with a starting
    ''' value. The declarations are wrapped in an HTML comment inside the script tag.
    ''' </summary>
    Friend Shared ReadOnly ClientScriptBlock As String = "<script language=""JavaScript"">" & vbCrLf & _
        "<!--" & vbCrLf & _
        "var ISDEditingAllowed = false;" & vbCrLf & _
        "var ISDRightToLeft = false;" & vbCrLf & _
        "var ISDCursorLocation = ""CURSOR_LOCATION"";" & vbCrLf & _
        "var ISDMouseCursor = ""default"";" & vbCrLf & _
        "var ISDNewLocation = """";" & vbCrLf & _
        "var ISDMultipleSelect = 0;" & vbCrLf & _
        "var ISDMouseIsDown = false;" & vbCrLf & _
        "var ISDMouseIsDownItem = null;" & vbCrLf & _
        "var ISDReadyForMouseclicks = false;" & vbCrLf & _
        "var ISDLastLoveHandle = """";" & vbCrLf & _
        "var ISDMouseMovedNumber = 0;" & vbCrLf & _
        "var ISDInternalDragAndDrop = false;" & vbCrLf & _
        "var ISDReenableIt = null;" & vbCrLf & _
        "var ISDLastTimeoutID = 0;" & vbCrLf & _
        "var ISDClientX = 0;" & vbCrLf & _
        "var ISDClientY = 0;" & vbCrLf & _
        "var ISDLastClientX = 0;" & vbCrLf & _
        "var ISDLastClientY = 0;" & vbCrLf & _
        "//-->" & vbCrLf & _
        "</script>" & vbCrLf
    Friend IsUpdating As Boolean = False

    Friend Shared CachedMarkup As String = ""
    ''' <summary>
    ''' Finds opening tags that carry a double-quoted id attribute, matching the attribute name in
    ''' any case and capturing its value in the group "idname"; for &lt;span id="lbl1"&gt; the group
    ''' is lbl1. At least one character must come between the tag name and id, and single-quoted or
    ''' unquoted values do not match.
    ''' </summary>
    Friend Shared IdAttributePattern As Regex = New Regex("<\s*\w+[^>]+[iI][dD]\s*=\s*""(?<idname>[^""]+)""[^>]*>")
    ''' <summary>
    ''' Same shape as IdAttributePattern, but for a double-quoted name attribute. The value is
    ''' captured under the same group name, "idname".
    ''' </summary>
    Friend Shared NameAttributePattern As Regex = New Regex("<\s*\w+[^>]+[nN][aA][mM][eE]\s*=\s*""(?<idname>[^""]+)""[^>]*>")
    Friend Shared ToolBoxControlName As String = "ToolBoxControl"
    ''' <summary>
    ''' Tip switches consulted by ShowTip. Because they are Shared, they apply to every editor
    ''' instance.
    ''' </summary>
    Friend Shared ShowSpareTip As Boolean = False
    Friend Shared ShowAltMoveTip As Boolean = True
    Friend Shared ShowEditTip As Boolean = True
    Friend Shared ShowTableTip As Boolean = False
    Friend Shared ShowMultiSelectTip As Boolean = True
    Friend Shared ShowDragTip As Boolean = True
    Friend Shared ShowUndoTip As Boolean = True
    ''' <summary>
    ''' Shared selection count, reset by ResetDocument. ShowTip offers the multi-select or
    ''' table-select tip once it reaches 3.
    ''' </summary>
    Friend Shared SelectionCount As Integer = 0
    Friend Shared IsTraceEnabled As Boolean = False
    Friend Shared ScratchText As String = ""
    ''' <summary>
    ''' Flipped on every ResetDocument, so it alternates from one document load to the next across
    ''' all instances.
    ''' </summary>
    Friend Shared IsEvenPass As Boolean = True
#End Region

    '   FRAMED PAGE
#Region "public Fields"

    Friend Property FramedPageBodyFile() As String
        Get
            Return BodyHtml
        End Get
        Set(ByVal Value As String)
            BodyHtml = Value
        End Set
    End Property

    Private Property FramedPageHeaderFile() As String
        Get
            Return HeaderHtml
        End Get
        Set(ByVal Value As String)
            HeaderHtml = Value
        End Set
    End Property

    Friend Property Footer() As String
        Get
            Return FooterHtml
        End Get
        Set(ByVal Value As String)
            FooterHtml = Value
        End Set
    End Property

    Friend ReadOnly Property AspxCodeFile() As String
        Get
            Return SourceHtml
        End Get
    End Property
#End Region

    '   PAGE
#Region "public Properties"

    Friend Sub MarkNeedsRefresh()
        NeedsRefresh = True
    End Sub

    Private Property DropPending() As Boolean
        Get
            Return DropPendingFlag
        End Get
        Set(ByVal Value As Boolean)
            DropPendingFlag = Value
        End Set
    End Property

    Private Property EmptyCleanupStatus() As DeleteEmptyStatus
        Get
            Return DeleteEmptyRule
        End Get
        Set(ByVal Value As DeleteEmptyStatus)
            DeleteEmptyRule = Value
        End Set
    End Property

    ''' <summary>
    ''' If EmptyCleanupStatus = DeleteEmptyStatus.DeleteWithPrompting, prompt the user
    '''  for whether to delete empty rows/columns.
    ''' </summary>
    Private ReadOnly Property ShouldDeleteEmptyRowsAndColumns() As Boolean
        Get
            ' Delete and DoNotDelete answer directly. DeleteWithPrompting asks once and rewrites
            ' DeleteEmptyRule to the chosen fixed value, so the next read returns that answer
            ' without a dialog.
            Select Case DeleteEmptyRule
                Case DeleteEmptyStatus.Delete
                    Return True
                Case DeleteEmptyStatus.DoNotDelete
                    Return False
                Case DeleteEmptyStatus.DeleteWithPrompting
                    Dim message As DialogResult = _
                        MessageBox.Show("Would you like to delete the empty table row(s) or column(s) after the objects are moved?", _
                                        "Confirm Table Cell Cleanup", _
                                        MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Warning)

                    If message = DialogResult.Yes Then
                        DeleteEmptyRule = DeleteEmptyStatus.Delete
                        Return True
                    Else
                        DeleteEmptyRule = DeleteEmptyStatus.DoNotDelete
                        Return False
                    End If
            End Select

            ' Reached only for a value outside the three enum members.
            Return False
        End Get
    End Property

    Friend WriteOnly Property SetupPending() As Boolean
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Friend Enum DeleteEmptyStatus
        DoNotDelete
        DeleteWithPrompting
        Delete
    End Enum

    Friend Enum DragDirection
        Above
        Below
        Right
    End Enum

#End Region
    ''' <summary>
    ''' Records the name upper-cased with the invariant culture, so the Contains checks in GetNewID
    ''' ignore case: registering "Button1" also blocks "BUTTON1".
    ''' </summary>
    Private Shared Sub RegisterElement(ByVal elementName As String, ByRef Elements As Hashtable)
        Elements(StringUtils.InvariantUCase(elementName)) = 1
    End Sub

    ''' <summary>
    ''' Returns rootName if it is free, otherwise the first rootName &amp; n with n counting up from
    ''' number + 1. The result is not registered here. Example with "BUTTON" and "BUTTON1" taken:
    ''' GetNewID(0, "Button", t) tries Button, then Button1, and returns Button2.
    ''' </summary>
    Private Shared Function GetNewID(ByVal number As Integer, ByVal rootName As String, ByRef Elements As Hashtable, Optional ByVal newName As String = "") As String
        If newName = "" Then
            newName = rootName
        End If
        If Elements.Contains(StringUtils.InvariantUCase(newName)) Then
            number = number + 1
            ' Each recursive call carries the incremented number, so the suffix keeps growing
            ' instead of restarting. A run of taken names costs one recursion level per name.
            newName = GetNewID(number, rootName, Elements, rootName & number)
        End If
        Return newName
    End Function

    '   PAGE
#Region "private Methods"

    ''' <summary>
    ''' Stores the rendered tree as SourceHtml only once the editor is ready. The source is left
    ''' untouched when rendering failed or produced the same text.
    ''' </summary>
    Private Sub UpdateAspxCodeFile()
        If Not Me.IsReady Then
            Return
        End If
        Dim newText As String = Me.RenderHtml()
        ' RenderHtml returns Boolean.FalseString ("False") when WriteHtml throws, and it has
        ' already reported the exception by then.
        If newText = Boolean.FalseString Then
            'rendering failed.. keep the current source
            Return
        End If
        If newText = SourceHtml Then
            'nothing changed.. no need to do anything.. really!
            Return
        End If
        SourceHtml = newText

    End Sub

    ''' <summary>
    ''' Accepts only an existing file and stores the result of DesignerUtilities.ToDisplayPath for
    ''' it, not the raw path. Nothing or a missing file leaves BodyHtml as it was and returns False.
    ''' </summary>
    Private Function UpdateFileBodyTo(ByVal BodyFileToSav As String) As Boolean
        If Not IsNothing(BodyFileToSav) Then
            If System.IO.File.Exists(BodyFileToSav) Then

                BodyHtml = DesignerUtilities.ToDisplayPath(BodyFileToSav)
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same rule as UpdateFileBodyTo, applied to FooterHtml.
    ''' </summary>
    Private Function UpdateFileFooterTo(ByVal FooterFileToSav As String) As Boolean
        If Not IsNothing(FooterFileToSav) Then
            If System.IO.File.Exists(FooterFileToSav) Then

                FooterHtml = DesignerUtilities.ToDisplayPath(FooterFileToSav)
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same rule as UpdateFileBodyTo, applied to HeaderHtml.
    ''' </summary>
    Private Function UpdateFileHeaderTo(ByVal HeaderFileToSav As String) As Boolean
        If Not IsNothing(HeaderFileToSav) Then
            If System.IO.File.Exists(HeaderFileToSav) Then

                HeaderHtml = DesignerUtilities.ToDisplayPath(HeaderFileToSav)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Maps a page file to its markup file. For an existing path containing ".html" in any case,
    ''' the first occurrence is cut out and ".aspx" and then ".ascx" are tried in its place:
    ''' "C:\site\Orders.html" gives "C:\site\Orders.aspx" if that file exists. A path already ending
    ''' in ".aspx" or ".ascx" (case-sensitive test) is returned unchanged. Any other path, a missing
    ''' file or Nothing gives "".
    ''' </summary>
    Private Function BodyFromCodeFile(ByVal bodyFile As String) As String
        Dim result As String = ""

        If Not IsNothing(bodyFile) Then
            If System.IO.File.Exists(bodyFile) Then

                Dim strBodyExt As String = ".html"
                Dim strCodeExt As String = ".aspx"
                Dim strCodeExtAlt As String = ".ascx"

                Dim nPos As Integer = -1

                nPos = StringUtils.InvariantUCase(bodyFile).IndexOf(StringUtils.InvariantUCase(strBodyExt), StringComparison.InvariantCulture)
                If nPos >= 0 Then
                    result = bodyFile.Remove(nPos, strBodyExt.Length)
                    If System.IO.File.Exists(result + strCodeExt) Then
                        result = result + strCodeExt
                    ElseIf System.IO.File.Exists(result + strCodeExtAlt) Then
                        result = result + strCodeExtAlt
                    Else
                        result = ""
                    End If
                ElseIf (bodyFile.EndsWith(strCodeExt)) Then
                    result = bodyFile
                ElseIf (bodyFile.EndsWith(strCodeExtAlt)) Then
                    result = bodyFile
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Builds the code-behind name beside a page file. The first ".html" is cut out and ".aspx.vb"
    ''' or ".aspx.cs" is appended according to the application's code language, so "Orders.html"
    ''' becomes "Orders.aspx.vb" for VB. With any other language only the stem remains. A name
    ''' without ".html", or a missing file, gives "".
    ''' </summary>
    Private Function CodeBehindFromBodyFile(ByVal bodyFile As String) As String
        Dim result As String = ""

        If Not IsNothing(bodyFile) Then
            If System.IO.File.Exists(bodyFile) Then

                Dim strBodyExt As String = ".html"
                Dim strCodeBehindExt As String = ""

                Select Case AppInfoSettings.Current.GetCodeLanguageFromString()
                    Case System.Management.CodeLanguage.VB
                        strCodeBehindExt = ".aspx.vb"
                    Case System.Management.CodeLanguage.CSharp
                        strCodeBehindExt = ".aspx.cs"
                End Select

                Dim nPos As Integer = -1

                nPos = StringUtils.InvariantUCase(bodyFile).IndexOf(StringUtils.InvariantUCase(strBodyExt), StringComparison.InvariantCulture)
                If nPos >= 0 Then
                    result = bodyFile.Remove(nPos, strBodyExt.Length)
                    result = result + strCodeBehindExt
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Nothing or a missing body file gives "". Otherwise the derived code-behind name is passed
    ''' through DesignerContext.GetTargetControlsPath.
    ''' </summary>
    Private Function ResolveCodeBehindFile(ByVal bodyFile As String) As String
        Dim result As String = ""
        If IsNothing(bodyFile) Then
            Return result
        End If

        If System.IO.File.Exists(bodyFile) Then
            result = DesignerContext.GetTargetControlsPath(CodeBehindFromBodyFile(bodyFile))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Opens the file through ReactivateFile with a Nothing preview control, not editable and not
    ''' selectable, using the same argument order as the first constructor.
    ''' </summary>
    Friend Sub LoadIntoBrowser(ByVal fullFilePath As String, ByRef browserControl As AxSHDocVw.AxWebBrowser)
        Dim previewControl As HtmlPreviewControl = Nothing
        Me.ReactivateFile(fullFilePath, previewControl, False, False, True, True, False)
    End Sub
#End Region


    ''' <summary>
    ''' Reparses content first and only then assigns the framed-page names, because ReparseSource
    ''' runs ResetDocument, which clears HeaderHtml. Nothing content returns False before anything
    ''' changes, and Nothing file names become "". The definition passed in replaces the current
    ''' one.
    ''' </summary>
    Friend Function SetContent(ByVal content As String, ByVal FramedHeaderFile As String, ByVal FramedBodyFile As String, ByVal FramedFooterFile As String, ByVal newDefinition As ComponentDefinition) As Boolean
        If Not content Is Nothing Then
            ReparseSource(content)
        Else
            Return False
        End If
        If Not FramedHeaderFile Is Nothing Then
            HeaderHtml = FramedHeaderFile
        Else
            HeaderHtml = ""
        End If
        If Not FramedBodyFile Is Nothing Then
            BodyHtml = FramedBodyFile
        Else
            BodyHtml = ""
        End If
        If Not FramedFooterFile Is Nothing Then
            FooterHtml = FramedFooterFile
        Else
            FooterHtml = ""
        End If

        Definition = New ComponentDefinition
        Definition = newDefinition
        Return True
    End Function

    Friend Sub OnInitialized()

    End Sub

    ''' <summary>
    ''' Prefers the cached ElementLookupCache, and otherwise asks GetRecordSet without storing the
    ''' result in the cache. No record set gives 0.
    ''' </summary>
    Private Function GetAliasCount(ByVal aliasName As String) As Integer
        Dim records As RecordSet = ElementLookupCache
        If IsNothing(records) Then
            records = Me.GetRecordSet()
        End If
        If IsNothing(records) Then
            Return 0
        End If
        Return records.GetAliasCount(aliasName)
    End Function

    ''' <summary>
    ''' Marks every indexed item active, then flags the display for refresh.
    ''' </summary>
    Private Sub ActivateAllItems()
        Dim item As EditorItem
        For Each entry As DictionaryEntry In ItemsById
            item = CType(entry.Value, EditorItem)
            item.IsActive = True
        Next
        Me.MarkNeedsRefresh()
    End Sub

    Friend ReadOnly Property IsEditable() As Boolean
        Get
            Return IsEditableFlag
        End Get
    End Property

    ''' <summary>
    ''' Counts items across the whole tree from GetAllItems, root included, that are enabled, not
    ''' locked and start tags.
    ''' </summary>
    Private Function CountSelectedStartTags() As Integer
        Dim item As EditorItem
        Dim allItems As ArrayList = Me.GetAllItems()
        Dim count As Integer = 0
        For Each entry As Object In allItems
            item = CType(entry, EditorItem)
            If item.IsEnabled AndAlso Not item.IsLocked AndAlso item.IsStartTag Then
                count = count + 1
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Reloads the preview, then clears the dirty flag on every indexed item. It returns True only
    ''' when at least one item was dirty, and in that case the selection is dropped; with reselect,
    ''' it is cleared through CurrentSelection and rebuilt by UpdateSelection(True). The display is
    ''' refreshed whether or not anything changed. An exception is reported through HandleException,
    ''' and the method returns the value reached so far.
    ''' </summary>
    Friend Function CommitChanges(Optional ByVal reselect As Boolean = False) As Boolean
        Dim changed As Boolean = False
        Try
            Dim count As Integer = 0
            Dim item As EditorItem
            If Not IsNothing(Browser) Then
                Browser.ReloadPreview()
            End If
            For Each entry As DictionaryEntry In ItemsById
                item = CType(entry.Value, EditorItem)
                If item.IsDirty Then
                    item.IsDirty = False
                    count = count + 1
                End If
            Next
            If count > 0 Then
                If reselect Then
                    ' forseSelected is False here, so no item is marked dirty while the selection
                    ' is cleared.
                    Me.CurrentSelection(False) = Nothing
                Else
                    SelectedItem = Nothing
                End If
                If reselect Then
                    Me.UpdateSelection(True)
                End If
                changed = True
            End If
            Me.RefreshDisplay()
        Catch ex As Exception
            Me.HandleException(ex)
        End Try
        Return changed
    End Function

    Friend ReadOnly Property IsRightToLeft() As Boolean
        Get
            Return RightToLeftFlag
        End Get
    End Property

    ''' <summary>
    ''' Returns the column index as LocateItem writes it into its last argument; the row it finds is
    ''' discarded.
    ''' </summary>
    Private Function GetItemColumn(ByVal item As EditorItem) As Integer
        Dim column As Integer
        Dim row As Integer = 0
        column = 0
        Me.LocateItem(item, row, column)
        Return column
    End Function

    ''' <summary>
    ''' Reads a double-quoted attribute value using 1-based InStr positions. The name is matched
    ''' case-sensitively at its first occurrence anywhere in html. The first "=" after it and the
    ''' next two quotes then bound the value, which is trimmed. For &lt;a name = "x1" &gt; and
    ''' "name", the name is at 4, "=" at 9 and the quotes at 11 and 14, so Mid(html, 12, 2) returns
    ''' x1.
    ''' </summary>
    Private Function GetAttributeValue(ByVal attributeName As String, ByVal html As String) As String
        Dim namePos As Integer = InStr(html, attributeName)
        If namePos = 0 Then
            Return ""
        End If
        Dim quoteStart As Integer = InStr(namePos + Len(attributeName), html, "=")
        If quoteStart = 0 Then
            Return ""
        End If
        quoteStart = InStr(quoteStart + 1, html, """")
        If quoteStart = 0 Then
            Return ""
        End If
        Dim quoteEnd As Integer = InStr(quoteStart + 1, html, """")
        If quoteEnd = 0 Then
            Return ""
        End If
        ' Adjacent quotes, as in name="", end here with "".
        If quoteStart + 1 > quoteEnd - 1 Then
            Return ""
        End If
        Return Trim(Mid(html, quoteStart + 1, quoteEnd - quoteStart - 1))
    End Function

    ''' <summary>
    ''' Parses "key,value" pairs separated by semicolons. "a,1;b,2;c" gives a→1 and b→2, and "c" is
    ''' skipped because it has no comma. Parts after a second comma are ignored, so "d,4,5" gives
    ''' d→4. A repeated key makes Hashtable.Add throw, and "" returns an empty table.
    ''' </summary>
    Private Function ParsePairs(ByVal text As String) As Hashtable
        Dim separators() As Char
        Dim separator As String
        Dim result As New Hashtable()
        If text = "" Then
            Return result
        End If
        Dim entries() As String
        separator = ";"
        separators = separator.ToCharArray()
        entries = text.Split(separators)
        separator = ","
        separators = separator.ToCharArray()
        Dim pair() As String
        For Each entry As String In entries
            pair = entry.Split(separators)
            If pair.GetUpperBound(0) > 0 Then
                result.Add(pair(0), pair(1))
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Number of items that CollectPanelItems returns for the panel inside container.
    ''' </summary>
    Private Function CountPanelItems(ByRef panel As QueryPanel, ByVal container As ContainerItem) As Integer
        Return Me.CollectPanelItems(panel, container).Count
    End Function

    Friend Function GetRecord(ByVal record As QueryPanel) As QueryPanel Implements EditorBase.GetRecord
    End Function

    Friend Function ValidateRecord(ByRef record As QueryPanel, ByRef schemaMgr As GalvaVik.Designer.Schema.ApplicationDataCache, ByRef errorMessage As String, ByRef problematicStep As String) As Boolean
    End Function

    ''' <summary>
    ''' Renders the current tree, inserts markup into the text and reparses it, so the new markup
    ''' becomes items. By default the markup goes right after the &lt;!DOCTYPE ...&gt; declaration,
    ''' skipping one CRLF that directly follows it: for "&lt;!DOCTYPE html&gt;\r\n&lt;html&gt;" the
    ''' "&gt;" is at 14, so insertion starts at 15 and moves to 17. With atDocumentStart, or with no
    ''' doctype, it goes at 0. Any exception gives False.
    ''' </summary>
    Friend Function InsertMarkup(ByVal markup As String, Optional ByVal atDocumentStart As Boolean = False) As Boolean
        Dim result As Boolean
        Try
            Dim builder As New StringBuilder()
            RootItem.WriteHtml(builder, "", "")
            Dim insertAt As Integer = 0
            If Not atDocumentStart Then
                Dim html As String = builder.ToString()
                Dim doctypePos As Integer = html.IndexOf("<!DOCTYPE ", StringComparison.InvariantCulture)
                If doctypePos >= 0 Then
                    ' If no ">" follows the doctype, IndexOf gives -1, and the insertion point
                    ' becomes 0.
                    insertAt = html.IndexOf(">", doctypePos, StringComparison.InvariantCulture) + 1
                    If html.IndexOf(vbCrLf, insertAt, StringComparison.InvariantCulture) = insertAt Then
                        insertAt = insertAt + 2
                    End If
                End If
            End If
            builder.Insert(insertAt, markup)
            Me.ReparseSource(builder.ToString())
            result = True
        Catch ex As Exception
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the index of the first "&lt;/form" in any case. Text without one gives html.Length,
    ''' and Nothing gives -1.
    ''' </summary>
    Private Function FindFormEnd(ByVal html As String) As Integer
        If IsNothing(html) Then
            Return -1
        End If
        Dim pos As Integer = StringUtils.InvariantUCase(html).IndexOf(StringUtils.InvariantUCase("</form"), StringComparison.InvariantCulture)
        If pos = -1 Then
            pos = html.Length
        End If
        Return pos
    End Function

    ''' <summary>
    ''' Rebuilds the whole document from html. The selection handle is taken before the reset
    ''' discards the old items, and FilePath2 is saved because ResetDocument blanks it. The body and
    ''' footer names survive the reset; the header name does not. SourceChars must be refreshed
    ''' before ParseDocument, which reads from it.
    ''' </summary>
    Private Sub ReparseSource(ByVal html As String)
        Dim selectionHandle As String = Me.GetSelectionHandle()
        Dim savedPath As String = FilePath2
        Me.ResetDocument(True, False, False)
        FilePath2 = savedPath
        SourceHtml = html
        SourceChars = SourceHtml.ToCharArray()
        Me.ParseDocument()
        Me.RestoreSelection(selectionHandle, True)
    End Sub

#Region "METHOD: Properties"

    Friend ReadOnly Property CurrentDefinition() As ComponentDefinition
        Get
            Return Definition
        End Get
    End Property

#Region "Property Group BIND code"
    ''' <summary>
    ''' Returns the "Prefix" value of the "RightQueryContent" table in the group's first query. Any
    ''' missing level gives "", and an exception such as a failed cast is swallowed into "".
    ''' </summary>
    Private Function WriteRightQueryInformation(ByVal propertyGroup As ComponentAttributeGroup) As String
        Try
            Dim query As ArrayList = propertyGroup.GetQuerys()
            If Not IsNothing(query) AndAlso query.Count > 0 Then
                Dim authenticationQuery As Hashtable = CType(query(0), Hashtable)
                If authenticationQuery.Contains("RightQueryContent") Then
                    Dim rightQuery As Hashtable = CType(authenticationQuery("RightQueryContent"), Hashtable)
                    If rightQuery.Contains("Prefix") Then
                        Return rightQuery("Prefix").ToString()
                    End If
                End If
            End If
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Returns "ForeignKeyName" from the group's first query table. An empty list, an absent key or
    ''' a read that throws gives "".
    ''' </summary>
    Private Function WriteFieldJoinInformation(ByVal propertyGroup As ComponentAttributeGroup) As String
        Try
            Dim query As ArrayList = propertyGroup.GetQuerys()
            If Not IsNothing(query) AndAlso query.Count > 0 Then
                Dim authenticationQuery As Hashtable = CType(query(0), Hashtable)
                If authenticationQuery.Contains("ForeignKeyName") Then
                    Return authenticationQuery("ForeignKeyName").ToString()
                End If
            End If
        Catch ex As Exception
            Return ""
        End Try
        Return ""
    End Function
#End Region

    Friend ReadOnly Property FilePath() As String
        Get
            Return FilePath2
        End Get
    End Property

    Friend ReadOnly Property ModifiedText() As String
        Get
            Return ModifiedFlag.ToString()
        End Get
    End Property

    Friend ReadOnly Property IsLoaded() As Boolean
        Get
            Return IsLoadedFlag
        End Get
    End Property

    Friend ReadOnly Property Items() As Hashtable
        Get
            Return ItemsById
        End Get
    End Property

    Friend ReadOnly Property IsReady() As Boolean
        Get
            Return IsReadyFlag
        End Get
    End Property

    Friend ReadOnly Property IsDirty() As Boolean
        Get
            Return IsDirtyFlag
        End Get
    End Property

    Friend ReadOnly Property IsReadOnly() As Boolean
        Get
            Return IsReadOnlyFlag
        End Get
    End Property

#End Region

    Private Sub ResetSequence()
        SequenceCounter = SequenceStart
    End Sub

    ''' <summary>
    ''' Post-increment: after ResetSequence the first call returns 1000000000 and the second returns
    ''' 1000000001.
    ''' </summary>
    Friend Function NextSequence() As Long
        Dim current As Long = SequenceCounter
        SequenceCounter = SequenceCounter + 1
        Return current
    End Function

    Private Function LoadDefinition(ByVal path As String) As ComponentDefinition
        Return PreviewHelpers.LoadComponentDefinition(path)
    End Function

    ''' <summary>
    ''' Returns the editor to an empty document: it clears the source, parser position, caches and
    ''' drag-and-drop state, restarts the id sequence and creates a new top-level root container.
    ''' The header name is always cleared. The body and footer names are kept only when clearBody or
    ''' clearFooter is False.
    ''' </summary>
    Private Sub ResetDocument(Optional ByVal reparse As Boolean = False, Optional ByVal clearBody As Boolean = True, Optional ByVal clearFooter As Boolean = True)
        FilePath2 = ""
        IsLoadedFlag = False
        SourceHtml = ""
        If clearBody Then
            BodyHtml = ""
        End If
        If clearFooter Then
            FooterHtml = ""
        End If
        HeaderHtml = ""
        SourceChars = Nothing
        Position = 0
        SelectionCount = 0
        ElementLookupCache = Nothing
        Me.ResetSequence()
        ' Takes the first sequence number, so the root id is always ISD1000000000 after a reset.
        RootItem = New ContainerItem(Me, Nothing, "ISD" & CStr(Me.NextSequence()), "TOP_LEVEL", True, "")
        ItemsById = New Hashtable(SourceHtml.Length \ 30)
        ItemCounter = 0
        SelectedItem = Nothing
        SuppressDragHint = False
        ' IsEvenPass is Shared, so every editor instance sees this toggle.
        IsEvenPass = Not IsEvenPass
        ModifiedFlag = False
        IsDragging = False
        DeleteEmptyRule = DeleteEmptyStatus.DoNotDelete
        NeedsRefresh = False
        IsDraggable = False
        DropPendingFlag = False
        PendingDragHint = False
        PendingMoveHint = False
        RightToLeftFlag = False
        ' Right-to-left layout is taken from the application theme, not from the document.
        If SharedUtils.IsAppThemeRightToLeft(SharedUtils.GetApplicationDirectory(), Nothing) Then
            RightToLeftFlag = True
        End If
        DropTargetId = Nothing
        DropDirectionValue = DragDirection.Above
        IsDropHandled = False
    End Sub

    ''' <summary>
    ''' Needs a non-blank path to an existing file; otherwise it returns False and leaves SourceHtml
    ''' alone. SourceHtml takes the value DesignerUtilities.ToDisplayPath gives for FilePath2, and
    ''' the file's UTC write time is recorded. Before the editor is ready, server code, script and
    ''' GEN comment sections are passed to PreviewHelpers.RemoveTagSection, and event attributes are
    ''' renamed.
    ''' </summary>
    Private Function LoadSourceFile() As Boolean
        If FilePath2.Trim() = "" OrElse Not File.Exists(FilePath2) Then
            Return False
        End If
        SourceHtml = DesignerUtilities.ToDisplayPath(FilePath2)
        LastWriteTime = File.GetLastWriteTimeUtc(FilePath2)
        If Not Me.IsReady Then
            ' The upper-cased copy is taken once, so each test below checks the text as it was
            ' before any of these edits.
            Dim upper As String = SourceHtml.ToUpper(CultureInfo.InvariantCulture)
            If upper.IndexOf("<ASP:UPDATEPROGRESS", StringComparison.InvariantCulture) >= 0 Then
                PreviewHelpers.RemoveTagSection(SourceHtml, "<ASP:UPDATEPROGRESS", "</ASP:UPDATEPROGRESS>")
            End If
            If upper.IndexOf("<SCRIPT", StringComparison.InvariantCulture) >= 0 Then
                PreviewHelpers.RemoveTagSection(SourceHtml, "<SCRIPT", "</SCRIPT>")
            End If
            If upper.IndexOf("<%", StringComparison.InvariantCulture) >= 0 Then
                PreviewHelpers.RemoveTagSection(SourceHtml, "<%", "%>")
            End If
            If upper.IndexOf("<GEN:COMMENT", StringComparison.InvariantCulture) >= 0 Then
                PreviewHelpers.RemoveTagSection(SourceHtml, "<GEN:COMMENT>", "</GEN:COMMENT>")
            End If
            If upper.IndexOf("<GEN:C", StringComparison.InvariantCulture) >= 0 Then
                PreviewHelpers.RemoveTagSection(SourceHtml, "<GEN:C>", "</GEN:C>")
            End If
            ' The probe matches any casing, but the Replace calls rename only the all-caps,
            ' lower-case and initial-capital spellings. They become ignoreevent=, which is no
            ' longer an event attribute.
            If upper.IndexOf("ONLOAD=", StringComparison.InvariantCulture) >= 0 Then
                SourceHtml = SourceHtml.Replace("ONLOAD=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("onload=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("Onload=", "ignoreevent=")
            End If
            If upper.IndexOf("ONUNLOAD=", StringComparison.InvariantCulture) >= 0 Then
                SourceHtml = SourceHtml.Replace("ONUNLOAD=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("onunload=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("Onunload=", "ignoreevent=")
            End If
            If upper.IndexOf("ONCLICK=", StringComparison.InvariantCulture) >= 0 Then
                SourceHtml = SourceHtml.Replace("ONCLICK=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("onclick=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("Onclick=", "ignoreevent=")
            End If
            If upper.IndexOf("ONDBLCLICK=", StringComparison.InvariantCulture) >= 0 Then
                SourceHtml = SourceHtml.Replace("ONDBLCLICK=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("ondblclick=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("Ondblclick=", "ignoreevent=")
            End If
            If upper.IndexOf("ONMOUSEUP=", StringComparison.InvariantCulture) >= 0 Then
                SourceHtml = SourceHtml.Replace("ONMOUSEUP=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("onmouseup=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("Onmouseup=", "ignoreevent=")
            End If
            If upper.IndexOf("ONMOUSEDOWN=", StringComparison.InvariantCulture) >= 0 Then
                SourceHtml = SourceHtml.Replace("ONMOUSEDOWN=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("onmousedown=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("Onmousedown=", "ignoreevent=")
            End If
            If upper.IndexOf("ONKEYPRESS=", StringComparison.InvariantCulture) >= 0 Then
                SourceHtml = SourceHtml.Replace("ONKEYPRESS=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("onkeypress=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("Onkeypress=", "ignoreevent=")
            End If
            If upper.IndexOf("ONKEYDOWN=", StringComparison.InvariantCulture) >= 0 Then
                SourceHtml = SourceHtml.Replace("ONKEYDOWN=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("onkeydown=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("Onkeydown=", "ignoreevent=")
            End If
            If upper.IndexOf("ONKEYUP=", StringComparison.InvariantCulture) >= 0 Then
                SourceHtml = SourceHtml.Replace("ONKEYUP=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("onkeyup=", "ignoreevent=")
                SourceHtml = SourceHtml.Replace("Onkeyup=", "ignoreevent=")
            End If
        End If
        ' The parser's input must match the final SourceHtml.
        SourceChars = SourceHtml.ToCharArray()
        Return True
    End Function

    Friend Sub Flush()
    End Sub

    ''' <summary>
    ''' Dispatches on the character at Position: "&lt;" goes to ParseTag, and anything else goes to
    ''' ParseText. It returns False when fewer than two characters remain (with length 10 it stops
    ''' at Position 9). It also returns False after an exception, which is reported first.
    ''' </summary>
    Private Function ParseNextItem(ByRef parent As ContainerItem, ByRef item As EditorItem, ByRef handled As Boolean) As Boolean
        Dim result As Boolean
        Try
            If Position + 1 >= SourceChars.Length Then
                Return False
            End If
            If SourceChars(Position) = "<"c Then
                Return Me.ParseTag(parent, item, handled)
            End If
            result = Me.ParseText(parent, item, handled)
        Catch ex As Exception
            Me.HandleException(ex)
            result = False
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Recreates the id index from the tree, sized at one slot per 30 source characters as an
    ''' estimate (60000 characters give 2000).
    ''' </summary>
    Private Sub RebuildItemIndex()
        ItemsById = New Hashtable(SourceHtml.Length \ 30)
        RootItem.IndexItems(ItemsById)
    End Sub

    ''' <summary>
    ''' Returns the whole tree in pre-order: CollectItems adds each container before its children,
    ''' starting with RootItem.
    ''' </summary>
    Private Function GetAllItems() As ArrayList
        Dim allItems As New ArrayList(SourceHtml.Length \ 30)
        RootItem.CollectItems(allItems)
        Return allItems
    End Function

    ''' <summary>
    ''' Writes the whole tree into one buffer. On failure the exception is reported and
    ''' Boolean.FalseString is returned, which UpdateAspxCodeFile treats as a failure marker.
    ''' </summary>
    Friend Function RenderHtml() As String
        Dim result As String
        Try
            Dim builder As New StringBuilder(InitialBufferSize)
            Me.WriteHtml(builder, "", "")
            result = builder.ToString()
        Catch ex As Exception
            Me.HandleException(ex)
            result = Boolean.FalseString
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sets the selected item. With forseSelected, the new item is also marked dirty.
    ''' </summary>
    Friend WriteOnly Property CurrentSelection(Optional ByVal forseSelected As Boolean = False) As EditorItem
        Set(ByVal value As EditorItem)
            SelectedItem = value
            If forseSelected Then
                SelectedItem.IsDirty = True
            End If
        End Set
    End Property

    Private Sub HandleException(ByVal ex As Exception)
        ReportException(ex)
        Me.RefreshDisplay()
    End Sub

    Private Shared Sub ReportException(ByVal ex As Exception)
        PreviewHelpers.ReportPreviewException(ex)
    End Sub

    ''' <summary>
    ''' Shows at most one tip, checked in this order: pending Alt-move hint, pending drag hint, undo
    ''' tip when no panel is selected, multi-select then table-select from 3 selections, edit tip
    ''' for a selected panel, and drag-cancel tip during a drag. Otherwise the status text is
    ''' cleared. With ShowUndoTip at its default True, any call with panelSelected False and no
    ''' pending hint shows the undo tip. Each pending hint is cleared when shown, so it appears
    ''' once.
    ''' </summary>
    Private Sub ShowTip(Optional ByVal panelSelected As Boolean = False)
        If Not IsReadyFlag Then
            Return
        End If
        If ShowAltMoveTip AndAlso PendingMoveHint Then
            PendingMoveHint = False
            Me.SetStatusText(TipMoveWithAlt)
        ElseIf ShowDragTip AndAlso PendingDragHint Then
            PendingDragHint = False
            Me.SetStatusText(TipDragDrop)
        ElseIf ShowUndoTip AndAlso Not panelSelected Then
            Me.SetStatusText(TipUndoRedo)
        ElseIf ShowMultiSelectTip AndAlso SelectionCount >= 3 Then
            Me.SetStatusText(TipMultiSelect)
        ElseIf ShowTableTip AndAlso SelectionCount >= 3 Then
            Me.SetStatusText(TipTableSelect)
        ElseIf panelSelected AndAlso ShowEditTip Then
            Me.SetStatusText(TipEnterToEdit)
        ElseIf Not SuppressDragHint AndAlso IsDragging AndAlso IsDraggable Then
            Me.SetStatusText(TipDragCancel)
        Else
            Me.ClearStatusText()
        End If
    End Sub

    ''' <summary>
    ''' Once the editor is ready, keeps the definition's "CheckSum" self-attribute in step with the
    ''' markup. Paths containing \Shared\ or \Menu Panels\ are skipped. A stored CUSTOMIZED value is
    ''' never replaced, customized = True stores it, and otherwise the checksum of html is used. The
    ''' attribute is written only when its value changes.
    ''' </summary>
    Private Sub UpdateChecksum(ByVal html As String, Optional ByVal customized As Boolean = False)
        If Not Me.IsReady Then
            Return
        End If
        If FilePath2.IndexOf("\Shared\", StringComparison.InvariantCulture) < 0 Then
            If FilePath2.IndexOf("\Menu Panels\", StringComparison.InvariantCulture) >= 0 Then
                Return
            End If
            Dim checksum As String = ""
            Dim currentChecksum As String = ""
            If Definition.IsSelfAttributeExisting("CheckSum") Then
                currentChecksum = Definition.GetSelfAttribute("CheckSum")
            End If
            If currentChecksum = CustomizedMarker Then
                checksum = CustomizedMarker
            ElseIf customized Then
                checksum = CustomizedMarker
            Else
                checksum = Checksums.GetChecksum(html)
            End If
            If currentChecksum <> checksum Then
                Definition.CreateOrUpdateSelfAttribute("CheckSum", checksum)
            End If
        End If
    End Sub

    Private Sub ClearStatusText()
        Me.SetStatusText("")
    End Sub

    ''' <summary>
    ''' Rendering starts at RootItem, and prefix and suffix are passed through to its WriteHtml.
    ''' </summary>
    Private Sub WriteHtml(ByRef builder As StringBuilder, Optional ByVal prefix As String = "", Optional ByRef suffix As String = Nothing)
        RootItem.WriteHtml(builder, prefix, suffix)
    End Sub

End Class

End Namespace
