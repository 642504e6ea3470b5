Imports System.IO
Imports System.Text
Imports System.Xml
Imports BaseClasses.Utils

Namespace Designer
    Partial Friend Class ProjectUpgrader

#Region "Upgrade related functions"

        ''' <summary>
        ''' Upgrades one page by editing its markup in currentHtml in place and rewriting the page's
        ''' sibling .xml component definition. The markup is parsed into an XML tree and passed
        ''' through the sign-in USE retargeting, table and record grouping, selection toggles,
        ''' button consumers, attribute normalization and paging conversion. The edited markup is
        ''' then parsed again so that CollectGenNames sees the changed tags. Finally the definition
        ''' is written or deferred. currentHtml itself is never written to disk here.
        ''' </summary>
        Private Sub UpgradePageDesign(ByVal htmlFile As String, ByVal currentHtml As System.Text.StringBuilder)
            Dim xmlref As System.Xml.XmlElement = Nothing
            ' Load current.html
            Dim imlVisitor As GalvaVik.Designer.Y.MarkupLoader = New GalvaVik.Designer.Y.MarkupLoader
            ' ParseDocument takes the markup text and an extension. IsdXmlSerializer then turns
            ' the parsed tree into an XmlElement, so that SelectGenNodes can query GEN tags with a
            ' namespace manager.
            Dim IsdRoot As GalvaVik.Designer.ImlParser.IsdRootElement = imlVisitor.ParseDocument(currentHtml.ToString, ".html")

            Dim actVisitor As GalvaVik.Designer.ImlParser.IsdXmlSerializer = New GalvaVik.Designer.ImlParser.IsdXmlSerializer
            xmlref = actVisitor.Visit(IsdRoot)

            ' The manager must use the NameTable of the serialized document, and the GEN prefix is
            ' bound to the serializer's namespace URI. Both steps are repeated after the reparse
            ' further down, because a new document brings a new NameTable.
            Dim nsmgr As System.Xml.XmlNamespaceManager = New System.Xml.XmlNamespaceManager(xmlref.OwnerDocument.NameTable)
            nsmgr.AddNamespace("GEN", GalvaVik.Designer.ImlParser.IsdXmlSerializer.NameSpaceUri)

            ' A missing config value becomes "" so that the string calls below cannot fail.
            ' Example: "/Folder/Page.aspx" becomes "\folder\page.html", then "folder\page.html"
            ' once the leading backslash is dropped, and is finally joined to ProjectPath.
            Dim currentref As String = If(GalvaVik.Designer.DesignerContext.GetConfigValueKey6(), "")
            Dim staticSIpage As String = BaseClasses.Utils.StringUtils.InvariantLCase(currentref).Replace("/", "\").Replace(".aspx", ".html")
            If staticSIpage.StartsWith("\", StringComparison.InvariantCulture) Then
                staticSIpage = staticSIpage.Substring(1)
            End If
            Dim sipage As String = Me.ProjectPath & "\" & staticSIpage
            ' The paths are compared case-insensitively. The USE references are retargeted only
            ' when htmlFile is this configured page.
            If BaseClasses.Utils.StringUtils.InvariantLCase(htmlFile) = BaseClasses.Utils.StringUtils.InvariantLCase(sipage) Then
                ' update sign_in.html's use reference to match the new name
                Dim useControls As System.Xml.XmlNodeList = Me.SelectGenNodes(xmlref, "USE", nsmgr, True)
                ' Each USE element whose FILE attribute contains SignIn_Control.html, in any case,
                ' is rewritten in the raw markup text.
                For Each useControl As System.Xml.XmlElement In useControls
                    Dim filename As String = useControl.GetAttribute("GEN:FILE")
                    If StringUtils.InvariantLCase(filename).IndexOf(StringUtils.InvariantLCase("SignIn_Control.html"), StringComparison.InvariantCulture) > -1 Then
                        ' filename is lower-cased before the Replace, so only the control name
                        ' keeps mixed case. For example, "Shared/SignIn_Control.html" becomes
                        ' "shared/SignIn_Control.ascx".
                        Dim newfilename As String = StringUtils.InvariantLCase(filename).Replace(StringUtils.InvariantLCase("SignIn_Control.html"), "SignIn_Control.ascx")
                        Dim currentfileList As String = StringUtils.InvariantLCase(currentHtml.ToString)
                        Dim oldusectl As String = "<gen:use file=" & """" & StringUtils.InvariantLCase(filename) & """"
                        Dim newusectl As String = "<GEN:USE FILE=" & """" & newfilename & """"
                        ' The search runs on a lower-cased copy. The offset is then reused on the
                        ' original text, which relies on InvariantLCase keeping the string's
                        ' length.
                        Dim offset As Integer = currentfileList.IndexOf(oldusectl, StringComparison.InvariantCulture)
                        If offset > -1 Then
                            ' The original-case span is cut out so that the Replace below matches
                            ' the text exactly as written. StringBuilder.Replace changes every
                            ' occurrence of that text, not only the one found at offset.
                            Dim actualContent As String = currentHtml.ToString.Substring(offset, oldusectl.Length)
                            currentHtml.Replace(actualContent, newusectl)
                        End If
                    End If
                Next
            End If

            ' The definition sits next to the page, with .xml in place of .html, and the whole
            ' path is lower-cased. Without that file the method returns here, but any USE
            ' retargeting above has already changed currentHtml.
            Dim xmlFile As String = StringUtils.InvariantLCase(htmlFile).Replace(".html", ".xml")
            If System.IO.File.Exists(xmlFile) = False Then Exit Sub
            Dim strContents As String = GalvaVik.Designer.DesignerUtilities.ToDisplayPath(xmlFile)
            Dim currentXmlCdf As New System.Text.StringBuilder(strContents)
            ' References inside the definition text are switched to .ascx before parsing, matching
            ' the markup change. This Replace is case-sensitive.
            currentXmlCdf.Replace("SignIn_Control.html", "SignIn_Control.ascx")

            Dim currentCdf As ComponentDefinitions.ComponentDefinition = New ComponentDefinitions.ComponentDefinition()
            currentCdf.FromStrXml(currentXmlCdf.ToString)

            ' Table and Record elements both go through ApplyGroupNameToChildren against the same
            ' definition, tables first.
            Dim tabCompositors As System.Xml.XmlNodeList = Me.SelectGenNodes(xmlref, "Table", nsmgr, True)
            Me.ApplyGroupNameToChildren(currentCdf, tabCompositors, nsmgr)

            Dim buttonCompositors As System.Xml.XmlNodeList = Me.SelectGenNodes(xmlref, "Record", nsmgr, True)
            Me.ApplyGroupNameToChildren(currentCdf, buttonCompositors, nsmgr)

            Dim itemCompositors As System.Xml.XmlNodeList = Me.SelectGenNodes(xmlref, "ItemTemplate", nsmgr, True)
            Dim listOfTables As New System.Collections.ArrayList
            ' A table is listed when one of its direct ItemTemplate children holds Selection
            ' elements. The table's GEN:NAME is recorded, so a table with several such templates
            ' appears once per template.
            For Each itemElement As System.Xml.XmlElement In itemCompositors

                If itemElement.ParentNode.Name = "GEN:TABLE" = True Then
                    Dim selectionCompositors As System.Xml.XmlNodeList = Me.SelectGenNodes(itemElement, "Selection", nsmgr, False)
                    If selectionCompositors.Count > 0 Then
                        Dim tablename As String = itemElement.ParentNode.Attributes("GEN:NAME").Value

                        listOfTables.Add(tablename)
                    End If
                End If
            Next
            ' ApplySelectionToggles edits currentHtml and may add new Selection compositors to
            ' currentCdf.
            If listOfTables.Count > 0 Then
                Me.ApplySelectionToggles(currentHtml, listOfTables, currentCdf)
            End If


            ' Button, ImageButton and LinkButton elements all receive the same consumer and
            ' delete-confirm rewrite.
            Dim buttonsn As System.Xml.XmlNodeList = Me.SelectGenNodes(xmlref, "Button", nsmgr, True)
            Me.ApplyButtonConsumers(currentCdf, buttonsn)

            Dim imagebuttonsn As System.Xml.XmlNodeList = Me.SelectGenNodes(xmlref, "ImageButton", nsmgr, True)
            Me.ApplyButtonConsumers(currentCdf, imagebuttonsn)

            Dim linkbuttonsn As System.Xml.XmlNodeList = Me.SelectGenNodes(xmlref, "LinkButton", nsmgr, True)
            Me.ApplyButtonConsumers(currentCdf, linkbuttonsn)

            ' This normalization runs over every compositor in the definition, not only over those
            ' found in the markup.
            Me.NormalizeControlAttributes(currentCdf)

            Dim pagingcontrolElements As System.Xml.XmlNodeList = Me.SelectGenNodes(xmlref, "PagingControl", nsmgr, True)
            ' The paging step changes both the markup text (paging tags become labels) and the
            ' definition.
            Me.ApplyPagingControls(currentCdf, currentHtml, pagingcontrolElements, nsmgr)

            ' must re-scan now and reload the xmlref before calling CollectGenNames so that updated compositors get picked up.
            IsdRoot = imlVisitor.ParseDocument(currentHtml.ToString, ".html")
            ' The freshly parsed tree replaces the old XML. The old tree no longer matches
            ' currentHtml after the selection and paging edits.
            xmlref = actVisitor.Visit(IsdRoot)
            nsmgr = New System.Xml.XmlNamespaceManager(xmlref.OwnerDocument.NameTable)
            nsmgr.AddNamespace("GEN", GalvaVik.Designer.ImlParser.IsdXmlSerializer.NameSpaceUri)

            ' CollectGenNames reads the refreshed tree together with the updated definition.
            Me.CollectGenNames(xmlref, currentCdf, nsmgr)

            ' With deferred writes, the definition is not printed here. If CheckIfSaveSuccess fails, the
            ' path is recorded in PendingFiles, which must already exist.
            If ProjectUpgrader.DeferWrites = True Then
                If GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(xmlFile, False, False, "saved") = False Then
                    ProjectUpgrader.PendingFiles.Add(xmlFile)
                End If
            Else
                ' Without deferral, the definition overwrites the .xml file immediately.
                currentCdf.PrintToFile(xmlFile)
            End If
        End Sub
        ''' <summary>
        ''' For each element whose GEN:NAME has a compositor, this method resolves the
        ''' "parent:table" and "parent:record" placeholders in Button-Consumers and Consumers to the
        ''' name of the immediate parent element. For example, a button directly inside
        ''' &lt;GEN:TABLE NAME="Orders"&gt; whose Button-Consumers is "parent:table" gets "Orders".
        ''' It also gives DeleteRecord buttons inside a Table compositor a resource-based
        ''' confirmation. Despite its name, tabCompositors receives button lists.
        ''' </summary>
        Private Sub ApplyButtonConsumers(ByVal currentCdf As ComponentDefinitions.ComponentDefinition, ByVal tabCompositors As System.Xml.XmlNodeList)
            Dim tableComponent As ComponentDefinitions.ComponentAttributeGroup
            For Each xcompositor As System.Xml.XmlElement In tabCompositors
                Dim tablename As String = xcompositor.GetAttribute("GEN:NAME")
                ' Elements without a matching compositor are skipped. An element without GEN:NAME
                ' yields "" from GetAttribute.
                If currentCdf.IsCompositorExisting(tablename) = True Then
                    tableComponent = currentCdf.GetCompositor(tablename)
                    If tableComponent.IsPropertyExists("Button-Consumers", False) = True Then
                        Dim consumerValue As String = tableComponent.GetPropertyString("Button-Consumers", False)
                        ' The placeholder is compared case-insensitively. If the immediate parent
                        ' is not the matching container kind, the value is left unchanged.
                        If StringUtils.InvariantLCase(consumerValue) = StringUtils.InvariantLCase("parent:table") = True Then
                            ' these are in a grid consume this record
                            If xcompositor.ParentNode IsNot Nothing Then
                                ' Node names are compared case-sensitively against the upper-case
                                ' form.
                                If xcompositor.ParentNode.Name = "GEN:TABLE" = True Then
                                    ' the logic for grid needs the grid name to be set - so set it

                                    Dim containerName As String = xcompositor.ParentNode.Attributes("GEN:NAME").Value
                                    tableComponent.CreateOrUpdatePassthroughAttribute("Button-Consumers", containerName)
                                End If
                            End If

                        End If
                        If StringUtils.InvariantLCase(consumerValue) = StringUtils.InvariantLCase("parent:record") = True Then
                            ' these are in a record consume this record
                            If xcompositor.ParentNode IsNot Nothing Then
                                If xcompositor.ParentNode.Name = "GEN:RECORD" = True Then
                                    ' the logic for record needs the record name to be set - so set it

                                    Dim recordName As String = xcompositor.ParentNode.Attributes("GEN:NAME").Value
                                    tableComponent.CreateOrUpdatePassthroughAttribute("Button-Consumers", recordName)
                                End If
                            End If
                        End If
                    End If
                    ' The plain Consumers property is resolved by the same rules, independently of
                    ' Button-Consumers.
                    If tableComponent.IsPropertyExists("Consumers", False) = True Then
                        Dim consumerValue As String = tableComponent.GetPropertyString("Consumers", False)
                        If StringUtils.InvariantLCase(consumerValue) = StringUtils.InvariantLCase("parent:table") Then
                            ' these are in a grid consume this record
                            If xcompositor.ParentNode IsNot Nothing Then
                                If xcompositor.ParentNode.Name = "GEN:TABLE" Then
                                    ' the logic for grid needs the grid name to be set - so set it

                                    Dim containerName As String = xcompositor.ParentNode.Attributes("GEN:NAME").Value
                                    tableComponent.CreateOrUpdatePassthroughAttribute("Consumers", containerName)
                                End If
                            End If

                        End If
                        If StringUtils.InvariantLCase(consumerValue) = StringUtils.InvariantLCase("parent:record") Then
                            ' these are in a record consume this record
                            If xcompositor.ParentNode IsNot Nothing Then
                                If xcompositor.ParentNode.Name = "GEN:RECORD" Then
                                    ' the logic for record needs the record name to be set - so set it

                                    Dim recordName As String = xcompositor.ParentNode.Attributes("GEN:NAME").Value
                                    tableComponent.CreateOrUpdatePassthroughAttribute("Consumers", recordName)
                                End If
                            End If
                        End If
                    End If

                    ' InsideControl names the containing compositor. The confirmation is added
                    ' only when that compositor's Type is exactly "Table" and the command is
                    ' exactly "DeleteRecord".
                    If tableComponent.IsAttributePresent("InsideControl") Then
                        Dim cname As String = tableComponent.GetAttribute("InsideControl")
                        If currentCdf.IsCompositorExisting(cname) = True Then
                            Dim parentCG As ComponentDefinitions.ComponentAttributeGroup = currentCdf.GetCompositor(cname)
                            Dim parentgType As String = parentCG.GetAttribute("Type")
                            If parentgType = "Table" Then
                                If tableComponent.IsPropertyExists("Button-CommandName", False) = True Then
                                    Dim buttonCommandName As String = tableComponent.GetPropertyString("Button-CommandName", True)
                                    If buttonCommandName = "DeleteRecord" Then
                                        ' The third argument is the name of the Resource member of
                                        ' PassThroughValueType, taken through Enum.GetName, so
                                        ' "DeleteConfirm" is passed with that value type.
                                        tableComponent.CreateOrUpdatePassthroughAttribute("ConfirmMessage", "DeleteConfirm", [Enum].GetName(GetType(ComponentDefinitions.Generated.PassThroughValueType), ComponentDefinitions.Generated.PassThroughValueType.Resource))
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Works in two phases. First, each PagingControl directly under a GEN:TABLE with both NAME
        ''' and TYPE is replaced in the markup by a non-breaking space plus a GEN:LABEL of the same
        ''' name. Its compositor is retyped to Label, and the table-to-label names are recorded.
        ''' Second, each Pagination compositor with InsideControl points its container at the
        ''' pager's page values, and the pager's page-size consumer is redirected to the container.
        ''' </summary>
        Private Sub ApplyPagingControls(ByVal currentCdf As ComponentDefinitions.ComponentDefinition, ByVal currentxml As System.Text.StringBuilder, _
        ByVal pagingcontrolElements As System.Xml.XmlNodeList, ByVal nsmgr As System.Xml.XmlNamespaceManager)

            ' Keys are table names. Values are the comma-separated names of paging controls
            ' converted inside that table.
            Dim pagingHasInsideControl As New Hashtable
            For Each xpagingControl As System.Xml.XmlElement In pagingcontrolElements
                If xpagingControl.ParentNode Is Nothing = False Then
                    ' The lower-cased copy is rebuilt on every pass, because earlier replacements
                    ' have shifted the offsets.
                    Dim currentXmlLower As String = StringUtils.InvariantLCase(currentxml.ToString)

                    If xpagingControl.ParentNode.Name = "GEN:TABLE" = True Then
                        Dim tname As String = ""
                        If xpagingControl.ParentNode.Attributes.Item("GEN:NAME") Is Nothing = False Then
                            tname = xpagingControl.ParentNode.Attributes("GEN:NAME").Value
                        End If
                        Dim paigingName As String = ""
                        If xpagingControl.Attributes.Item("GEN:NAME") Is Nothing = False Then
                            paigingName = xpagingControl.Attributes("GEN:NAME").Value
                        End If

                        Dim ptype As String = ""
                        If xpagingControl.Attributes.Item("GEN:TYPE") Is Nothing = False Then
                            ptype = xpagingControl.Attributes("GEN:TYPE").Value
                        End If

                        ' Only two exact textual forms are searched: a paired tag and a
                        ' self-closing " />" tag. Each has NAME then TYPE with single spaces. Any
                        ' other spacing, attribute order or extra attribute is not matched, and
                        ' the control stays as it is.
                        If paigingName <> "" AndAlso ptype <> "" Then
                            Dim control As String = "<GEN:PAGINGCONTROL NAME=""" & paigingName & """ TYPE=""" & ptype & """></GEN:PAGINGCONTROL>"
                            Dim foundAt As Integer = currentXmlLower.IndexOf(StringUtils.InvariantLCase(control), StringComparison.InvariantCulture)
                            If foundAt < 0 Then
                                control = "<GEN:PAGINGCONTROL NAME=""" & paigingName & """ TYPE=""" & ptype & """ />"
                                foundAt = currentXmlLower.IndexOf(StringUtils.InvariantLCase(control), StringComparison.InvariantCulture)
                            End If

                            If foundAt >= 0 Then
                                ' For example, <GEN:PAGINGCONTROL NAME="Pager" TYPE="Numeric" />
                                ' becomes &nbsp;<GEN:LABEL NAME="Pager"></GEN:LABEL>.
                                Dim newcontrol As String = "&nbsp;<GEN:LABEL NAME=""" & paigingName & """></GEN:LABEL>"
                                ' control.Length is the length of whichever form matched. The
                                ' original-case text at that offset is replaced everywhere it
                                ' occurs.
                                Dim currentControl As String = currentxml.ToString.Substring(foundAt, control.Length)
                                currentxml.Replace(currentControl, newcontrol)

                                If currentCdf.IsCompositorExisting(paigingName) = True Then
                                    Dim paigingControlTypeCg As ComponentDefinitions.ComponentAttributeGroup = currentCdf.GetCompositor(paigingName)
                                    ' The retyped compositor drops PaginationType, which only
                                    ' applied to the paging type.
                                    paigingControlTypeCg.CreateOrUpdateAttribute("Type", "Label")
                                    If paigingControlTypeCg.IsAttributePresent("PaginationType") Then
                                        paigingControlTypeCg.RemoveAttribute("PaginationType")
                                    End If
                                End If
                                If tname <> "" AndAlso pagingHasInsideControl.ContainsKey(tname) Then
                                    ' A table with several converted paging controls lists them
                                    ' all, comma-separated.
                                    pagingHasInsideControl(tname) = pagingHasInsideControl(tname) & "," & paigingName
                                ElseIf tname <> "" Then
                                    pagingHasInsideControl.Add(tname, paigingName)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            'Pagination

            Dim compositors() As ComponentDefinitions.ComponentAttributeGroup = currentCdf.GetCompositors()
            ' This phase covers every compositor whose Type is "Pagination" (case-insensitive),
            ' whether or not phase one converted anything.
            For Each compositor As ComponentDefinitions.ComponentAttributeGroup In compositors
                If Not compositor.GetAttribute("Type") Is Nothing AndAlso StringUtils.InvariantLCase(compositor.GetAttribute("Type")) = StringUtils.InvariantLCase("Pagination") Then
                    Dim pagingControlName As String = compositor.GetAttribute("Name")
                    If compositor.IsAttributePresent("InsideControl") Then
                        Dim cname As String = compositor.GetAttribute("InsideControl")
                        If currentCdf.IsCompositorExisting(cname) = True Then
                            Dim tablecg As ComponentDefinitions.ComponentAttributeGroup = currentCdf.GetCompositor(cname)
                            ' Example: pager "Pager" inside table "Orders" gives Orders
                            ' PaginationCurrentPage "Pager-CurrentPage", PaginationPageSize
                            ' "Pager-PageSize" and PaginationTotalPages "Pager-TotalPages".
                            tablecg.CreateOrUpdatePassthroughAttribute("PaginationCurrentPage", pagingControlName & "-CurrentPage")
                            tablecg.CreateOrUpdatePassthroughAttribute("PaginationPageSize", pagingControlName & "-PageSize")

                            Dim prifix As String = ""
                            If pagingHasInsideControl.ContainsKey(cname) = True Then
                                prifix = pagingHasInsideControl(cname) & ","
                            End If
                            ' When the table also had paging controls converted to labels, those
                            ' labels are listed first, e.g. "PagerLabel,Pager-TotalItems".
                            tablecg.CreateOrUpdatePassthroughAttribute("PaginationTotalItems", prifix & pagingControlName & "-TotalItems")
                            tablecg.CreateOrUpdatePassthroughAttribute("PaginationTotalPages", pagingControlName & "-TotalPages")
                        End If
                        ' These two steps run whenever InsideControl is present, even when no
                        ' compositor has that container name.
                        If compositor.IsPropertyExists("PageSize-Consumers", False) = True Then
                            currentCdf.RemoveCompositorPassthroughAttribute(pagingControlName, "PageSize-Consumers", False)
                        End If
                        currentCdf.CreateOrUpdateCompositorPassthroughAttribute(pagingControlName, "PageSizeButton-Consumers", cname)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' SearchFilter and FieldFilter compositors that have a property ending in ":cssclass" get
        ''' it replaced by a CssClass passthrough of "Search_Input" or "Filter_Input". Button
        ''' compositors are handled by name and by the definition's own Type. Menu-item buttons in a
        ''' Menu definition lose Button-Consumers. Other buttons gain default consumers or commands
        ''' where these are missing.
        ''' </summary>
        Private Sub NormalizeControlAttributes(ByVal currentCdf As ComponentDefinitions.ComponentDefinition)
            Dim compositor As ComponentDefinitions.ComponentAttributeGroup
            Dim compositorList As ComponentDefinitions.ComponentAttributeGroup() = currentCdf.GetCompositors
            Dim currentCdfType As String = currentCdf.GetSelfAttribute("Type")
            For Each compositor In compositorList
                ' The Type is upper-cased, and so are the Case values, which makes the Select Case
                ' case-insensitive.
                Dim compType As String = StringUtils.InvariantUCase(compositor.GetAttribute("Type"))
                Dim propKey As String = ""
                Dim propVal As String = ""
                Dim compName As String = compositor.GetAttribute("Name")
                Select Case compType
                    Case StringUtils.InvariantUCase("SearchFilter")
                        ' Only the first property whose name ends in ":cssclass"
                        ' (case-insensitive) is taken, e.g. "TextBox:CssClass".
                        For Each propertyName As String In compositor.GetPropertyNames
                            If StringUtils.InvariantLCase(propertyName).EndsWith(":cssclass", StringComparison.InvariantCulture) = True Then
                                ' make sure that we are reseting it only if this attrubte is set
                                propKey = propertyName
                                propVal = "Search_Input"
                                Exit For
                            End If
                        Next

                    Case StringUtils.InvariantUCase("FieldFilter")
                        For Each propertyName As String In compositor.GetPropertyNames
                            If StringUtils.InvariantLCase(propertyName).EndsWith(":cssclass", StringComparison.InvariantCulture) = True Then
                                ' make sure that we are reseting it only if this attrubte is set
                                propKey = propertyName
                                propVal = "Filter_Input"
                                Exit For
                            End If
                        Next

                    Case StringUtils.InvariantUCase("Button")
                        Dim compAttribName As String = compositor.GetAttribute("Name")
                        Dim elUnderMenu As Boolean = False
                        ' currentCdfType is the definition's own Type, compared case-sensitively
                        ' with "Menu".
                        If currentCdfType = "Menu" Then
                            elUnderMenu = True
                        End If
                        Dim resetType As Boolean = False
                        ' Example: in a Menu definition, "MenuHomeMenuItem" and
                        ' "MenuHomeMenuItemHilited" set resetType. "MenuHome" and "HomeMenuItem"
                        ' do not.
                        If elUnderMenu = True AndAlso compAttribName.StartsWith("Menu", StringComparison.InvariantCulture) = True Then
                            If compAttribName.EndsWith("MenuItem", StringComparison.InvariantCulture) = True OrElse compAttribName.EndsWith("MenuItemHilited", StringComparison.InvariantCulture) Then
                                resetType = True
                            End If
                        End If

                        If resetType = False Then
                            If compositor.IsPropertyExists("Button-CommandName", False) Then
                                Dim CommandNameValue As String = compositor.GetPropertyString("Button-CommandName", True)
                                ' A Redirect button without any Button-Consumers gets the value
                                ' "page". The command name must match exactly.
                                If CommandNameValue = "Redirect" AndAlso compositor.IsPropertyExists("Button-Consumers", False) = False Then
                                    currentCdf.CreateOrUpdateCompositorPassthroughAttribute(compName, "Button-Consumers", "page")
                                End If

                            End If
                            If compAttribName = "CancelButton" Then
                                ' this control's command name should be  Redirect
                                If compositor.IsPropertyExists("Button-CommandName", False) = False Then
                                    ' This runs after the Redirect check in the same pass. A
                                    ' CancelButton that receives its command here therefore does
                                    ' not also get Button-Consumers "page" in this pass.
                                    currentCdf.CreateOrUpdateCompositorPassthroughAttribute(compName, "Button-CommandName", "Redirect")
                                End If
                            End If
                        Else
                            If compositor.IsPropertyExists("Button-Consumers", False) = True Then
                                compositor.RemoveProperty("Button-Consumers", False)
                            End If
                        End If

                End Select
                ' The same CssClass change is applied through the compositor object and through
                ' the definition-level routine, keyed by the compositor name.
                If propKey <> "" AndAlso propVal <> "" Then
                    compositor.RemoveProperty(propKey, False)
                    compositor.CreateOrUpdatePassthroughAttribute("CssClass", propVal)

                    currentCdf.RemoveCompositorPassthroughAttribute(compName, propKey, False)
                    currentCdf.CreateOrUpdateCompositorPassthroughAttribute(compName, "CssClass", propVal)
                End If
            Next
        End Sub

        ' add ToggleAll checkbox, selection control etc
        Private Sub ApplySelectionToggles(ByVal currentxml As System.Text.StringBuilder, ByVal mylist As System.Collections.ArrayList, _
         ByVal currentcdf As ComponentDefinitions.ComponentDefinition)

            ' lastcount is where the next table search begins. Each search starts after the
            ' previous table's closing tag, so a table listed out of document order may not be
            ' found.
            Dim lastcount As Integer = 0
            ' using String instead of xmldocument to locate because html allows self closing and only xml data.
            Dim currentxmlstr As String = StringUtils.InvariantLCase(currentxml.ToString)

            ' The tag prefixes are lower case because they are searched in the lower-cased copy.
            Dim tabStartTagBeg As String = "<gen:table"
            Dim tabEndTagBeg As String = "</gen:table>"
            Dim itemstartBeg As String = "<gen:itemtemplate"
            Dim itemEndBeg As String = "</gen:itemtemplate>"

            Dim selectionstartBeg As String = "<gen:selection"
            Dim selectionEndBeg As String = "</gen:selection>"

            For Each tablename As String In mylist
                'locate the table start and end tag
                Dim tabstart As Integer = currentxmlstr.IndexOf(tabStartTagBeg & " name=" & """" & StringUtils.InvariantLCase(tablename) & """", lastcount, StringComparison.InvariantCulture)
                Dim realtabStart As Integer = lastcount
                If tabstart > -1 Then

                    realtabStart = tabstart
                End If
                Dim tabEnd As Integer = currentxmlstr.IndexOf(tabEndTagBeg, realtabStart, StringComparison.InvariantCulture)
                ' offsetCounter is the distance from the table's start to its closing tag. It
                ' limits the header Replace below to this table's text.
                Dim offsetCounter As Integer = tabEnd - tabstart
                If currentcdf.IsCompositorExisting(tablename) = True Then
                    Dim compositor As ComponentDefinitions.ComponentAttributeGroup = currentcdf.GetCompositor(tablename)
                    If compositor.IsAttributePresent("Table") = True Then

                        Dim ParentTable As String = compositor.GetAttribute("Table")
                        ' Example: table "Orders" gets the toggle compositor "OrdersToggleAll".
                        Dim hsCompositorName As String = tablename & "ToggleAll"
                        If tabstart > -1 Then

                            If tabEnd > -1 Then


                                ' A header spacer cell spanning 3 columns is split into a 2-column
                                ' spacer and a header cell holding the toggle's GEN:SELECTION. If
                                ' the plain form appears nowhere in the whole markup, the variant
                                ' with scope="col" is used instead.
                                Dim actualReplaceStrTest As String = "<th class=""header_cell"" colspan=""3""><img src=""../Images/space.gif"" height=""1"" width=""1"" alt="""" /></th>"
                                Dim toBeReplacedStr As String = "<th class=""header_cell"" colspan=""2""><img src=""../Images/space.gif"" height=""1"" width=""1"" alt=""""/></th>" & vbNewLine & _
                                "<th class=""header_cell"" style=""padding:0px;vertical-align:middle;""><GEN:SELECTION NAME=""" & hsCompositorName & """></GEN:SELECTION></th>"
                                If currentxml.ToString.IndexOf(actualReplaceStrTest, StringComparison.InvariantCulture) = -1 Then
                                    actualReplaceStrTest = "<th class=""header_cell"" scope=""col"" colspan=""3""><img src=""../Images/space.gif"" height=""1"" width=""1"" alt="""" /></th>"
                                End If


                                ' This overload replaces only within the given start index and
                                ' count, so other tables' headers stay untouched.
                                currentxml.Replace(actualReplaceStrTest, toBeReplacedStr, tabstart, offsetCounter)

                                ' now add the selection compositor
                                Dim autoTbool As New ComponentDefinitions.ComponentAttributeGroup(hsCompositorName, "Selection")
                                ' The toggle compositor gets a click handler and belongs to the
                                ' table through InsideControl. It is added only when no compositor
                                ' of that name exists.
                                autoTbool.CreateOrUpdatePassthroughAttribute("onclick", "toggleAllCheckboxes(this);")
                                autoTbool.CreateOrUpdateAttribute("InsideControl", tablename)

                                If currentcdf.IsCompositorExisting(hsCompositorName) = False Then
                                    currentcdf.AddCompositor(hsCompositorName, autoTbool)
                                End If
                            End If
                        End If

                    End If
                End If
                ' The next table search begins just past this table's closing tag.
                lastcount = tabEnd + tabEndTagBeg.Length
            Next
            ' Every icon cell that opens with a GEN:SELECTION (case-insensitive, with exactly one
            ' space before ">") gets a row-click handler.
            Dim xmlstr As String = StringUtils.InvariantLCase(currentxml.ToString)
            Dim tosearchfor As String = StringUtils.InvariantLCase("<td class=""icon_cell"" ><GEN:SELECTION")
            Dim exit_loop As Boolean = False
            If xmlstr.IndexOf(tosearchfor, StringComparison.InvariantCulture) > -1 Then
                exit_loop = True
            End If
            Dim htmloffsetCounter As Integer = 0
            ' The loop runs while exit_loop is True and stops once no match remains. The inserted
            ' text no longer contains `" ><gen:selection`, so each round removes at least one
            ' match and the loop ends.
            Do Until exit_loop = False
                ' replace the proper structure
                xmlstr = StringUtils.InvariantLCase(currentxml.ToString)
                Dim foundAt As Integer = xmlstr.IndexOf(tosearchfor, StringComparison.InvariantCulture)
                If foundAt > -1 Then
                    Dim lengthOfReplaceStr As Integer = "<td class=""icon_cell"" ><GEN:SELECTION".Length
                    ' The same-length lower-casing lets the offset be reused on the original text.
                    ' Replace changes every occurrence with that exact casing, and other casings
                    ' are handled in later rounds.
                    Dim actualContent As String = currentxml.ToString.Substring(foundAt, lengthOfReplaceStr)

                    Dim newstr As String = "<td class=""icon_cell"" onclick=""moveToThisTableRow(this);""><GEN:SELECTION"
                    currentxml.Replace(actualContent, newstr)

                Else
                    exit_loop = False

                End If
            Loop

        End Sub

        ''' <summary>
        ''' Loads a component definition file and, when deploying, moves two configured page
        ''' references between Shared and Security. It then strips leftover consumer properties from
        ''' Pagination and Table compositors and simplifies FormatFvcValue expressions in FieldValue
        ''' Text. Finally it writes or defers the file, as UpgradePageDesign does.
        ''' </summary>
        Private Sub UpgradeComponentFile(ByVal currentFile As String, ByVal isDeploy As Boolean)

            Dim currentxml As New System.Text.StringBuilder(GalvaVik.Designer.DesignerUtilities.ToDisplayPath(currentFile))

            Dim currentxmlstr As String
            If isDeploy = True Then
                currentxmlstr = StringUtils.InvariantLCase(currentxml.ToString)
                Dim sourceFileName As String = GalvaVik.Designer.DesignerContext.GetConfigValueKey6()
                Dim tagetFileName As String = GalvaVik.Designer.DesignerContext.GetConfigValueKey7()
                ' Example: "Security/Page.aspx" has an in-source form "Shared/Page.aspx", which is
                ' replaced back with "Security/Page.aspx". These Replace calls are case-sensitive.
                Dim sourceFileNameInSource As String = sourceFileName.Replace("Security/", "Shared/")
                Dim tagetFileNameInSource As String = tagetFileName.Replace("Security/", "Shared/")
                Dim inDeploy As Boolean = False
                currentxml.Replace(sourceFileNameInSource, sourceFileName)
                currentxml.Replace(tagetFileNameInSource, tagetFileName)
                Dim sourceInfo As New FileInfo(sourceFileName)
                Dim taregtInfo As New FileInfo(tagetFileName)
                ' The extension in the file name is swapped for .html, e.g. "Page.aspx" becomes
                ' "Page.html". The backslash forms "Shared\Page.html" are then moved to
                ' "Security\Page.html".
                Dim sourceHtmlname As String = sourceInfo.Name.Replace(sourceInfo.Extension, ".html")
                Dim taregtHtmlName As String = taregtInfo.Name.Replace(taregtInfo.Extension, ".html")
                currentxml.Replace("Shared\" & sourceHtmlname, "Security\" & sourceHtmlname)
                currentxml.Replace("Shared\" & taregtHtmlName, "Security\" & taregtHtmlName)


            End If

            Dim currentcdf As ComponentDefinitions.ComponentDefinition = New ComponentDefinitions.ComponentDefinition
            ' The definition is parsed from the text, including any deploy-mode edits.
            currentcdf.FromStrXml(currentxml.ToString)

            Dim compositors() As ComponentDefinitions.ComponentAttributeGroup = currentcdf.GetCompositors()
            For Each compositor As ComponentDefinitions.ComponentAttributeGroup In compositors
                Dim controlType As String = compositor.GetAttribute("Type")
                ' Type comparisons here are case-sensitive. PageSize consumers of Pagination
                ' compositors are not touched in this method.
                If controlType.Equals("Pagination") Then
                    ' remove the unwanted propeties
                    If compositor.IsPropertyExists("CurrentPage-Consumers", False) = True Then
                        compositor.RemoveProperty("CurrentPage-Consumers", False)
                    End If
                    If compositor.IsPropertyExists("TotalItems-Consumers", False) = True Then
                        compositor.RemoveProperty("TotalItems-Consumers", False)
                    End If
                    If compositor.IsPropertyExists("TotalPages-Consumers", False) = True Then
                        compositor.RemoveProperty("TotalPages-Consumers", False)
                    End If
                End If
                If controlType.Equals("Table") = True Then
                    If compositor.IsPropertyExists("Consumers", False) = True Then
                        ' remove the unwanted propeties
                        compositor.RemoveProperty("Consumers", False)

                    End If
                End If


                ' The expression after the second comma following the FormatFvcValue call, up to
                ' the last ")" in the text, becomes the new Text passthrough. Example: `<%#
                ' BaseClasses.Utils.MiscUtils.FormatFvcValue(a, b, Request.QueryString("id")) %>`
                ' yields `Me.Page.Request.QueryString("id")` in VB, or `this.Page.` plus the same
                ' text in C#.
                If controlType.Equals("FieldValue") = True AndAlso compositor.IsPropertyExists("Text", False) = True Then
                    Dim textattr As String = compositor.GetPropertyString("Text", False)
                    Dim textattrlower As String = StringUtils.InvariantLCase(textattr)
                    Dim parseforMiscUtils As String = "BaseClasses.Utils.MiscUtils.FormatFvcValue"
                    ' The call name is located in a lower-cased copy, and the offset is reused on
                    ' the original text.
                    Dim tempstart As Integer = textattrlower.IndexOf(StringUtils.InvariantLCase(parseforMiscUtils), StringComparison.InvariantCulture)
                    If tempstart > -1 Then
                        tempstart = tempstart + parseforMiscUtils.Length
                        Dim firstoccurrance As Integer = textattr.IndexOf(",", tempstart, StringComparison.InvariantCulture)
                        If firstoccurrance > -1 Then
                            Dim secoccur As Integer = textattr.IndexOf(",", firstoccurrance + 1, StringComparison.InvariantCulture)
                            If secoccur > -1 Then
                                Dim startfrom As Integer = secoccur + 1
                                ' LastIndexOf searches the whole text, so the extracted part ends
                                ' at the final ")" even if that is outside the call.
                                Dim lastcracket As Integer = textattr.LastIndexOf(")", StringComparison.InvariantCulture)
                                If lastcracket > -1 Then
                                    Dim lenght As Integer = lastcracket - startfrom
                                    Dim tempstr As String = textattr.Substring(startfrom, lenght)
                                    If tempstr.Trim.StartsWith("request.querystring", StringComparison.InvariantCultureIgnoreCase) Then
                                        Dim strPage As String = "Me.Page."
                                        Dim codeLang As System.Management.CodeLanguage = AppInfoSettings.Current.GetCodeLanguageFromString
                                        If codeLang = System.Management.CodeLanguage.CSharp Then
                                            strPage = "this.Page."
                                        End If
                                        tempstr = strPage & tempstr.Trim
                                    End If
                                    ' Text is replaced only when both commas and a ")" are found.
                                    ' Expressions that do not start with the query string are kept
                                    ' untrimmed.
                                    compositor.CreateOrUpdatePassthroughAttribute("Text", tempstr)
                                End If
                            End If
                        End If
                    End If

                End If
            Next
            If ProjectUpgrader.DeferWrites = True Then
                If GalvaVik.DesignerUI.Editing.MigrationHelpers.CheckIfSaveSuccess(currentFile, False, False, "saved") = False Then
                    ProjectUpgrader.PendingFiles.Add(currentFile)
                End If
            Else
                currentcdf.PrintToFile(currentFile)
            End If

        End Sub

        ''' <summary>
        ''' Applies only to pages that have a sibling .xml file. If the markup has "&lt;/form" and
        ''' no "ValidationSummary1" anywhere, a message-box ValidationSummary is inserted before the
        ''' form's end. Otherwise, when "ValidationSummary1" lies inside the first
        ''' BaseClasses:ValidationSummary element, that whole element is replaced by the same
        ''' summary. The file is written only when one of these changes is made.
        ''' </summary>
        Private Sub EnsureValidationSummary(ByVal SourceInfo As FileInfo)
            ' Example: C:\App\Page.aspx maps to C:\App\Page.xml.
            Dim xmlFile As String = SourceInfo.DirectoryName + "\" + Path.GetFileNameWithoutExtension(SourceInfo.FullName) + ".xml"
            If System.IO.File.Exists(xmlFile) = False Then Exit Sub
            Dim currentxml As New System.Text.StringBuilder(GalvaVik.Designer.DesignerUtilities.ToDisplayPath(SourceInfo.FullName))
            ' Searches run on an upper-cased copy. Their offsets are reused on the original text,
            ' which relies on upper-casing keeping the string's length.
            Dim currentxmlstr As String = StringUtils.InvariantUCase(currentxml.ToString)
            Dim formEnd As Integer = currentxmlstr.IndexOf(StringUtils.InvariantUCase("</form"), StringComparison.InvariantCulture)
            Dim valsummayloc As Integer = currentxmlstr.IndexOf(StringUtils.InvariantUCase("ValidationSummary1"), StringComparison.InvariantCulture)
            Dim correctvalstr As String = "<asp:ValidationSummary id=""ValidationSummary1"" ShowMessageBox=""true"" ShowSummary=""false"" runat=""server""></asp:ValidationSummary>"
            If formEnd > -1 AndAlso valsummayloc = -1 Then
                ' Inserting at the offset of "</form" puts the tab-indented summary and a newline
                ' just before the closing form tag.
                currentxml.Insert(formEnd, vbTab & correctvalstr & vbNewLine)
                Me.WriteFileText(SourceInfo.FullName, currentxml.ToString, False)
            Else
                Dim exit_loop As Boolean = False
                Dim startTagItemTemplate As Integer = currentxmlstr.IndexOf(StringUtils.InvariantUCase("<BaseClasses:ValidationSummary"), StringComparison.InvariantCulture)
                Dim endTagItemTemplate As Integer = currentxmlstr.IndexOf(StringUtils.InvariantUCase("</BaseClasses:ValidationSummary>"), StringComparison.InvariantCulture)
                Dim newStr As String = "</BaseClasses:ValidationSummary>"
                ' The tests use > 0, so a tag at offset 0 counts as not found.
                If startTagItemTemplate > 0 Then
                    If endTagItemTemplate > 0 Then
                        If valsummayloc > startTagItemTemplate AndAlso valsummayloc < endTagItemTemplate Then

                            ' replace the proper structure
                            Dim offset As Integer = (endTagItemTemplate + newStr.Length) - startTagItemTemplate
                            Dim actualContent As String = currentxml.ToString.Substring(startTagItemTemplate, offset)
                            ' Replace changes every occurrence of that exact element text, not
                            ' only the first one.
                            currentxml.Replace(actualContent, correctvalstr)

                            Me.WriteFileText(SourceInfo.FullName, currentxml.ToString, False)
                        End If

                    End If
                End If
            End If

        End Sub

#End Region


    End Class
End Namespace
