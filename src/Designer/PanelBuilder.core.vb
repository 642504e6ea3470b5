Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.DesignerUI.PageBuilder

Namespace Designer

    Partial Public Class PanelBuilder

        ''' <summary>
        ''' The control tags of a design theme template: &lt;GEN:CONTROL NAME="PageContent" /&gt;
        ''' and the like, matched whatever the case and spacing.
        ''' </summary>
        Private Const ControlTagPattern As String = "<GEN:CONTROL\s+NAME\s*=\s*""{0}""\s*/>"

        ''' <summary>The GEN tags of a layout, the name of each in the first group.</summary>
        Friend Const GenTagNamePattern As String = "<GEN:\w+\s+NAME\s*=\s*""([^""]+)"""

        Private ReadOnly _templatePath As String
        Private ReadOnly _fieldNames As New List(Of String)
        Private ReadOnly _searchNames As New List(Of String)
        Private ReadOnly _record As RecordInfo
        Private ReadOnly _filters As New List(Of FilterInfo)
        Private ReadOnly _buttonNames As New List(Of String)
        Private _selectionName As String

        ''' <summary>
        ''' A builder of the panel panelProps describes: its template and the shown fields of its
        ''' table. Each field's controls take a name that neither the page (the panel's master
        ''' dictionary) nor a control of the template holds: a field Title beside the template's
        ''' Title literal is Title1 (label Title1Label). The master dictionary is read, not written,
        ''' so each builder of the panel gives the same names. The page's component definition does
        ''' not change the markup.
        ''' </summary>
        Friend Sub New(ByVal panelProps As PanelProperties, ByVal definition As ComponentDefinition)
            If panelProps.PanelTemplateObj IsNot Nothing Then
                _templatePath = panelProps.PanelTemplateObj.FilePath
            End If
            If panelProps.TablePropsList IsNot Nothing Then
                Dim names As New PageDefinition()
                names.SetUniqueNameList(CType(panelProps.MasterDictionary.Clone(), Hashtable))
                For Each control As Match In Regex.Matches(GetPlaceHolderHTML(""), GenTagNamePattern, RegexOptions.IgnoreCase)
                    names.ResolveText(control.Groups(1).Value)
                Next
                For Each field As TableProperties In panelProps.TablePropsList
                    If field.ShowField Then _fieldNames.Add(names.ResolveText(GetFieldValueName(field.FieldName)))
                Next
            End If
        End Sub

        ''' <summary>
        ''' A builder of the panel of record: its template (PanelPath), the fields the record
        ''' shows, under their names on the page, and the searches and filters above the table it
        ''' keeps. The component definition and the schema manager do not change the markup.
        ''' </summary>
        Friend Sub New(ByVal record As RecordInfo, ByVal definition As ComponentDefinition, ByVal schemaMgr As SchemaManagement.SchemaManager)
            _templatePath = record.PanelPath
            _record = record
            Dim fieldValue As FieldValueInfo = record.GetFieldValueByOrder(0)
            Do While fieldValue IsNot Nothing
                _fieldNames.Add(fieldValue.Name)
                fieldValue = record.GetFieldValueByOrder(_fieldNames.Count)
            Loop
            For Each search As SearchInfo In record.GetSearches()
                If search.GetActionType() <> BaseInfo.ActionType.Delete Then _searchNames.Add(search.Name)
            Next
            For i As Integer = 0 To record.GetFilterCount() - 1
                Dim filter As FilterInfo = record.GetFilter(CLng(i))
                If filter.Format = FilterInfo.FilterFormatType.AboveTable AndAlso filter.GetActionType() <> BaseInfo.ActionType.Delete Then _filters.Add(filter)
            Next
            ' The buttons the wizard adds, not on the page yet; Edit and Delete act on the rows
            ' chosen in the table's selection column.
            Dim index As Long = 0
            Do While record.GetButton(index) IsNot Nothing
                Dim button As ButtonInfo = record.GetButton(index)
                If button.GetActionType() = BaseInfo.ActionType.Create AndAlso button.Item Is Nothing Then _buttonNames.Add(button.Name)
                If button.IsShown AndAlso (button.ButtonActionType = PanelTemplate.ButtonActionTypes.EditButton OrElse button.ButtonActionType = PanelTemplate.ButtonActionTypes.DeleteButton) Then _selectionName = GetRowSelectionName(record.Name)
                index += 1
            Loop
        End Sub

        ''' <summary>The check box that chooses a row of the table panel recordName (TableRowsSelection).</summary>
        Friend Shared Function GetRowSelectionName(ByVal recordName As String) As String
            Return recordName & "Selection"
        End Function

        ''' <summary>
        ''' The template's markup with its field placeholders filled: RecordFields gets a record
        ''' panel (GEN:RECORD) of a row of label and value per field, TableRows a header row of
        ''' labels and a table panel (GEN:TABLE) repeating the row of values for each record. The
        ''' panel of a record (a detail panel added to a page) takes the record's name, and the
        ''' template's other controls take names the page does not hold yet.
        ''' </summary>
        Friend Function GetHTML() As String
            Dim html As String = ReadTemplate()
            html = ReplaceControlTag(html, "RecordFields", RecordFieldsHtml(If(_record Is Nothing, "RecordFields", _record.Name)))
            html = ReplaceControlTag(html, "TableRows", TableRowsHtml(If(_record Is Nothing, "TableRows", _record.Name)))
            If _record IsNot Nothing Then html = Regex.Replace(html, String.Format(ControlTagPattern, "([^""]+)"), Function(m) "<GEN:CONTROL NAME=""" & _record.ParentPage.GetTemporaryAutoGeneratedName(m.Groups(1).Value) & """ />", RegexOptions.IgnoreCase)
            Return html
        End Function

        ''' <summary>
        ''' The markup that takes the place of record's placeholder (the rows of a panel the Add
        ''' Panel Wizard added, or the rows of a table panel): a table panel (GEN:TABLE), under the
        ''' record's searches and a row of its filters (each field's name and its GEN:FIELDFILTER),
        ''' or a record panel (GEN:RECORD) of the record's name, holding its fields; after it the
        ''' buttons the record adds (GEN:PUSHBUTTON).
        ''' </summary>
        Friend Function GetPlaceHolderPanelHTML(ByVal record As RecordInfo) As String
            Dim buttons As String = String.Concat(_buttonNames.Select(Function(name) " <GEN:PUSHBUTTON NAME=""" & name & """ />"))
            Return If(record.CanHaveMultipleRecords, TableRowsHtml(record.Name), RecordFieldsHtml(record.Name)) & If(buttons = "", "", "<div class=""panelButtons"">" & buttons & "</div>")
        End Function

        ''' <summary>
        ''' The template's markup as it is, its placeholders left for the fields to be added later.
        ''' A template that cannot be read gives "" and its reason in errorMessage.
        ''' </summary>
        Friend Function GetPlaceHolderHTML(ByRef errorMessage As String) As String
            errorMessage = ""
            Dim path As String = ResolveTemplatePath()
            If path = "" Then
                errorMessage = "The template " & _templatePath & " does not exist"
                Return ""
            End If
            Return File.ReadAllText(path)
        End Function

        ''' <summary>
        ''' The page markup with the panel in its PageContent placeholder. A built page, whose
        ''' placeholder its first panel took, gets the panel at the end of its content: in the cell
        ''' before its PageFooter. A page without either gets the panel before its closing body
        ''' tag, or at its end.
        ''' </summary>
        Friend Shared Function MergePanels(ByVal pageHTML As String, ByVal panelHTML As String) As String
            Dim placeholder As New Regex(String.Format(ControlTagPattern, "PageContent"), RegexOptions.IgnoreCase)
            If placeholder.IsMatch(pageHTML) Then
                Return placeholder.Replace(pageHTML, panelHTML.Replace("$", "$$"), 1)
            End If
            Dim footer As Match = New Regex(String.Format(ControlTagPattern, "PageFooter"), RegexOptions.IgnoreCase).Match(pageHTML)
            Dim contentEnd As Integer = If(footer.Success, pageHTML.LastIndexOf("</td>", footer.Index, StringComparison.OrdinalIgnoreCase), -1)
            If contentEnd >= 0 Then
                Return pageHTML.Insert(contentEnd, panelHTML)
            End If
            Dim bodyEnd As Integer = pageHTML.IndexOf("</body>", StringComparison.OrdinalIgnoreCase)
            If bodyEnd >= 0 Then
                Return pageHTML.Insert(bodyEnd, panelHTML)
            End If
            Return pageHTML & panelHTML
        End Function

        ''' <summary>
        ''' The compositors of a record or table panel in the page's definition, naming what its tags
        ''' show: the Title (title), the RecordFields or TableRows panel (its table and kind), each
        ''' field's label (its name) and value (its table and field; a text box where the panel edits or
        ''' adds), the SaveButton, and a table panel's Pagination.
        ''' </summary>
        Friend Shared Sub AddPanelCompositors(ByVal definition As ComponentDefinition, ByVal panelProps As PanelProperties, ByVal title As String)
            Dim template As PanelTemplate = panelProps.PanelTemplateObj
            Dim editable As Boolean = template.PanelType.StartsWith("Add") OrElse template.PanelType.StartsWith("Edit")
            Dim group As New ComponentAttributeGroup("Title", "Literal")
            group.CreateOrUpdatePassthroughAttribute("Text", title)
            definition.AddCompositor("Title", group)
            Dim panelName As String = If(template.IsTablePanel, "TableRows", "RecordFields")
            If template.IsTablePanel Then
                CompositorHelper.ConfigureTableCompositor(panelName, panelProps.TablePropsList.TableDef.GetTableName(), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, False, False, definition)
                AddPaginationCompositors(definition, panelName)
                group = definition.GetCompositor(panelName)
            Else
                group = New ComponentAttributeGroup(panelName, "Record")
                group.CreateOrUpdateAttribute("Table", panelProps.TablePropsList.TableDef.GetTableName())
                definition.AddCompositor(panelName, group)
            End If
            group.CreateOrUpdateAttribute("PanelType", template.PanelType)
            Dim names As New Queue(Of String)(New PanelBuilder(panelProps, definition)._fieldNames)
            For Each field As TableProperties In panelProps.TablePropsList
                If Not field.ShowField Then Continue For
                Dim name As String = names.Dequeue()
                group = New ComponentAttributeGroup(GetFieldLabelName(name), "Label")
                group.CreateOrUpdatePassthroughAttribute("Text", field.FieldName)
                definition.AddCompositor(GetFieldLabelName(name), group)
                group = New ComponentAttributeGroup(GetFieldValueName(name), "FieldValue")
                group.CreateOrUpdateAttribute("Table", panelProps.TablePropsList.TableDef.GetTableName())
                group.CreateOrUpdateAttribute("Field", field.FieldName)
                If editable Then
                    group.CreateOrUpdateAttribute("FieldDisplayStyle", "TextBox")
                Else
                    group.CreateOrUpdatePassthroughAttribute("Mode", "Encode")
                End If
                definition.AddCompositor(GetFieldValueName(name), group)
            Next
            If editable Then
                group = New ComponentAttributeGroup("SaveButton", "PushButton")
                group.CreateOrUpdatePassthroughAttribute("Text", "Save")
                definition.AddCompositor("SaveButton", group)
            End If
        End Sub

        ''' <summary>
        ''' The Pagination of the table panel tableName (the theme's Shared\Pagination.html in the
        ''' page's Pagination control, or the one named), linked to the table and moving its pages: the
        ''' Previous and Next buttons, the current page and page count, the page size box and its button,
        ''' named as in the layout, or after the Pagination (Pagination1PreviousPageButton) where
        ''' another Pagination of the page has those names.
        ''' </summary>
        Friend Shared Sub AddPaginationCompositors(ByVal definition As ComponentDefinition, ByVal tableName As String, Optional ByVal pagination As String = "Pagination")
            Dim prefix As String = If(definition.IsCompositorExisting("PreviousPageButton"), pagination, "")
            CompositorHelper.EnsureCompositor(pagination, "Pagination", definition)
            definition.CreateOrUpdateCompositorAttribute(pagination, "Layout", "..\Shared\Pagination.html")
            CompositorHelper.LinkPaginationAttributes(tableName, pagination, definition)
            CompositorHelper.CreateProducerConsumerBindings(pagination, "Pagination", tableName, "Table", False, definition)
            AddTextCompositor(definition, prefix & "PreviousPageButton", "PushButton", "Previous")
            AddTextCompositor(definition, prefix & "NextPageButton", "PushButton", "Next")
            AddTextCompositor(definition, prefix & "PageSizeButton", "PushButton", "Go")
            ' A paging control shows its value in a control of its own; its check box stays hidden.
            For Each paging As String() In {New String() {"CurrentPage", "CurrentPage"}, New String() {"PageCount", "TotalPages"}, New String() {"PageSize", "PageSize"}}
                Dim control As ComponentAttributeGroup = AddTextCompositor(definition, prefix & paging(0), "PagingControl", Nothing)
                control.CreateOrUpdateAttribute("PaginationType", paging(1))
                control.CreateOrUpdatePassthroughAttribute("Visible", "False")
            Next
        End Sub

        ''' <summary>
        ''' The compositors of a Sign In or Sign Out panel in the page's definition: the Title
        ''' (title), the labels, the user name and password boxes (the password masked) and the
        ''' message of a Sign In panel, the message of a Sign Out panel, and the buttons the panel
        ''' has selected with their texts; the OKButton names the panel's kind (PanelType).
        ''' </summary>
        Friend Shared Sub AddSignInPanelCompositors(ByVal definition As ComponentDefinition, ByVal panelProps As PanelProperties, ByVal title As String)
            Dim signIn As Boolean = panelProps.PanelTemplateObj.PanelType = "Sign In"
            AddTextCompositor(definition, "Title", "Literal", title)
            If signIn Then
                AddTextCompositor(definition, "UserNameLabel", "Label", "User Name")
                AddTextCompositor(definition, "UserName", "TextBox", Nothing)
                AddTextCompositor(definition, "PasswordLabel", "Label", "Password")
                AddTextCompositor(definition, "Password", "TextBox", Nothing).CreateOrUpdatePassthroughAttribute("TextMode", "Password")
                AddTextCompositor(definition, "SignInMessage", "Label", Nothing)
            Else
                AddTextCompositor(definition, "SignOutMessage", "Label", "You have signed out.")
            End If
            If panelProps.OKButtonSelected Then AddTextCompositor(definition, "OKButton", "PushButton", "OK").CreateOrUpdateAttribute("PanelType", panelProps.PanelTemplateObj.PanelType)
            If panelProps.CancelButtonSelected Then AddTextCompositor(definition, "CancelButton", "PushButton", "Cancel")
        End Sub

        ''' <summary>Adds the compositor name of the type, with its Text where text is given.</summary>
        Private Shared Function AddTextCompositor(ByVal definition As ComponentDefinition, ByVal name As String, ByVal type As String, ByVal text As String) As ComponentAttributeGroup
            Dim group As New ComponentAttributeGroup(name, type)
            If text IsNot Nothing Then group.CreateOrUpdatePassthroughAttribute("Text", text)
            definition.AddCompositor(name, group)
            Return group
        End Function

        ''' <summary>The properties of the panel record describes: its template, on the names of its page.</summary>
        Friend Shared Function InstantiatePanelProps(ByVal record As RecordInfo, ByVal schemeMgr As SchemaManagement.SchemaManager) As PanelProperties
            Dim props As PanelProperties
            If record.ParentPage IsNot Nothing AndAlso record.ParentPage.MasterDictionary IsNot Nothing Then
                props = New PanelProperties(record.ParentPage.MasterDictionary)
            Else
                props = New PanelProperties()
            End If
            props.PanelTemplateObj = record.Template
            props.IsNew = record.IsNewPanel
            props.Changed = True
            Return props
        End Function

        ''' <summary>The template file: the path as given when it exists, else the file of that name in the application's theme; "" when neither exists.</summary>
        Private Function ResolveTemplatePath() As String
            If String.IsNullOrEmpty(_templatePath) Then Return ""
            If File.Exists(_templatePath) Then Return _templatePath
            Dim theme As String = AppInfoSettings.Current.GetOptionString("Theme", Nothing, "")
            Dim themePath As String = SharedUtils.GetDesignThemesPath(theme, _templatePath)
            If File.Exists(themePath) Then Return themePath
            Return ""
        End Function

        Private Function ReadTemplate() As String
            Dim path As String = ResolveTemplatePath()
            If path = "" Then
                Throw New FileNotFoundException("The template " & _templatePath & " does not exist", _templatePath)
            End If
            Return File.ReadAllText(path)
        End Function

        Private Shared Function ReplaceControlTag(ByVal html As String, ByVal controlName As String, ByVal content As String) As String
            Return Regex.Replace(html, String.Format(ControlTagPattern, controlName), content.Replace("$", "$$"), RegexOptions.IgnoreCase)
        End Function

        Private Function RecordFieldsHtml(ByVal name As String) As String
            Dim html As New StringBuilder()
            html.Append("<GEN:RECORD NAME=""").Append(name).Append("""><table cellpadding=""0"" cellspacing=""0"">")
            For Each fieldName As String In _fieldNames
                html.Append("<tr><td class=""fieldLabel"">").Append(LabelTag(fieldName)).Append("</td>")
                html.Append("<td class=""fieldValue"">").Append(ValueTag(fieldName)).Append("</td></tr>")
            Next
            html.Append("</table></GEN:RECORD>")
            Return html.ToString()
        End Function

        Private Function TableRowsHtml(ByVal name As String) As String
            Dim html As New StringBuilder()
            For Each searchName As String In _searchNames
                html.Append("<GEN:SEARCHFILTER NAME=""").Append(searchName).Append(""" />")
            Next
            If _filters.Count > 0 Then
                html.Append("<table cellpadding=""0"" cellspacing=""0""><tr>")
                For Each filter As FilterInfo In _filters
                    html.Append("<td class=""fieldLabel"">").Append(filter.FieldName).Append("</td><td class=""fieldValue""><GEN:FIELDFILTER NAME=""").Append(filter.Name).Append(""" /></td>")
                Next
                html.Append("</tr></table>")
            End If
            html.Append("<table cellpadding=""0"" cellspacing=""0""><tr>")
            If _selectionName IsNot Nothing Then html.Append("<th></th>")
            For Each fieldName As String In _fieldNames
                html.Append("<th class=""fieldLabel"">").Append(LabelTag(fieldName)).Append("</th>")
            Next
            html.Append("</tr><GEN:TABLE NAME=""").Append(name).Append("""><tr>")
            If _selectionName IsNot Nothing Then html.Append("<td><GEN:SELECTION NAME=""").Append(_selectionName).Append(""" /></td>")
            For Each fieldName As String In _fieldNames
                html.Append("<td class=""fieldValue"">").Append(ValueTag(fieldName)).Append("</td>")
            Next
            html.Append("</tr></GEN:TABLE></table>")
            Return html.ToString()
        End Function

        Private Shared Function LabelTag(ByVal fieldName As String) As String
            Return "<GEN:FIELDLABEL NAME=""" & GetFieldLabelName(fieldName) & """ />"
        End Function

        Private Shared Function ValueTag(ByVal fieldName As String) As String
            Return "<GEN:FIELDVALUE NAME=""" & GetFieldValueName(fieldName) & """ />"
        End Function

    End Class

End Namespace
