' Renders one parsed tag of a page template as preview HTML in a StringBuilder, and edits and
' parses that tag's attributes. Plain tags are copied through, with server-control tags rewritten
' into look-alike HTML inputs, selects and text. Generated tags build a cached fragment of
' designer markup (mouse handlers, group boxes, icons, duplicate-name warnings) that is only
' rebuilt while the item is dirty. ReplaceAttribute rewrites the stored tag text, marks the item
' and its parent dirty, and re-parses the attribute map through PopulateAttributeList.
' FindAttributeIndex is shared by the edit methods to locate a whole attribute name rather than a
' suffix of a longer one.
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Web

Imports System.Web.UI
Imports BaseClasses.Utils
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer
Imports GalvaVik.Licensing
Imports GalvaVik.DesignerUI.PageBuilder

Namespace DesignerUI.PageBuilder
    Partial Public Class HTMLEditor
        Inherits HTMLUpdator

        Partial Public Class HTMLItem
            Inherits BaseItem

            ' makes sure start tag id can be calculated
            'map to hold the atributes of the tag within the htmlitem

            Public Overrides Sub AppendPreviewHTML(ByRef builder As System.Text.StringBuilder)
                ' Any exception raised while building the preview goes to the editor's handler at
                ' the end, so the builder keeps whatever was appended before the failure.
                Try
                    ' Commented-out tags add nothing to the preview.
                    If TagIsCommentedOut Then
                        Return
                    End If
                    ' A hidden tag is skipped unless it is a panel whose IsHiddenCount is zero or
                    ' less.
                    If IsTagHidden Then
                        If (IsAPanel = False) OrElse (IsHiddenCount > 0) Then
                            Return
                        End If
                    End If

                    ' Tags without the generator prefix are copied through and leave by the Return
                    ' below, so the cached GEN preview and the dirty flag are only touched for
                    ' generator tags.
                    If Not TagName.StartsWith("GEN:") Then
                        ' Start tags whose name begins with "!" or "%" fail the next test and
                        ' reach the Return without appending anything.
                        If IsStartTag Then
                            If Not TagName.StartsWith("!") AndAlso Not TagName.StartsWith("%") Then
                                ' TagName is compared in upper case here, while the search strings
                                ' passed to ReplaceASPString are written in mixed or lower case.
                                If TagName.StartsWith("BASECLASSES:") Then
                                    ' Each rewrite ends in "<!" so the remainder of the original
                                    ' tag text is left inside an HTML comment marker.
                                    ReplaceASPString(_tagPreviewHTML, "<BaseClasses:TextBox", "<input type=""text""><!")
                                    ReplaceASPString(_tagPreviewHTML, "<BaseClasses:CheckBox", "<input type=""checkbox""><!")
                                    ReplaceASPString(_tagPreviewHTML, "<BaseClasses:FieldValueLabel", "MyText<!")

                                ElseIf TagName.StartsWith("ASP:") Then
                                    ' A radio button list is shown as a fixed three-row table of
                                    ' sample radio buttons, not its real items.
                                    ReplaceASPString(_tagPreviewHTML, "<asp:radiobuttonlist", "<table border=0><tr><td><input type=""radio"">Item 1</td></tr><tr><td><input type=""radio"">Item 2</td></tr><tr><td><input type=""radio"">Item 3</td></tr></table><!")

                                    ReplaceASPString(_tagPreviewHTML, "<asp:textbox", "<input type=""text""><!")
                                    ReplaceASPString(_tagPreviewHTML, "<asp:label", "MyText<!")
                                    ReplaceASPString(_tagPreviewHTML, "<asp:checkbox", "<input type=""checkbox"">CheckboxText<!")

                                    'If editable (not pre populated templates make dropdownlist etc. disabled so that its not enterable to the user
                                    Dim sDisabled As String
                                    ' Drop-down lists are disabled only while the editor reports
                                    ' IsEditable; list boxes below are always disabled.
                                    sDisabled = ""
                                    If Me.Editor.IsEditable Then
                                        sDisabled = " disabled "
                                    End If

                                    ReplaceASPString(_tagPreviewHTML, "<asp:dropdownlist", "<select " & sDisabled & "><!")
                                    ReplaceASPString(_tagPreviewHTML, "<asp:listbox", "<select disabled size=""4""><!")
                                    ReplaceASPString(_tagPreviewHTML, "<asp:listitem", "<option><!")
                                    ReplaceASPString(_tagPreviewHTML, "<asp:listitem", "<option><!")
                                    ReplaceASPString(_tagPreviewHTML, "<asp:listitem", "<option><!")
                                    ReplaceASPString(_tagPreviewHTML, "<asp:listitem", "<option><!")
                                    ReplaceASPString(_tagPreviewHTML, "<asp:listitem", "<option><!")

                                    ReplaceASPString(_tagPreviewHTML, "</asp:listitem", "</option><!")
                                    ReplaceASPString(_tagPreviewHTML, "</asp:listitem", "</option><!")
                                    ReplaceASPString(_tagPreviewHTML, "</asp:listitem", "</option><!")
                                    ReplaceASPString(_tagPreviewHTML, "</asp:listitem", "</option><!")
                                    ReplaceASPString(_tagPreviewHTML, "</asp:listitem", "</option><!")

                                    ReplaceASPString(_tagPreviewHTML, "</asp:radiobuttonlist", "<!")
                                    ReplaceASPString(_tagPreviewHTML, "</asp:dropdownlist", "</select><!")
                                    ReplaceASPString(_tagPreviewHTML, "</asp:listbox", "</select><!")
                                    ReplaceASPString(_tagPreviewHTML, "</asp:listitem", "</option><!")
                                End If
                                ' For a start tag the preview comes first and the encoded source,
                                ' when ShowHTML is on, comes after it.
                                builder.Append(_tagPreviewHTML)
                                If Me.Editor.ShowHTML Then
                                    builder.Append(HttpUtility.HtmlEncode(TagHTML))
                                End If
                                Return 'for non GEN: tags, we want to show this tag
                            End If
                        Else
                            ' End tags of server controls get only the closing-tag rewrites,
                            ' mapping lists to "</select>", items to "</option>", and radio lists
                            ' to nothing visible.
                            If TagName.StartsWith("ASP:") Then
                                ReplaceASPString(_tagPreviewHTML, "</asp:listitem", "</option><!")
                                ReplaceASPString(_tagPreviewHTML, "</asp:radiobuttonlist", "<!")
                                ReplaceASPString(_tagPreviewHTML, "</asp:dropdownlist", "</select><!")
                                ReplaceASPString(_tagPreviewHTML, "</asp:listbox", "</select><!")
                                ReplaceASPString(_tagPreviewHTML, "</asp:listitem", "</option><!")
                            End If
                            ' For end tags the order is reversed: the encoded source is appended
                            ' before the preview text.
                            If Me.Editor.ShowHTML Then
                                builder.Append(HttpUtility.HtmlEncode(TagHTML))
                            End If
                            builder.Append(_tagPreviewHTML)
                        End If
                        Return
                    End If
                    ' From here on only generator tags are handled; their source text is shown
                    ' ahead of the generated preview.
                    If Me.Editor.ShowHTML Then
                        'show original html source (for debugging purpose)
                        builder.Append(HttpUtility.HtmlEncode(TagHTML))
                    End If

                    ' _tagGENPreviewHTML is rebuilt only while IsDirty is set and is reused
                    ' unchanged on later calls; ReplaceAttribute sets the flag on this item and
                    ' its parent.
                    If Me.IsDirty Then
                        ' time to regenerate html
                        Select Case TagName
                            ' Template and comment container tags produce an empty preview of
                            ' their own.
                            Case "GEN:TEMPLATE", "GEN:COMMENT", "GEN:C", "GEN:HEADERTEMPLATE", "GEN:ITEMTEMPLATE", "GEN:ALTERNATINGITEMTEMPLATE"
                                _tagGENPreviewHTML = ""
                            Case Else
                                ' Me("NAME") is read through the attribute map, so it returns an
                                ' empty string when the tag has no NAME attribute.
                                Dim rawName As String = Me("NAME")
                                ' An unnamed tag that is not a panel keeps whatever was cached
                                ' before, and the dirty flag is still cleared further down.
                                If rawName <> "" OrElse IsAPanel Then

                                    Dim compositor As ComponentAttributeGroup = Nothing
                                    ' A record is looked up by item ID; when none exists the item
                                    ' is treated as not a placeholder.
                                    Dim rec As RecordInfo = Me.Editor.FindRecordFromItemID(Me.ID)
                                    Dim isPlaceHolder As Boolean = False
                                    If Not IsNothing(rec) Then
                                        isPlaceHolder = rec.IsPlaceHolder 'only controls (not other panels) return true here...
                                    End If

                                    If Not IsNothing(Me.Editor.ComponentBinding) Then
                                        ' The compositor stays Nothing unless the component
                                        ' binding exists and reports one for this name; PreviewTag
                                        ' then receives Nothing.
                                        If Me.Editor.ComponentBinding.IsCompositorExisting(rawName) Then compositor = PagePropertiesPageUtils.GetCompositor(Me.Editor.ComponentBinding, rawName)
                                    End If

                                    Dim runtimeid As String = Nothing
                                    Dim hoverStyle As String = ""
                                    ' Starts from the editor-wide setting, so when the editor is
                                    ' not selectable no mouse handlers are added at all.
                                    Dim selectable As Boolean = Me.Editor.IsSelectable
                                    ' also check whether the tag can be selectable, if so, we add the mouse handlers

                                    If selectable Then
                                        ' Panels other than the special hidden group are always
                                        ' selectable; for other items only a record marked as a
                                        ' placeholder turns selection off.
                                        If (Me.IsAPanel AndAlso Me.IsGroupAHiddenSpecialOne = False) Then
                                            selectable = True
                                        Else
                                            If Not IsNothing(rec) AndAlso isPlaceHolder Then
                                                selectable = False
                                            Else
                                                selectable = True
                                            End If
                                        End If
                                    End If


                                    If selectable Then
                                        ' The handler names are JavaScript functions expected in
                                        ' the preview page; each passes the element itself so the
                                        ' page script can identify the item.
                                        hoverStyle = " onmousedown=""return OnMouseDown(this);"" onmouseover=""return OnMouseOver(this);"" onmouseup=""return OnMouseUp(this);"" ondrop=""return OnDrop(this);"" ondragenter=""return OnDragEnter();"" ondragover=""return OnDragOver(this);"" ondragleave=""return OnDragLeave(this);"" IGNOREonclick=""return OnClick(this);"" ondblclick=""return DoubleClick(this);"" "
                                    End If

                                    ' When the editor is not selectable, the runtime id becomes
                                    ' the tag's NAME instead of the item ID.
                                    If Not Me.Editor.IsSelectable Then
                                        runtimeid = Me("NAME")
                                        ' IDableTags is searched with the tag name wrapped in
                                        ' semicolons, so only a whole entry of the
                                        ' semicolon-delimited list matches.
                                        If IDableTags.IndexOf(";" & Me.TagName & ";") >= 0 Then
                                            ' give table-like tags no mouse handlers
                                            hoverStyle = ""
                                        End If
                                    End If

                                    ' In template files any handler set is replaced by a single
                                    ' mousedown that shows an alert and cancels the click.
                                    If hoverStyle <> "" AndAlso Me.Editor.IsTemplate Then
                                        ' turn off click for template files
                                        hoverStyle = "onmousedown=""alert('You cannot change the page properties of template files.');return false;"""
                                    End If

                                    ' In Visual Basic a Nothing string compares equal to "", so
                                    ' this also covers the case where runtimeid was never
                                    ' assigned, falling back to the item ID.
                                    If runtimeid = "" Then
                                        runtimeid = Me.ID
                                    End If

                                    _tagGENPreviewHTML = ""
                                    If Me.IsAPanel Then

                                        ' this is a panel tag
                                        _tagGENPreviewHTML = ""

                                        ' In preview mode panels are rendered as their control
                                        ' preview; otherwise a boxed region with a title bar is
                                        ' drawn unless the group is the special hidden one.
                                        If CType(Me.Editor.PreviewMode, Boolean) Then

                                            ' Both sides are upper-cased with the invariant
                                            ' culture, so the comparison ignores letter case.
                                            If BaseClasses.Utils.StringUtils.InvariantUCase(Me.TagName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("GEN:CONTROL")) Then

                                                'This is a user control tag
                                                Dim controlName As String = Me.Editor.GetHtmlAttrib("Group", Me.TagHTML)

                                                ' An unconfigured user control adds nothing in
                                                ' preview mode; a configured one shows its image.
                                                If Not IsGenControlConfigured(controlName) Then
                                                    _tagGENPreviewHTML = _tagGENPreviewHTML & ""
                                                Else

                                                    Dim imageUrl As String = GetImagePath()
                                                    ' The image path is inserted without quotes around
                                                    ' the src value.
                                                    Dim myText As String = "<img src=" & imageUrl & ">"
                                                    _tagGENPreviewHTML = _tagGENPreviewHTML & myText

                                                End If

                                            Else

                                                ' just the name or code for a control
                                                _tagGENPreviewHTML = _tagGENPreviewHTML & PagePropertiesPageUtils.PreviewTag(compositor, rawName, hoverStyle, _
                                                    PagePropertiesPageUtils._HTMLContent, Me.TagHTML, "", _path, False, False, "", runtimeid, Me.Editor.ComponentBinding)

                                            End If

                                            'preview template mode, show regions
                                        ElseIf Not Me.IsGroupAHiddenSpecialOne Then

                                            ' put is as a special tag
                                            Dim actualName As String = Me("NAME")
                                            Dim displayName As String = actualName
                                            Dim extrastuff As String = ""

                                            ' The collapsed header shows "+" and the expanded one
                                            ' "-"; only the expanded header gets the icon cell
                                            ' appended below.
                                            If Me.IsTagCollapsed Then
                                                'collapsed mode
                                                displayName = "<nobr><span  unselectable=""on""  style=""font-family:Verdana; font-size:10px;font-weight: normal;"">" & "&nbsp;<b>+</b>&nbsp;" & actualName & "&nbsp;&nbsp;</span></nobr>"
                                            Else
                                                'expanded mode
                                                displayName = "<nobr><span  unselectable=""on""  style=""font-family:Verdana; font-size:10px;font-weight: normal;"">" & "&nbsp;&nbsp;<b>-</b>&nbsp;" & actualName & "&nbsp;&nbsp;</span></nobr>"

                                                'JAVASCRIPT: Perform these JavaScript functions, preceded by this string
                                                Dim viewCodeJavaScriptCommand As String = "JavaScript:Code(document.all['" & Me.ID & "']);return false;"
                                                ' Each command finds the panel through document.all
                                                ' using the item ID, which is the same ID given to
                                                ' the header cell further down.
                                                Dim viewDocumentationJavaScriptCommand As String = "JavaScript:Telescope(document.all['" & Me.ID & "']);return false;"
                                                Dim configureJavaScriptCommand As String = "JavaScript:Configure(document.all['" & Me.ID & "']);return false;"

                                                'ICONS: Depending on the panel type, display a different set of icons
                                                Dim viewCodeIcon As String = "ButtonCode.gif"
                                                Dim viewDocumentationIcon As String = "ButtonDocumentation.gif"
                                                Dim configureIcon As String = "ButtonConfigure.gif"
                                                ' Right-to-left editors use a mirrored configure
                                                ' icon; the other two icons stay the same.
                                                If Me.Editor.IsRightToLeft Then
                                                    configureIcon = "ButtonConfigureRTL.gif"
                                                End If

                                                'ALT STRINGS: Depending on the panel type, display a different set of Alt Text
                                                Dim viewCodeAltText As String = "View code for this panel's classes and methods."
                                                Dim viewDocumentationAltText As String = "View documentation for this panel's classes and methods."
                                                Dim configureAltText As String = "Configure this panel's fields and filters."
                                                ' Menus and user controls override only the
                                                ' configure tooltip; the code and documentation
                                                ' tooltips are shared.
                                                If Me.TagName = "GEN:MENU" Then
                                                    configureAltText = "Configure this menu."
                                                End If
                                                If Me.TagName = "GEN:CONTROL" Then
                                                    configureAltText = "Configure this panel."
                                                End If

                                                ' Closes the name span and cell and opens a new
                                                ' cell, so the icons sit beside the name in the
                                                ' header row.
                                                displayName = displayName & "</span></td><td>"

                                                Dim isVisibleUserControl As Boolean = False
                                                'Changed configure icon for visible user control tag so that it works as a configure and other link is introduced to do the show/hide
                                                If Me.TagName = "GEN:CONTROL" Then
                                                    ' InStr is case-sensitive here, so only the exact
                                                    ' text Visible="True" marks a visible user control.
                                                    If InStr(Me.TagHTML, "Visible=""True""") <> 0 Then isVisibleUserControl = True

                                                End If

                                                ' insert a row for the configureName and the icons
                                                If Me.TagName = "GEN:MENU" OrElse isVisibleUserControl OrElse Not IsNothing(rec) AndAlso rec.PanelType <> "" Then

                                                    ' The icon row is built for menus, visible user
                                                    ' controls, or when a record with a non-empty panel
                                                    ' type exists, since AndAlso binds tighter than
                                                    ' OrElse; user controls get only the configure icon.
                                                    If Me.TagName <> "GEN:CONTROL" Then
                                                        displayName = displayName & "<a href="""" onmousedown=""" & viewCodeJavaScriptCommand & """ title=""" & viewCodeAltText & """><img align=""bottom"" border=0 src=""file://" & CommonUtils.GetDesignerPath("DesignerUI\PageBuilder\Browser", viewCodeIcon).Replace("\", "/") & """></a>"
                                                        displayName = displayName & "<a href="""" onmousedown=""" & viewDocumentationJavaScriptCommand & """ title=""" & viewDocumentationAltText & """><img align=""bottom"" border=0 src=""file://" & CommonUtils.GetDesignerPath("DesignerUI\PageBuilder\Browser", viewDocumentationIcon).Replace("\", "/") & """></a>"
                                                    End If

                                                    displayName = displayName & "<a href="""" onmousedown=""" & configureJavaScriptCommand & """ title=""" & configureAltText & """><img align=""bottom"" border=0 src=""file://" & CommonUtils.GetDesignerPath("DesignerUI\PageBuilder\Browser", configureIcon).Replace("\", "/") & """></a>"

                                                    ' User controls also get an image row in extrastuff,
                                                    ' which is placed inside the group table when it is
                                                    ' expanded.
                                                    If BaseClasses.Utils.StringUtils.InvariantUCase(Me.TagName).Equals(BaseClasses.Utils.StringUtils.InvariantUCase("GEN:CONTROL")) Then
                                                        Dim imageUrl As String = ""
                                                        imageUrl = GetImagePath()

                                                        Dim controlName As String = Me.Editor.GetHtmlAttrib("Group", Me.TagHTML)
                                                        ' If doesn't have a code behing file, remove it from COMPOSITOR
                                                        If Not DoesCodeBehindFileExists() Then
                                                            ' A control without a code-behind file is passed to
                                                            ' RemoveCompositor before the configured check below
                                                            ' runs.
                                                            RemoveCompositor(controlName, True)
                                                        End If

                                                        If Not IsGenControlConfigured(controlName) Then
                                                            ' 20/16/12/8/4/2
                                                            Dim transper As String = "20"
                                                            ' An unconfigured control's image is drawn faded; a
                                                            ' configured one is drawn at full opacity on the
                                                            ' next branch.
                                                            extrastuff = extrastuff & "<tr><td><span style=""float:left;" & _
                                                            "filter:alpha(opacity=" & transper & ");" & _
                                                            "-moz-opacity:." & transper & ";" & _
                                                            "opacity:." & transper & ";""><img src=" & imageUrl & "></span></td></tr>"
                                                        Else
                                                            extrastuff = extrastuff & "<tr><td><img src=" & imageUrl & "></td></tr>"
                                                        End If

                                                    End If
                                                End If

                                            End If

                                            ' A start tag opens an outer table and a header table;
                                            ' the header cell carries the item ID, the name span
                                            ' gets ID plus "TXT", and the body table gets ID plus
                                            ' "GRP".
                                            If Me.IsStartTag Then
                                                Dim gid As String = ID & "GRP"
                                                Dim eid As String = ID & "TXT"

                                                Dim tdMove As String = ""
                                                ' Used as the header cell's tooltip.
                                                tdMove = "Drag and drop to move " & actualName & ".  Double-click to expand or collapse."

                                                _tagGENPreviewHTML = _tagGENPreviewHTML & "<table  unselectable=""on""  border=0 cellpadding=0 cellspacing=2><tr><td>"

                                                ' The header cell highlights in blue on hover and
                                                ' returns to silver on mouse-out, unless its
                                                ' ISDToggledOn flag is set, which lets the page
                                                ' script keep a selected header highlighted.
                                                _tagGENPreviewHTML = _tagGENPreviewHTML & "<table  unselectable=""on""  border=0 cellpadding=0 cellspacing=0><tr><td title=""" & tdMove & """ onmouseover=""this.style.cursor=window.ISDMouseCursor;if (!this.ISDToggledOn) { this.style.backgroundColor='blue';this.style.color='white';}"" onmouseout=""if (!this.ISDToggledOn) { this.style.backgroundColor='silver';this.style.color='black';}"" bgcolor=""silver"" style=""color:black;"" bordercolor=""silver"" ISDISGROUP=""true"" ID=""" & ID & """ ISDID=""" & ID & """  unselectable=""on"" " & hoverStyle & ">"
                                                _tagGENPreviewHTML = _tagGENPreviewHTML & "<span ISDNAME=""" & actualName & """ ID=""" & eid & """ ISDID=""" & eid & """  unselectable=""on"" >" & displayName
                                                _tagGENPreviewHTML = _tagGENPreviewHTML & "</td></tr></table>"

                                                ' Only an expanded group opens a body table; a
                                                ' collapsed one shows just the header row.
                                                If Not Me.IsTagCollapsed Then
                                                    ' the handlers of the inner cell act on the group cell
                                                    Dim hoverStyle2 As String = hoverStyle
                                                    ' Replacing "this" makes the body cell's handlers
                                                    ' act on the header cell found by the item ID, and
                                                    ' double-click calls DoubleClick2 instead.
                                                    hoverStyle2 = hoverStyle2.Replace("this", "document.all['" & Me.ID & "']")
                                                    hoverStyle2 = hoverStyle2.Replace("DoubleClick(", "DoubleClick2(")
                                                    ' extrastuff rows, such as a user control's image,
                                                    ' go above the content cell of the body table.
                                                    _tagGENPreviewHTML = _tagGENPreviewHTML & "<table ID=""" & gid & """ ISDID=""" & gid & """ bordercolor=""silver"" border=0 cellspacing=0 cellpadding=2 style=""border: solid silver 1px"">" & extrastuff & "<tr><td  unselectable=""on"" " & hoverStyle2 & " border=0>"

                                                    ' Placeholder content is wrapped in a
                                                    ' half-transparent span that is closed in the
                                                    ' closing branch below.
                                                    If isPlaceHolder Then
                                                        _tagGENPreviewHTML = _tagGENPreviewHTML & "<span style=""float:left;filter:alpha(opacity=50);-moz-opacity:.50;opacity:.50;"">"
                                                    End If

                                                    ' Menus render their content inside the start tag,
                                                    ' because the closing branch below also runs for a
                                                    ' menu start tag and finishes the box in the same
                                                    ' pass.
                                                    If Me.TagName = "GEN:MENU" AndAlso Me.IsAPanel Then
                                                        _tagGENPreviewHTML = _tagGENPreviewHTML & PagePropertiesPageUtils.PreviewTag(compositor, rawName, hoverStyle, _
                                                            PagePropertiesPageUtils._HTMLContent, Me.TagHTML, "", _path, False, False, "", runtimeid & "UNNEEDED", Me.Editor.ComponentBinding)
                                                    End If
                                                End If
                                            End If


                                            ' Closing markup is emitted for end tags, for menus,
                                            ' and for collapsed start tags, so a collapsed group
                                            ' is opened and closed by its start tag alone.
                                            If Not Me.IsStartTag OrElse Me.TagName = "GEN:MENU" OrElse Me.IsTagCollapsed Then
                                                ' Matches the placeholder span opened for expanded
                                                ' start tags.
                                                If isPlaceHolder Then
                                                    _tagGENPreviewHTML = _tagGENPreviewHTML & "</span>"
                                                End If

                                                ' The body table only exists when the group is
                                                ' expanded, so only then is it closed.
                                                If Not Me.IsTagCollapsed Then
                                                    _tagGENPreviewHTML = _tagGENPreviewHTML & "</td></tr></table>"
                                                End If

                                                ' Closes the outer table opened at the start tag.
                                                _tagGENPreviewHTML = _tagGENPreviewHTML & "</td></tr></table>"

                                                ' ParentItem is dereferenced without a check; a
                                                ' Nothing parent raises an exception that the Catch
                                                ' passes to the editor. A TR parent adds "</td>" and
                                                ' a TABLE parent adds "</td></tr>".
                                                Select Case Me.ParentItem.TagName
                                                    Case "TR"
                                                        _tagGENPreviewHTML = _tagGENPreviewHTML & "</td>"
                                                    Case "TABLE"
                                                        _tagGENPreviewHTML = _tagGENPreviewHTML & "</td></tr>"
                                                    Case Else
                                                        ' otherwise, don't do anything...
                                                End Select
                                            End If

                                        End If 'preview template mode
                                    Else
                                        ' this is a control tag

                                        If TagName <> "GEN:MENU" OrElse Me.IsAPanel Then
                                            ' IsAPanel is false in this branch, so the test
                                            ' reduces to leaving out non-panel menus.
                                            _tagGENPreviewHTML = _tagGENPreviewHTML & PagePropertiesPageUtils.PreviewTag(compositor, rawName, hoverStyle, _
                                                PagePropertiesPageUtils._HTMLContent, Me.TagHTML, "", _path, False, False, "", runtimeid, Me.Editor.ComponentBinding)
                                        End If

                                        ' The duplicate-name check runs only while the editor
                                        ' reports IsEditable.
                                        If Me.Editor.IsEditable Then
                                            ' preview mode (and not pre-populated templates) realized duplicate name checks...

                                            Dim count As Integer = Me.Editor.GetNumberOfGENStartTags(Me("NAME"))

                                            ' A raw count above one is not enough: names are
                                            ' counted separately in item and alternating item
                                            ' templates, so the same name in one of each is
                                            ' allowed.
                                            If count > 1 Then
                                                ' check if this is multiple names, counted separately inside alternating item templates

                                                Dim list As ArrayList = Me.Editor.LookupList
                                                Dim normalCount As Integer = 0
                                                Dim alternateCount As Integer = 0
                                                Dim totalCount As Integer = count
                                                Dim inAlternateItemTemplate As Boolean = False
                                                Dim inCurrentItemTemplate As Boolean = False

                                                Dim listEntry As BaseItem
                                                ' The walk goes through LookupList in document
                                                ' order, switching the template flag at item and
                                                ' alternating item template start tags.
                                                For Each listEntry In list

                                                    Dim namedItem As HTMLItem
                                                    If listEntry.IsStartTag Then
                                                        Select Case listEntry.TagName
                                                            Case "GEN:ITEMTEMPLATE"
                                                                ' The flag changes only at these start tags, so
                                                                ' items after an alternating template stay in the
                                                                ' alternate count until the next item template
                                                                ' starts.
                                                                inAlternateItemTemplate = False
                                                            Case "GEN:ALTERNATINGITEMTEMPLATE"
                                                                inAlternateItemTemplate = True
                                                            Case Else
                                                                ' Every other start entry is cast to HTMLItem; an
                                                                ' entry of another type would throw and be handled
                                                                ' by the Catch.
                                                                namedItem = CType(listEntry, HTMLItem)
                                                                If namedItem("NAME") = rawName Then
                                                                    If inAlternateItemTemplate Then
                                                                        alternateCount += 1
                                                                        ' Marks that this item itself sits in an alternating
                                                                        ' template, so the alternate count is used for it.
                                                                        If namedItem Is Me Then
                                                                            inCurrentItemTemplate = True
                                                                        End If
                                                                    Else
                                                                        normalCount += 1
                                                                    End If
                                                                End If
                                                        End Select
                                                    End If
                                                Next

                                                ' Example: one copy of a name in each template gives
                                                ' normalCount 1 and alternateCount 1, so neither
                                                ' copy is warned; two copies in the item template
                                                ' give normalCount 2 and a warning.
                                                If inCurrentItemTemplate Then
                                                    totalCount = alternateCount
                                                Else
                                                    totalCount = normalCount
                                                End If

                                                If totalCount > 1 Then
                                                    'found duplicate !!!!
                                                    Dim shortWarning As String = "At least one other item on this page is also named " & Me("NAME") & "."
                                                    ' The same message is used for the alert and the
                                                    ' image's alt text.
                                                    _tagGENPreviewHTML = _tagGENPreviewHTML & "<a href=""JavaScript:alert('" & shortWarning & "');return false;""><img border=0 align=""ABSBOTTOM"" src=""file://" & CommonUtils.GetDesignerPath("DesignerUI\PageBuilder\Browser", "warning.gif") & """ alt=""" & shortWarning & """></a>"
                                                End If

                                            End If
                                        End If


                                    End If

                                End If


                        End Select

                        ' Clearing the flag makes later calls reuse the cached fragment until
                        ' something marks the item dirty again.
                        Me.IsDirty = False
                    End If
                    ' generate the actual preview html
                    builder.Append(_tagGENPreviewHTML)

                Catch ex As Exception

                    ' Exceptions are passed to the editor rather than thrown to the caller.
                    Me.Editor.HandleException(ex)

                End Try
            End Sub

            'attributes methods

            Public Sub RemoveAttribute(ByVal name As String)
                'determine whether the attribute with the name given exists

                If Me(name) = "" Then
                    ' An attribute that is absent, or present with an empty value, leaves the tag
                    ' text unchanged.
                    Return
                End If

                'look for the attribute in the tag html that is only and only equal to it
                'for instance, for Name=, it can not be FieldName="
                Dim pattern As String = name.ToUpper(CultureInfo.InvariantCulture) & "=" & ControlChars.Quote
                ' Invariant upper-casing keeps the string length, so indexes found in the
                ' upper-cased copy are valid in _tagHTML. The first match after whitespace is
                ' used, and only double-quoted values are found.
                Dim startIndex As Integer = FindAttributeIndex(pattern)
                ' No double-quoted match preceded by whitespace means nothing is removed, even if
                ' the map holds a value.
                If startIndex < 0 Then
                    Return
                End If
                'look for the closing quote of the value
                Dim endIndex As Integer = _tagHTML.ToUpper(CultureInfo.InvariantCulture).IndexOf(ControlChars.Quote, startIndex + pattern.Length)
                ' An unterminated value is left alone.
                If endIndex < 0 Then
                    Return
                End If
                'get rid of the attribute
                _tagHTML = _tagHTML.Substring(0, startIndex) & _tagHTML.Substring(endIndex + 1)
                _attributes.Remove(name)
            End Sub

            ''' <summary>
            ''' Updates an existing double-quoted attribute, or appends a new one when the attribute
            ''' has no value and is not found, then rebuilds the attribute map from the new tag
            ''' text.
            ''' </summary>
            Public Sub ReplaceAttribute(ByVal name As String, ByVal value As String)
                'determine whether the attribute with the name given exists

                'look for the attribute in the tag html that is only and only equal to it
                'for instance, for Name=, it can not be FieldName="


                ' Me(name) runs first, so the attribute map is parsed before the tag text is searched.
                Dim valueIsEmpty As Boolean = (Me(name) = "")
                ' The pattern includes the opening quote, so single-quoted or unquoted values are
                ' not found and are neither replaced nor appended.
                Dim pattern As String = name.ToUpper(CultureInfo.InvariantCulture) & "=" & ControlChars.Quote
                Dim startIndex As Integer = FindAttributeIndex(pattern)
                ' A new attribute is added only when the value is empty and no quoted occurrence
                ' exists; an attribute written with an empty quoted value is replaced in place
                ' instead.
                If valueIsEmpty AndAlso startIndex < 0 Then
                    'need to creat a new attribute
                    Dim index As Integer = _tagHTML.LastIndexOf(">")
                    If (index >= 0) Then
                        _tagHTML = _tagHTML.Substring(0, index) & " " & name & "=" & ControlChars.Quote & value & ControlChars.Quote & ">"
                        ' Both this item and its parent are marked dirty so their cached GEN
                        ' previews are rebuilt on the next render.
                        Me.IsDirty = True
                        If Not IsNothing(Me.ParentItem) Then
                            Me.ParentItem.IsDirty = True
                        End If
                    End If
                    ' The map is cleared and re-parsed even when no ">" was found.
                    _attributes = Nothing
                    PopulateAttributeList()
                    Return
                End If

                If startIndex < 0 Then
                    Return
                End If
                'look for the closing quote of the value
                Dim endIndex As Integer = _tagHTML.ToUpper(CultureInfo.InvariantCulture).IndexOf(ControlChars.Quote, startIndex + pattern.Length)
                If endIndex < 0 Then
                    Return
                End If

                'put the attribute with the new value
                _tagHTML = _tagHTML.Substring(0, startIndex) & name & "=" & ControlChars.Quote & value & _tagHTML.Substring(endIndex)
                Me.IsDirty = True
                If Not IsNothing(Me.ParentItem) Then
                    Me.ParentItem.IsDirty = True
                End If
                ' Discarding the map forces PopulateAttributeList to parse the rewritten text, so
                ' later reads see the new value.
                _attributes = Nothing
                PopulateAttributeList()
            End Sub

            ''' <summary>
            ''' Returns the index of the first match of pattern in the upper-cased tag text that is
            ''' at position zero or follows whitespace, or -1 when there is none.
            ''' </summary>
            Private Function FindAttributeIndex(ByVal pattern As String) As Integer
                Dim upper As String = _tagHTML.ToUpper(CultureInfo.InvariantCulture)
                Dim idx As Integer = upper.IndexOf(pattern)
                ' A match preceded by a visible character is part of a longer name; e.g. searching
                ' NAME=" in <x FieldName="a" Name="b"> skips the match inside FIELDNAME and finds
                ' the one after the space.
                While idx > 0 AndAlso upper.Chars(idx - 1) > " "c
                    idx = upper.IndexOf(pattern, idx + 1)
                End While
                Return idx
            End Function

            ''' <summary>
            ''' Adds the name with its value, or overwrites the existing value, so a name parsed
            ''' twice keeps the last value.
            ''' </summary>
            Public Sub PopulateAttribute(ByVal name As String, ByVal value As String)
                If _attributes.ContainsKey(name) Then
                    _attributes(name) = value
                Else
                    _attributes.Add(name, value)
                End If
            End Sub

            'parse the tag and extract attributes out
            Private Sub PopulateAttributeList()
                Dim c As Char
                ' Parsing happens only when the map is Nothing; callers reset it to Nothing to
                ' force a re-parse after the tag text changes.
                If IsNothing(_attributes) Then
                    _attributes = New Hashtable
                    Dim i As Integer
                    ' Under Option Strict Off, GetValue returns Object and is converted back to
                    ' Char in each read below.
                    Dim charArray As Char() = CType(_tagHTML, Char())

                    ' Because the tag text starts with "<", index TagName.Length is the last
                    ' character of the name, and the loop then moves to the first whitespace; e.g.
                    ' in <GEN:X Name="A" Size=3> it stops at index 6.
                    i = Me.TagName.Length
                    'first look for the first whitespace
                    While (i < charArray.Length)
                        c = charArray.GetValue(i)
                        If c <= " "c Then
                            Exit While
                        End If
                        i = i + 1
                    End While

                    ' Each pass reads one attribute: skip whitespace, read the name up to "=",
                    ' whitespace or ">", then read the value; in the example NAME is read from
                    ' indexes 7 to 10.
                    While i < charArray.Length
                        ' then skip all whitespace
                        While i < charArray.Length
                            c = charArray.GetValue(i)
                            If c > " "c Then
                                Exit While
                            End If
                            i = i + 1
                        End While

                        'ok, now we have reached the attribute name, now skip to the = or whitespace...
                        Dim nameStartIndex As Integer = i
                        While i < charArray.Length
                            c = charArray.GetValue(i)
                            If c = "="c OrElse c <= " "c OrElse c = ">"c Then
                                Exit While
                            End If
                            i = i + 1
                        End While

                        Dim nameEndIndex As Integer = i
                        Dim aname As String = ""
                        If nameStartIndex <> nameEndIndex Then
                            Dim len As Integer = _tagHTML.Length
                            If nameStartIndex >= 0 AndAlso nameStartIndex < len AndAlso nameEndIndex - nameStartIndex > 0 Then
                                ' Names are stored upper-cased with the invariant culture, while
                                ' values keep their original case.
                                aname = _tagHTML.Substring(nameStartIndex, nameEndIndex - nameStartIndex).ToUpper(CultureInfo.InvariantCulture)
                            End If
                        End If
                        Dim value As String
                        ' ok, now there are leading white space and =
                        ' skip to the leading quote
                        If c <= " "c Then
                            While i < charArray.Length
                                c = charArray.GetValue(i)
                                If c > " "c Then
                                    Exit While
                                End If
                                i = i + 1
                            End While
                        End If
                        If c = "="c Then
                            i = i + 1
                            While i < charArray.Length
                                c = charArray.GetValue(i)
                                If c > " "c Then
                                    Exit While
                                End If
                                i = i + 1
                            End While
                        End If
                        ' A ">" right after a name ends parsing; a bare name at the end is stored
                        ' with an empty value.
                        If c = ">"c Then
                            If (aname = "") Then
                                Exit While 'no need to go further
                            Else
                                Me.PopulateAttribute(aname, "")
                                Exit While 'no need to go further
                            End If
                        End If

                        While i < charArray.Length
                            c = charArray.GetValue(i)
                            If c > " "c Then
                                Exit While
                            End If
                            i = i + 1
                        End While
                        ' valueStartIndex points at the first character of the value, or at its
                        ' opening quote, and i moves one past it before scanning.
                        Dim valueStartIndex As Integer = i
                        i = i + 1
                        Dim valueEndIndex As Integer = i
                        ' ok, now we have reached the leading quote, check to see whether it is double, single or no quote
                        If c = """" Then
                            valueStartIndex = valueStartIndex + 1
                            While i < charArray.Length
                                c = charArray.GetValue(i)
                                If c = """"c Then
                                    Exit While
                                End If
                                i = i + 1
                            End While
                        ElseIf c = "'" Then
                            valueStartIndex = valueStartIndex + 1
                            While i < charArray.Length
                                c = charArray.GetValue(i)
                                If c = "'"c Then
                                    Exit While
                                End If
                                i = i + 1
                            End While
                        Else
                            ' An unquoted value ends at whitespace or ">"; in the example Size=3
                            ' gives "3", ending at the ">" at index 22.
                            While i < charArray.Length
                                c = charArray.GetValue(i)
                                If c <= " "c OrElse c = ">"c Then
                                    Exit While
                                End If
                                i = i + 1
                            End While
                        End If
                        valueEndIndex = i
                        value = ""
                        ' Equal indexes give an empty value, as with Name="" where the closing
                        ' quote follows the opening one directly.
                        If valueStartIndex <> valueEndIndex Then
                            Dim len As Integer = _tagHTML.Length
                            If valueStartIndex >= 0 AndAlso valueStartIndex < len AndAlso valueEndIndex - valueStartIndex > 0 Then
                                value = _tagHTML.Substring(valueStartIndex, valueEndIndex - valueStartIndex)
                            End If
                        End If
                        If aname <> "" Then
                            Me.PopulateAttribute(aname, value)
                        End If
                        ' Steps past the closing quote, or past the character that ended an
                        ' unquoted value, before the next attribute is read.
                        i = i + 1
                    End While
                End If
            End Sub

        End Class

    End Class

End Namespace
