#Region "Imports statements"

Imports System
Imports System.Drawing          'Needed for the PreferedSize function
Imports System.Drawing.Design   'Needed for the IToolboxUser interface
Imports System.Design           'Needed for the IDesigner interface
Imports System.ComponentModel   'Needed for the IComponent interface
Imports System.Windows.Forms

Imports Microsoft.Win32         'Needed for dealing with the Windows Registry
Imports System.CodeDom.Compiler    'Needed for TempFileCollection
Imports System.Globalization       'Needed for string comparisons with CultureInfo.InvariantCulture

Imports System.IO
Imports System.Text

Imports GalvaVik.Designer
Imports System.Collections
Imports System.Web        'Needed so that Control.ControlCollection can be found
Imports System.Web.UI     'Needed for the HtmlControl definition


Imports GalvaVik.DesignerUI
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.DesignerUI.PageBuilder
Imports GalvaVik.DesignerUI.Dialogs


#End Region

Namespace DesignerUI.PageBuilder

#Region "HTMLEditor"

Partial Public Class HTMLEditor
	Inherits HTMLUpdator

#Region "Member Variables"

  'Keeps track of the full file path


  'This is important code to ensure that the source and editing window don't
  'keep updating each other when they're not supposed to.
  '---------------------------------------------------------
  '---------------------------------------------------------


  'We determine here whether or not the page should be right to left, bi-directional,
  'and mark it on the body tag, ISDRightToLeft="true" or ISDRightToLeft="false".
  'JavaScript functions later parse this value and make sure expandos are only
  'expanded on the correct side of an object, and that nesting contstraints are
  'always obeyed.
  'Manually set this value to True to test RTL behavior.  Always leave False for live code.

  Private standardPreviewJavaScriptVariables As String = Editing.HtmlEditor.ClientScriptBlock

#End Region


#Region "Preview and source text"

  'Builds the complete HTML document shown in the browser preview.
  Private Sub AppendPreviewHTML(ByRef builder As StringBuilder)
    Dim enumerator As IDictionaryEnumerator
    Dim item As BaseItem
    Dim isMSHTMLPresentText As String
    Dim bodyEvents As String
    Dim currentMainForm As MainForm = MainForm.Instance
    Dim rightToLeftText As String
    Dim sourceIndex As Integer
    Dim relativePath As String
    Dim bodyStyle As String
    Dim styleLinkIndex As Integer
    Dim stylePath As String
    Dim takeFocus As Object
    Dim isNotAPage As Boolean
    Dim wrapInSpan As Boolean
    Dim isVerticalMenu As Boolean = False

    PagePropertiesPageUtils._isPreviewMode = _previewMode

    If _fullFilePath.IndexOf("\Menu Panels\Menu") >= 0 Then
      If _fullFilePath.IndexOf("Kilimanjaro") >= 0 OrElse _fullFilePath.IndexOf("McKinley") >= 0 Then
        isVerticalMenu = True
      End If
    ElseIf _fullFilePath.IndexOf("\Shared\Button") >= 0 OrElse _fullFilePath.IndexOf("\Shared\Menu") >= 0 Then
      isVerticalMenu = True
    End If

    ' Any <BR> in the template, in any case, or a vertical-menu path sets vertical. Nothing here
    ' sets it back to False.
    If _fileBuffer.ToUpper(CultureInfo.InvariantCulture).IndexOf("<BR>") >= 0 OrElse isVerticalMenu Then
      _isVertical = True
    End If
    PagePropertiesPageUtils._isVertical = IsVertical

    builder.Append("<html>" & vbCrLf)
    builder.Append("<head>" & vbCrLf)

    ' This runs before _HTML and the lookup table are read below, so the markup and the scroll
    ' script use IDs from the same numbering.
    RenumberIDs()

    isNotAPage = False
    If ComponentBinding.IsSelfAttributeExisting("Type") AndAlso ComponentBinding.GetSelfAttribute("Type") <> "Page" Then
      isNotAPage = True
    End If

    stylePath = ""
    styleLinkIndex = _fileBuffer.IndexOf("<link rel=""stylesheet"" rev=""stylesheet"" type=""text/css"" href=""../Styles/")

    Dim themeName As String
    Dim dashIndex, quoteIndex As Integer
    If styleLinkIndex < 0 Then
      themeName = ""
      If _fileBuffer.IndexOf("<link rel=""stylesheet""") >= 0 Then
        dashIndex = _fullFilePath.LastIndexOf("-")
        If dashIndex >= 0 Then
          themeName = _fullFilePath.Substring(dashIndex + 1).Replace(".html", "")
        End If
      End If
      stylePath = "Styles\Style.css"
    Else
      ' The +3 skips "../". For example, href="../Styles/Blue.css" gives "Styles/Blue.css",
      ' relative to the application directory.
      stylePath = _fileBuffer.Substring(_fileBuffer.IndexOf("../Styles/", styleLinkIndex) + 3)
      quoteIndex = stylePath.IndexOf("""")
      If quoteIndex >= 0 Then
        stylePath = stylePath.Substring(0, quoteIndex)
      End If
    End If

    stylePath = ApplicationFunctions.GetApplicationDirectory() & "\" & stylePath
    ' Slashes become backslashes so File.Exists checks a Windows path.
    stylePath = stylePath.Replace("/", "\")
    If Not File.Exists(stylePath) Then
      ' This only changes a path ending in \Style.css. For example, with Theme "Blue" it looks for
      ' StyleBlue.css instead.
      stylePath = stylePath.Replace("\Style.css", "\Style" & DesignerApplicationSettings.Current.Theme & ".css")
    End If

    ' Only non-page templates without their own ../Styles/ link get a stylesheet link here.
    If isNotAPage AndAlso styleLinkIndex < 0 Then
      builder.Append("<link rel=""stylesheet"" rev=""stylesheet"" type=""text/css"" href=""file:///" & stylePath.Replace("\", "/") & """>" & vbCrLf)
    End If
    builder.Append("<BASE HREF=""file:///" & stylePath.Replace("Styles\Style.css", "Images\").Replace("\", "/") & """>" & vbCrLf)

    ' The field itself is rewritten, so the placeholder is resolved once and later calls leave it
    ' unchanged.
    standardPreviewJavaScriptVariables = standardPreviewJavaScriptVariables.Replace("CURSOR_LOCATION", "file://" & CommonUtils.GetDesignerPath("DesignerUI\PageBuilder\Browser", "DragAndDrop.cur").Replace("\", "/"))
    If IsEditable Then
      ' This swap needs the exact text "var ISDEditingAllowed = false" in the variables block.
      builder.Append(standardPreviewJavaScriptVariables.Replace("var ISDEditingAllowed = false", "var ISDEditingAllowed = true") & vbCrLf)
    Else
      builder.Append(standardPreviewJavaScriptVariables & vbCrLf)
    End If

    builder.Append("<script language=""javascript"" src=""file:///" & CommonUtils.GetDesignerPath("DesignerUI\PageBuilder\Browser", "VisualEditor.js").Replace("\", "/") & """></script>" & vbCrLf)
    builder.Append("</head>" & vbCrLf)

    bodyEvents = ""
    If IsEditable Then
      bodyEvents = " onload=""return OnLoad();"" onmousemove=""return OnMouseMove(this);"" ondragenter=""return OnDragEnter(this);"" ondrop=""return OnDrop(this);"" ondragover=""return OnDragOver(this);"" ondragleave=""return OnDragLeave(this);"" onmousedown=""return OnMouseDown(this);"" onmouseover=""return OnMouseOver(this);"" onmouseup=""return OnMouseUp(this);"" onmouseout=""return OnMouseOut(this);"" onclick=""UpdateAllBackgrounds();return OnClick(this);"" onkeydown=""return HandleKeydown(true);"" oncontextmenu=""return false;"" "
    ElseIf IsSelectable Then
      bodyEvents = " onload=""return OnLoad();"" onmousemove=""return OnMouseMove(this);"" onmousedown=""return OnMouseDown(this);"" onmouseover=""return OnMouseOver(this);"" onmouseup=""return OnMouseUp(this);"" onmouseout=""return OnMouseOut(this);"" onclick=""UpdateAllBackgrounds();return OnClick(this);"" oncontextmenu=""return false;"" onkeydown=""return HandleKeydown(false);"" "
    Else
      bodyEvents = " onload=""return OnLoad();"" onmousedown=""window.event.cancelBubble=true;return false;"" onmouseover=""return OnMouseOver(this);"" onmouseup=""return false;"" onclick=""UpdateAllBackgrounds();return false;"" oncontextmenu=""return false;"" onkeydown=""return HandleKeydown(false);"" "
    End If

    If Not WebBrowserControl.IsMSHTMLDllPresent Then
      ' Renaming the attribute leaves the body with no onclick handler.
      bodyEvents = bodyEvents.Replace("onclick", "ignoreonclick")
    End If

    bodyStyle = "style=""visibility:visible;"" "

    takeFocus = "false"
    ' Focus is requested only on the first build (_doc not yet set) while active. An editable
    ' editor can opt out with _editorShouldNotTakeFocus.
    If IsNothing(_doc) AndAlso _isActive Then
      If Not IsEditable OrElse Not _editorShouldNotTakeFocus Then
        takeFocus = "true"
      End If
    End If

    isMSHTMLPresentText = "false"
    If WebBrowserControl.IsMSHTMLDllPresent Then
      isMSHTMLPresentText = "true"
    End If

    rightToLeftText = "false"
    If _rightToLeft Then
      rightToLeftText = "true"
    End If

    ' The ISD* body attributes are read by the page scripts, so their names and "true"/"false"
    ' values must stay as written.
    builder.Append("<body " & bodyStyle & "ID="""" ISDID=""""  unselectable=""on"" " & bodyEvents & " ISDTakeFocus=""" & takeFocus & """ ISDRightToLeft=""" & rightToLeftText & """ ISDLastItemWithMouseOver="""" ISDLastItemWithMouseOverDropDirection=""below"" ISDIsMSHTMLDllPresent=""" & isMSHTMLPresentText & """>")

    If IsEditable Then
      If WebBrowserControl.IsMSHTMLDllPresent Then
        ' The body stays hidden while it loads. The script at the end of the body makes it visible
        ' again.
        builder.Append("<script language=""javascript"">document.body.style.visibility=""hidden"";</script>" & vbCrLf)
      End If
      builder.Append("<noscript><table cellpadding=3 border=0><tr><td><H3><font color=""red"">Internet Explorer is configured to disallow JavaScript, which is required by the GalvaVik Designer Visual Editor.  Please enable JavaScript in order to continue.</font></H3></td></tr></table></noscript>")
    End If

    builder.Append("<span ID=""ISDDummyDragAndDrop""></span>")

    wrapInSpan = False
    builder.Append("<table cellspacing=""0"" cellpadding=""0"" border=""0"" class=""pageBackground"" width=""100%"" height=""100%""><tr><td>")
    ' Shared buttons and pagination areas are wrapped in the span class they use on real pages.
    If _fullFilePath.IndexOf("\Shared\") >= 0 Then
      If _fullFilePath.IndexOf("\Button-") >= 0 Then
        wrapInSpan = True
        builder.Append("<span class=""okcancel"">")
      ElseIf _fullFilePath.IndexOf("\Pagination-") >= 0 Then
        wrapInSpan = True
        builder.Append("<span class=""pagination_area"">")
      End If
    End If

    PagePropertiesPageUtils._currentHTMLPath = _fullFilePath
    relativePath = _fullFilePath
    ' Only non-Shared templates under \Source\ set the URL, and the leading backslash is kept. For
    ' example, C:\Site\Source\Orders\Edit.html gives \Orders\Edit.aspx. Otherwise _currentURL
    ' keeps its previous value.
    sourceIndex = relativePath.IndexOf("\Source\")
    If sourceIndex >= 0 AndAlso relativePath.IndexOf("\Shared\") < 0 Then
      relativePath = relativePath.Substring(sourceIndex + "\Source\".Length - 1)
      PagePropertiesPageUtils._currentURL = relativePath.Replace(".html", ".aspx")
    End If

    _HTML.AppendPreviewHTML(builder)

    If wrapInSpan Then
      builder.Append("</span>")
    End If

    builder.Append(vbCrLf & "<script language=""JavaScript"">" & vbCrLf)

    Dim scrollLeftText, scrollTopText As String
    ' Without a requested scroll, the previous scroll position is written back so the rebuild does
    ' not jump. It is 0,0 before a browser exists.
    If Not _scrollIntoView Then
      scrollTopText = CStr(0)
      scrollLeftText = CStr(0)
      If Not IsNothing(_browser) Then
        scrollLeftText = CStr(ScrollLeft)
        scrollTopText = CStr(ScrollTop)
      End If
      builder.Append(vbTab & "document.body.scrollLeft=" & scrollLeftText & ";" & vbCrLf)
      builder.Append(vbTab & "document.body.scrollTop=" & scrollTopText & ";" & vbCrLf)
    End If

    ' These lines are JavaScript comments and do not run as written.
    builder.Append(vbTab & "//ISDRestoreJavaScript:document.body.style.visibility=""visible"";" & vbCrLf)
    builder.Append(vbTab & "//ISDRestoreJavaScript:window.RestoreFocus();" & vbCrLf)

    enumerator = _lookupTable.GetEnumerator()
    Dim scrollThisItem As Boolean
    Dim parentCell As NestedHTMLItem
    Dim scrollTarget, nearestCell As BaseItem
    Dim endTagID As String
    Dim panelIndex As Integer
    Dim startTagID As String
    While enumerator.MoveNext()
      item = CType(enumerator.Value, BaseItem)
      ' A GEN: item inside a selected TD or TH with at most one GEN start tag is not scrolled or
      ' highlighted. The cell stands in for it.
      If item.Selected Then
        scrollThisItem = True
        If item.TagName.StartsWith("GEN:") AndAlso Not IsNothing(item.ParentItem) Then
          If item.ParentItem.TagName = "TD" OrElse item.ParentItem.TagName = "TH" Then
            If item.ParentItem.Selected Then
              parentCell = CType(item.ParentItem, NestedHTMLItem)
              If parentCell.GetNumberOfGENStartTags() <= 1 Then
                scrollThisItem = False
              End If
            End If
          End If
        End If

        If scrollThisItem Then
          If _scrollIntoView Then
            scrollTarget = item
            If item.TagName.StartsWith("GEN:") AndAlso Not item.IsAPanel Then
              nearestCell = item.FindNearestCell()
              If Not IsNothing(nearestCell) Then
                scrollTarget = nearestCell
              End If
            End If

            ' A panel scrolls to the first tag of its ID range, not to the item itself.
            If item.IsAPanel Then
              panelIndex = GetPanelIndex(item)
              If GetPanelTagIDRange(panelIndex, startTagID, endTagID) Then
                Dim panelItem As BaseItem
                Dim panelStartItem As BaseItem = CType(_lookupTable(startTagID), BaseItem)
                panelItem = CType(_lookupTable(startTagID), BaseItem)
                builder.Append(vbTab & "document.all." & panelStartItem.ID & ".scrollIntoView(true);" & vbCrLf)
                builder.Append(vbTab & "document.all." & panelItem.ID & ".scrollIntoView(true);" & vbCrLf)
              End If
            ElseIf _scrollIntoViewFlag Then
              builder.Append(vbTab & "document.all." & scrollTarget.ID & ".scrollIntoView(true);" & vbCrLf)
            Else
              builder.Append(vbTab & "document.all." & scrollTarget.ID & ".scrollIntoView(false);" & vbCrLf)
            End If
          End If

          ' Without the MSHTML DLL, selected items are highlighted by this script call.
          If Not WebBrowserControl.IsMSHTMLDllPresent Then
            builder.Append(vbTab & "window.TurnOnBackground(document.all." & item.ID & ");" & vbCrLf)
          End If
        End If
      End If
    End While

    ' Both scroll flags apply to one rebuild only.
    _scrollIntoView = False
    _scrollIntoViewFlag = False

    builder.Append(vbTab & "window.ISDMultipleSelect=" & HowManyItemsSelected() & ";" & vbCrLf)
    builder.Append(vbTab & "document.body.style.visibility=""visible"";" & vbCrLf)
    builder.Append("</script>" & vbCrLf)
    builder.Append("</body>" & vbCrLf)
    builder.Append("</html>" & vbCrLf)
  End Sub

  'Shows the layout HTML of the given element (or its cell or panel) in the source text window.
  Private Sub UpdateSourceText(ByVal elementID As String)
    If Not IsEditable Then Return

    If MainForm.Instance.CurrentPageBuilderPanel IsNot Nothing Then
      ' Setting SourceText below can lead back into this method. The flag makes such nested calls
      ' return at once. It is cleared only at the end, after the pane has been updated.
      If _updatingSourceTextInProgress Then Return
      _updatingSourceTextInProgress = True

      Dim isPanel As Boolean = False
      Dim item As BaseItem = Nothing
      If Not IsNothing(elementID) Then
        item = CType(_lookupTable(elementID), BaseItem)
      End If
      Dim originalItem As BaseItem = item

      Dim layoutBuilder As StringBuilder
      Dim layoutHTML, upperLayoutHTML As String
      Dim nearestCell As BaseItem

      ' A missing or unknown ID shows the whole page. Any item other than a cell shows its panel
      ' or its nearest cell instead.
      If IsNothing(item) Then
        item = _HTML
      ElseIf item.TagName <> "TD" And item.TagName <> "TH" Then
        If item.IsAPanel AndAlso Not item.IsGroupAHiddenSpecialOne Then
          isPanel = True
        Else
          nearestCell = item.FindNearestCell()
          If Not IsNothing(nearestCell) Then
            item = nearestCell
          End If
        End If
      End If

      ' Pending edits are saved before ItemID is switched, so unsaved text goes to the item that
      ' was showing.
      If MainForm.Instance.CurrentPageBuilderPanel.ItemIsDirty Then
        MainForm.Instance.CurrentPageBuilderPanel.SaveSyntaxBoxContents()
      End If
      MainForm.Instance.CurrentPageBuilderPanel.ItemID = item.ID

      layoutHTML = ""
      layoutBuilder = New StringBuilder

      Dim endTagID As String
      Dim panelIndex As Integer
      Dim startTagID As String
      Dim listItem As BaseItem
      Dim index, endIndex, startIndex As Integer
      Dim lookupItems As ArrayList
      Dim listEntry As Object
      Dim cursorPosition As Integer

      If isPanel Then
        panelIndex = GetPanelIndex(item)
        startTagID = ""
        endTagID = ""
        If Not IsNothing(panelIndex) Then
          If GetPanelTagIDRange(panelIndex, startTagID, endTagID) Then
            lookupItems = LookupList()
            startIndex = FindItemIndexInLookupList(lookupItems, startTagID)
            endIndex = FindItemIndexInLookupList(lookupItems, endTagID)

            ' The flags are cleared first, so only flags set during this pass can cause an entry
            ' to be skipped in the next loop.
            For index = startIndex To endIndex
              listEntry = lookupItems(index)
              listItem = CType(listEntry, BaseItem)
              listItem.AppendedLayoutHTML = False
            Next

            For index = startIndex To endIndex
              listEntry = lookupItems(index)
              listItem = CType(listEntry, BaseItem)
              If Not listItem.AppendedLayoutHTML Then
                listItem.AppendLayoutHTML(layoutBuilder, "", "")
              End If
            Next

            layoutHTML = layoutBuilder.ToString()
          End If
        End If
      Else
        item.AppendLayoutHTML(layoutBuilder, "", "")
        layoutHTML = layoutBuilder.ToString()
      End If

      upperLayoutHTML = layoutHTML.ToUpper(CultureInfo.InvariantCulture)

      ' The text, cursor and scroll are reset only when the layout actually differs. Re-selecting
      ' the same item keeps the caret where it was.
      If MainForm.Instance.CurrentPageBuilderPanel.SourceText <> layoutHTML Then
        MainForm.Instance.CurrentPageBuilderPanel.SourceText = layoutHTML
        ' As the panel holds it (its lines joined with CR LF), so that only an edit makes it dirty.
        MainForm.Instance.CurrentPageBuilderPanel.OriginalText = MainForm.Instance.CurrentPageBuilderPanel.SourceText
        cursorPosition = 0
        MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.GotoLine(0)
        MainForm.Instance.CurrentPageBuilderPanel.SyntaxBoxControl1.ScrollIntoView(0)
        MainForm.Instance.CurrentPageBuilderPanel.SetCursorPosition(cursorPosition, cursorPosition)
      End If

      _updatingSourceTextInProgress = False
    End If
  End Sub

#End Region


#Region "PanelCreator / ErrorInformation, which form part of an older design"

  Private Class ErrorInformation

    Public Phase, ProblematicStep, Action, TableName, FieldName As String
    Private _success As Boolean
    Private _errorMessage As String

    Public Sub New()
      Phase = ""
      ProblematicStep = ""
      Action = ""
      TableName = ""
      FieldName = ""
      _success = True
      _errorMessage = ""
    End Sub

    Public Property ErrorMessage() As String
      Get
        Return _errorMessage
      End Get
      Set(ByVal Value As String)
        _errorMessage = Value
      End Set
    End Property

    Public Property Success() As Boolean
      Get
        Return _success
      End Get

      Set(ByVal Value As Boolean)
        ' Once Success is False it stays False. The message is built only on the first failure,
        ' and only if none was set. For example, Phase "saving", Action "adding a field",
        ' TableName "Orders" and FieldName "Name" give "...during saving while adding a field for
        ' the Orders.Name field...".
        If _success = False Then Exit Property
        _success = Value

        If Value = False Then
          If _errorMessage <> "" Then Exit Property

          _errorMessage = "Unable to update the layout page with these settings.  " & _
           "An error occurred during " & Phase
          If Action <> "" Then _errorMessage = _errorMessage & " while " & Action
          If TableName <> "" Then
            _errorMessage = _errorMessage & " for the " & TableName
            If FieldName = "" Then
              _errorMessage = _errorMessage & " table"
            Else
              _errorMessage = _errorMessage & "." & FieldName & " field"
            End If
          End If
          _errorMessage = _errorMessage & ".  Please try different settings and press Finish."
        End If
      End Set

    End Property

  End Class


  ''' <summary>
  ''' HTML Creator used by to generate HTML code for a new panel.
  ''' </summary>
  ''' <remarks>
  ''' Given a record this class will construct the associated HTML.
  ''' </remarks>
  Public Class PanelCreator

    Private _record As RecordInfo
    Private _html As String = ""
    Private _cbf As ComponentDefinitions.ComponentDefinition
    Private _schemaMgr As SchemaManagement.SchemaManager

    ' returns the HTML from processing the RecordInfoDlg.
    Public ReadOnly Property HTML() As String
      Get
        Return _html
      End Get
    End Property

    Public Sub New(ByVal record As RecordInfo, ByVal cbf As ComponentDefinitions.ComponentDefinition, ByVal schemaMgr As SchemaManagement.SchemaManager)
      Me._record = record
      Me._cbf = cbf
      Me._schemaMgr = schemaMgr
    End Sub

    ' processes the "Layout Record Data Wizard" and (if successful) puts the HTML in a string.
    Public Sub Process()
      ' On failure _html stays "". Only the inner message is carried into the new exception,
      ' together with the template path.
      _html = ""
      Try
        Dim panelBuilder As PanelBuilder
        panelBuilder = New PanelBuilder(_record, _cbf, _schemaMgr)
        _html = If(_record.IsPlaceHolder OrElse Not _record.IsNewPanel, panelBuilder.GetPlaceHolderPanelHTML(_record), panelBuilder.GetHTML)
      Catch ex As Exception
        Throw New Exception("Failed to create a new panel. " & ex.Message & ". Verify that the template " & _record.PanelPath & " is valid.")
      End Try
    End Sub

  End Class

#End Region


#Region "BaseItem"

	Partial Public MustInherit Class BaseItem
	Public Const IDPrefix As String = "ISD"

#Region "Data members"
    Private _editor As HTMLEditor
    Private _tagIsCommentedOut As Boolean
    Private _appendedLayoutHTML As Boolean
    Private _isTagCollapsed As Boolean
    Private _isHiddenCount As Integer			'hidden, or not hidden
    Private _tagName As String          'what kind of tag this item represents, eg. INPUT, TABLE, TBODY.  Useful outside the editor.
	'A unique identifier created using a counter that gets incremented for each object created.
    Protected _ID As String
    Private _parentItem As BaseItem     'if NOT root, the parent tag inclosing or containing this tag
	'This tells whether this item is dirty, ie. has to be re-rendered.  Items that aren't dirty that are
	'contained in the area being renderd don't have to be re-rendered, they re-use thier old HTML.
    Private _isDirty As String         '"False" or "True"
    'Tells if any of the parent items are dirty.  This info is propagated upwards through the HTML tree
	'whenever any item gets marked as dirty.
	Private _hasDirtyChild As String   '"False" or "True"
    Private _selected As Boolean
#End Region

#Region "Constructor / destructor"
    ''' <summary>
    ''' Creating an item with a parent registers it through AddItem. That adds it to the lookup
    ''' table and marks the parent dirty.
    ''' </summary>
    Public Sub New(ByVal editor As HTMLEditor, ByVal parentItem As BaseItem, ByVal tagName As String, ByVal ID As String)
      _ID = ID
      _parentItem = parentItem
      _isDirty = True
      _hasDirtyChild = True
      _selected = False
      _tagName = tagName
      _editor = editor
      _tagIsCommentedOut = False
      _isTagCollapsed = False
      _isHiddenCount = 0
      _appendedLayoutHTML = False

      If Not IsNothing(parentItem) Then
        parentItem.AddItem(Me)
      End If
    End Sub

#End Region

#Region "Private / Protected methods"

    'Returns the object representing the whole Layout page
    Protected ReadOnly Property Editor() As HTMLEditor
      Get
        Return _editor
      End Get
    End Property

    Public Property TagIsCommentedOut() As Boolean
      Get
        Return _tagIsCommentedOut
      End Get
      Set(ByVal Value As Boolean)
        _tagIsCommentedOut = Value
      End Set
    End Property

    Public Property AppendedLayoutHTML() As Boolean
      Get
        Return _appendedLayoutHTML
      End Get
      Set(ByVal Value As Boolean)
        _appendedLayoutHTML = Value
      End Set
    End Property

    Public Property IsTagCollapsed() As Boolean
      Get
        Return _isTagCollapsed
      End Get
      Set(ByVal Value As Boolean)
        ' Only panel start tags store the value. Other items ignore it. A real change marks the
        ' item dirty.
        If Me.IsStartTag Then
          If Me.IsAPanel Then
            If Not (_isTagCollapsed = Value) Then
              _isTagCollapsed = Value
              Me.IsDirty = True
            End If
          End If
        End If
      End Set

    End Property

    'Can be 0 or more for hidden objects
    Protected ReadOnly Property IsHiddenCount() As Integer
      Get
        Return _isHiddenCount
      End Get
    End Property

    Public ReadOnly Property RecordPanel() As RecordInfo
      Get
        Return Editor.FindRecordFromItemID(Me.ID)
      End Get
    End Property

    Public ReadOnly Property LevelsDeep() As Integer
      Get
        ' An untagged item counts as depth 0 even when it is nested.
        If Me.TagName = "" Then Return 0
        If Me.ParentItem Is Nothing Then Return 0
        Return 1 + Me.ParentItem.LevelsDeep
      End Get

    End Property

    Public ReadOnly Property RecordPanelID() As String
      Get
        Dim recInfo As RecordInfo

        recInfo = Editor.FindRecordFromItemID(Me.ID)
        If recInfo Is Nothing Then Return ""
        If recInfo.Item Is Nothing Then Return ""
        Return recInfo.Item.ID
      End Get
    End Property


    ''' <summary>
    ''' In editable mode only the hidden count and commenting out hide a tag. Placeholder records
    ''' are hidden only in the preview.
    ''' </summary>
    Public ReadOnly Property IsTagHidden() As Boolean
      Get
        If _isHiddenCount > 0 Then Return True
        If _tagIsCommentedOut Then Return True

        If Editor.IsEditable = True Then Return False

        Dim recInfo As RecordInfo
        Dim isHiddenByWhitespace As Boolean

        recInfo = Editor.FindRecordFromItemID(Me.ID)
        isHiddenByWhitespace = False

        If Not recInfo Is Nothing Then
          If recInfo.IsPlaceHolder Then Return True
        End If

        Return False
      End Get
    End Property


	Public ReadOnly Property IsAPanel() As Boolean
      Get
        Select Case Me.TagName
          Case "GEN:TABLE", "GEN:RECORD"
            Return True
          ' A GEN:MENU is a panel only when its compositor exists and the menu file exists on
          ' disk. That file check runs on every call.
          Case "GEN:CONTROL"
            Return True
          Case "GEN:MENU"
            Dim item As HTMLItem
            Dim attributeValue, menuPath As String

            If Not Me.Editor.ComponentBinding Is Nothing Then
              ' A GEN:MENU item must be an HTMLItem, or this cast throws.
              item = CType(Me, HTMLItem)
              attributeValue = item("NAME")
              If Me.Editor.ComponentBinding.IsCompositorExisting(attributeValue) Then
                menuPath = item.GetMenuPath()
                If File.Exists(menuPath) Then
                  Return True
                End If
              End If
            End If
            Return False
          Case Else
            Return False
        End Select
      End Get

    End Property

    Public Sub IncrementHiddenCount()
      _isHiddenCount += 1
    End Sub
    Public Sub DecrementHiddenCount()
      If _isHiddenCount > 0 Then _isHiddenCount -= 1
    End Sub

	Public ReadOnly Property IsGroupAHiddenSpecialOne() As Boolean
      'special case.  The INPUT tag comes after the TH tag in the record search query, so it's ok to
      'have a hidden special tag.  It's the easiest fix.  None or the other TH tags
      'meet this requirement, so they still can't take places of hidden special
      'tags.  We don't want the GEN:GROUP ever getting renumbered.
    Get
      If Me.TagName = "GEN:GROUP" Then Return True
      Return False
    End Get
    End Property

    Protected ReadOnly Property LookupTable() As Hashtable
      Get
        Return Editor.LookupTable
      End Get
    End Property
#End Region

#Region "Public methods"

    Public ReadOnly Property TagName() As String
      Get
        Return _tagName
      End Get
    End Property

    Public ReadOnly Property ID() As String
      Get
        Return _ID
      End Get
    End Property

    Public Property ParentItem() As BaseItem
      Get
        Return _parentItem
      End Get
      Set(ByVal Value As BaseItem)
        _parentItem = Value
      End Set
    End Property

    Public Property IsDirty() As Boolean
      Get
        Return _isDirty
      End Get
      Set(ByVal Value As Boolean)
        ' Dirtiness climbs to the root so enclosing markup is re-rendered. TABLE, TR, TD and TH
        ' only flag their parent's HasDirtyChild, so one changed cell does not make the whole
        ' table dirty. Clearing the flag calls CleanAllChildren instead.
        _isDirty = Value
        If Value = True Then
          If Not IsNothing(_parentItem) Then
            _parentItem.HasDirtyChild = True

            Select Case TagName
              Case "TABLE"
              Case "TR"
              Case "TD"
              Case "TH"
              Case Else
                Me.ParentItem.IsDirty = True
            End Select
          End If
          If Me.TagName = "TR" Then Editor.ForceSlowRender()
        Else
          CleanAllChildren()
        End If
      End Set
    End Property

    Public Overridable Sub CleanAllChildren()
    End Sub

    Public Property HasDirtyChild() As Boolean
      Get
        Return _hasDirtyChild
      End Get
      Set(ByVal Value As Boolean)
        _hasDirtyChild = Value
      End Set
    End Property

    Public Overridable ReadOnly Property IsStartTag() As Boolean
	  Get
		Return False
      End Get
    End Property

    Public Overridable ReadOnly Property IsSelectable() As Boolean
      Get
        Return False
      End Get
    End Property

    Public Overridable ReadOnly Property IsText() As Boolean
      Get
        Return False
      End Get
    End Property

    Public Overridable ReadOnly Property IsMarker() As Boolean
      Get
        Return False
      End Get
    End Property
    Public Overridable ReadOnly Property IsHTML() As Boolean
      Get
        Return False
      End Get
    End Property


    Public Overridable ReadOnly Property IsNested() As Boolean
	  Get
		Return False
      End Get
    End Property

    Public Overridable ReadOnly Property IsWhiteSpace(Optional ByVal treatNbspAsWhitespace As Object = True) As Boolean
      Get
        Return False
      End Get
    End Property

    ''' <summary>
    ''' Items other than cells pass the call to their nearest cell. Cells do nothing in this base
    ''' class.
    ''' </summary>
    Public Overridable Sub DeleteAllMarkers()
      Dim parent As BaseItem

      Select Case Me.TagName
        Case "TD", "TH"
        Case Else
          parent = Me.FindNearestCell()
          If Not IsNothing(parent) Then
            parent.DeleteAllMarkers()
            Return
          End If
      End Select
    End Sub

    Public Overridable Sub AddItemToLookupTable(ByRef lookupTable As Hashtable)
      ' Hashtable.Add throws if the ID is already present.
      lookupTable.Add(Me.ID, Me)
    End Sub

    Public Overridable Sub AddItemToLookupList(ByRef lookupList As ArrayList)
      lookupList.Add(Me)
    End Sub

    Public Property Selected() As Boolean
      Get
        Return _selected
      End Get
      Set(ByVal Value As Boolean)
        ' Untagged items never store a selection, but setting True still makes them the most
        ' recently selected item.
        If Me.TagName <> "" Then
          _selected = Value
        End If

         If Value Then
          Editor.MostRecentlySelectedItem = Me
        End If
      End Set
    End Property

    Public ReadOnly Property IsSelectedIndirectly() As Boolean
      Get
        'if I am selected personally, then go no further
        If Selected Then Return True

        'if my parent isn't selected, then nobody is.
        If ParentItem Is Nothing Then Return False
        ' The check walks parents up to the root until a selected one is found.
        Return Me.ParentItem.IsSelectedIndirectly

      End Get
    End Property

    Public Overridable Sub DeselectAll()
      Selected = False
    End Sub

    ''' <summary>
    ''' RemoveItem on the old parent drops the item's lookup entry. The check below then re-adds it,
    ''' so a reparented item stays findable.
    ''' </summary>
    Public Overridable Sub AddItem(ByVal item As BaseItem)
      If Not item.ParentItem Is Me Then
        'change the parent
        If Not IsNothing(item.ParentItem) Then item.ParentItem.RemoveItem(item)
        item.ParentItem = Me
      End If

      If IsNothing(Me.Editor.LookupTable(item.ID)) Then
        'add to lookup table, for FindRecordFromItemID
        Me.Editor.LookupTable.Add(item.ID, item)
      End If

      'if I modify an item, then I am by extension modified too
      IsDirty = True
    End Sub

    Public Overridable Sub RemoveItem(ByVal item As BaseItem)
      ' The removed item keeps its ID, but it can no longer be found through the lookup table.
      item.ParentItem = Nothing     'remove ownership

      'remove this item from the lookup table
      If Me.Editor.LookupTable.ContainsKey(item.id) Then Me.Editor.LookupTable.Remove(item.id)

      'if I modify an item, then I am by extension modified too
      IsDirty = True
    End Sub

    'When I add or remove a marker to myself or any of my children, whenever the items in
    'a cell change, the Cell or TD tag is supposed to know, so that it can insert, remove, or update
    'the text "Drop target here".  If this cell is empty, then the TD tag displays it so that the user
    'knows he can populate this cell with this type of marker, or if the cell is not empty,
    'then it deletes that text.
    Public Overridable Sub FixUpCell(ByVal itemThatChanged As BaseItem)
      'Shortcircuit if I am a cell tag myself
      Select Case Me.TagName
        Case "TD", "TH"
          Return
      End Select

      If Not IsNothing(Me.ParentItem) Then Me.ParentItem.FixUpCell(itemThatChanged)
    End Sub

    'When I add or delete a marker from myself or a child, the row and column it was in
	'may have changed.  If the column is now empty, delete it.  If the column becomes empty, delete it also.
    Public Overridable Sub DeleteRowAndColumnIfEmpty(ByVal item As BaseItem)
    End Sub

    Public Overridable Sub DeleteRowIfEmpty(ByVal item As BaseItem)
    End Sub

    'When I add or delete a marker from myself or a child, the row and column it was in
	'may have changed.  If the column is now empty, delete it.
    Public Overridable Sub DeleteColumnIfEmpty(ByVal item As BaseItem)
    End Sub

    ''' <summary>
    ''' Each call takes a fresh number from the editor, so IDs follow the order of the current pass.
    ''' A changed item marks itself dirty and is rekeyed in the lookup table. Any other item already
    ''' filed under the new ID loses its table entry.
    ''' </summary>
    Public Overridable Sub RenumberIDs()
      Dim newID As String = IDPrefix & _editor.NewID()

      'add the old ID to the lookup table, if it's not in there already
      If Me.Editor.LookupTable.ContainsKey(_ID) = False Then Me.Editor.LookupTable.Add(_ID, Me)

      If _ID = newID Then Exit Sub

      'My value in the source text is different.  Take action to fix this.
      'Also it is possibly necessary to go through my children, if any, and fix their values too.
      IsDirty = True

      Me.Editor.LookupTable.Remove(_ID)

      _ID = newID

      If Me.Editor.LookupTable.ContainsKey(_ID) Then Me.Editor.LookupTable.Remove(_ID)
      If Me.Editor.LookupTable.ContainsKey(_ID) = False Then Me.Editor.LookupTable.Add(_ID, Me)

      UpdateIDAttributes()
    End Sub

    ''' <summary>
    ''' True only for TD and TH.
    ''' </summary>
    Public Function IsTDTagComplete() As Boolean
      Select Case TagName
        Case "TD", "TH"
        Case Else
          Return False
      End Select

      Return True
    End Function
#End Region

  End Class


#End Region


End Class


#End Region


End Namespace
