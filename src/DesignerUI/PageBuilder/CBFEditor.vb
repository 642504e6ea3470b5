' Translates page-designer objects for one record or table panel (field values, labels, filters,
' searches, buttons, page and grand totals) into binding calls on a PanelBinder built from a
' component definition. The constructor sets the two pieces of shared state: the binder that
' receives every binding and the RecordInfo whose table definition resolves field names and whose
' name is passed to the bindings. Most Add methods look up their field's column first and throw
' before binding anything if it is missing. Delete methods remove the compositor by name. Adding
' or deleting a filter also rebinds the filter buttons.
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement
Imports GalvaVik.DesignerUI.PageBuilder.BaseInfo
Imports GalvaVik.Designer.PanelTemplate
Imports BaseClasses.Utils

Namespace DesignerUI.PageBuilder
	Public Class CBFEditor

		''' <summary>
		''' Receives every binding and removal made by this class; it is created once in the
		''' constructor from the component definition.
		''' </summary>
		Private Property PanelBinderObj() As PanelBinder

		''' <summary>
		''' Record whose TableDefinition resolves field names and whose Name is passed to the binder
		''' as the owning control.
		''' </summary>
		Private Property RecInfo() As RecordInfo

		Public Sub New(ByVal definition As ComponentDefinitions.ComponentDefinition, ByVal recInfo As RecordInfo)
			If definition Is Nothing Then
				Throw New ArgumentNullException("The component definition cannot be nothing.")
			End If
			PanelBinderObj = New PanelBinder(definition)
			Me.RecInfo = recInfo
		End Sub

		Public Sub AddFieldValue(ByVal fieldValue As FieldValueInfo)
			If fieldValue Is Nothing Then
				Throw New ArgumentNullException("The filed value info cannot be nothing.")
			End If
			' Columns are looked up by any of their names; an unknown field raises
			' ArgumentException before anything is bound.
			Dim columnDef As ColumnDefinition = RecInfo.TableDefinition.GetColumnByAnyName(fieldValue.FieldName)
			If columnDef Is Nothing Then
				Throw New ArgumentException("The field does not exist in the table definition.")
			End If

			' A field with no compositor yet gets its editability from the column and the panel
			' type, while an existing compositor keeps the editability its current display style
			' already gives it.
			Dim editable As Boolean = False
			If Not PanelBinderObj.CompositorExists(fieldValue.Name) Then
				If AppWizardUtils.IsEditable(columnDef, RecInfo.PanelType) Then
					editable = True
				End If
			Else
				editable = PanelBinderObj.IsDisplayStyleEditable(fieldValue.Name)
			End If

			' The last argument comes from the field's own parent record, not from RecInfo, and
			' tells the binder whether that panel shows multiple records.
			PanelBinderObj.BindFieldValue(fieldValue.Name, columnDef, editable, False, RecInfo.Name, DesignTemplateHelper.IsMultipleRecordsPanel(fieldValue.ParentRecord.PanelType))
		End Sub

		Public Sub DeleteFieldValue(ByVal fieldValue As FieldValueInfo)
			PanelBinderObj.RemoveCompositor(fieldValue.Name)
		End Sub

		Public Sub AddFieldLabel(ByVal fieldLabel As FieldLabelInfo)
			If fieldLabel Is Nothing Then
				Throw New ArgumentNullException("The field label cannot be nothing.")
			End If
			Dim columnDef As ColumnDefinition = RecInfo.TableDefinition.GetColumnByAnyName(fieldLabel.FieldName)
			If columnDef Is Nothing Then
				Throw New ArgumentException("The field does not exist in the table definition.")
			End If
			PanelBinderObj.BindFieldLabel(fieldLabel.Name, RecInfo.Name, "", fieldLabel.Hyperlink, Nothing, columnDef, RecInfo.Name, False)
		End Sub

		Public Sub DeleteFieldLabel(ByVal FieldLabel As FieldLabelInfo)
			PanelBinderObj.RemoveCompositor(FieldLabel.Name)
		End Sub

		Public Sub AddFilter(ByVal filter As FilterInfo)
			If filter Is Nothing Then
				Throw New ArgumentNullException("The field filter cannot be nothing.")
			End If
			Dim columnDef As ColumnDefinition = RecInfo.TableDefinition.GetColumnByAnyName(filter.FieldName)
			If columnDef Is Nothing Then
				Throw New ArgumentException("The field does not exist in the table definition.")
			End If
			' The filter is bound under its parent record's name. Rebinding the filter buttons
			' afterwards makes the new filter appear in their entry lists.
			PanelBinderObj.BindFieldFilter(filter.Name, filter.ParentRecord.Name, "", columnDef, RecInfo.Name, False)

			BindFilterButton(filter)
		End Sub

		Public Sub DeleteFilter(ByVal filter As FilterInfo)
			' The compositor is removed before the buttons are rebound, so CompositorExists is
			' false for this filter and it drops out of the buttons' entry lists.
			PanelBinderObj.RemoveCompositor(filter.Name)

			BindFilterButton(filter)
		End Sub

		''' <summary>
		''' Rebuilds the entry lists of the table-level and column-level filter buttons. It walks
		''' the parent record's filters by index until GetFilter returns Nothing and keeps only
		''' filters that are not marked for deletion, have a compositor and use the TextBox display
		''' style. For example, if A is an AboveTable TextBox filter and B is a TextBox filter in
		''' another format, calling this with B gives newEntries [A] and aboveColumnFilterEntries
		''' [B].
		''' </summary>
		Public Sub BindFilterButton(ByVal filter As FilterInfo)
			Dim justAdded As Boolean = False
			Dim newEntries As New ArrayList(5)

			Dim aboveColumnFilterEntries As ArrayList = New ArrayList(5)
			Dim i As Integer = 0

			While True
				Dim aFilter As FilterInfo = filter.ParentRecord.GetFilter(i)
				If aFilter Is Nothing Then
					Exit While
				End If

				If aFilter.GetActionType() <> ActionType.Delete AndAlso _
					Me.PanelBinderObj.CompositorExists(aFilter.Name) Then

					Dim compAttrGrp As ComponentDefinitions.ComponentAttributeGroup = PanelBinderObj.CdfComponent.GetCompositor(aFilter.Name)
					If compAttrGrp.IsAttributePresent("FieldDisplayStyle") Then
						Dim fieldDisplayStyle As String = compAttrGrp.GetAttribute("FieldDisplayStyle")
						If fieldDisplayStyle.Equals("TextBox") Then
							If aFilter.Format = FilterInfo.FilterFormatType.AboveTable Then
								newEntries.Add(aFilter.Name)
							ElseIf StringUtils.InvariantUCase(aFilter.Name).Equals(StringUtils.InvariantUCase(filter.Name)) Then
								aboveColumnFilterEntries.Add(aFilter.Name)
							End If
						End If
					End If
				End If
				i += 1
			End While

			' Each button is rebound only when its name is non-blank, and the lists are always
			' rebuilt from scratch, so a button whose filters are all gone is rebound with an
			' empty list.
			If filter.ParentRecord.AboveTableFilterButtonName IsNot Nothing AndAlso _
				filter.ParentRecord.AboveTableFilterButtonName.Trim() <> "" Then

				PanelBinderObj.BindFieldFilterButton(filter.ParentRecord.AboveTableFilterButtonName, _
						"Button", "", "..\Shared\ThemeButton.html", newEntries, filter.ParentRecord.Name, "Table", RecInfo.Name, False)
			End If

			If filter.AboveColumnFilterButtonName IsNot Nothing AndAlso _
				filter.AboveColumnFilterButtonName.Trim() <> "" Then

				PanelBinderObj.BindFieldFilterButton(filter.AboveColumnFilterButtonName, _
						"Button", "", "..\Shared\ThemeButton.html", aboveColumnFilterEntries, filter.ParentRecord.Name, "Table", RecInfo.Name, False)
			End If
		End Sub

		Public Sub UpdateRecord(ByVal record As RecordInfo)
			' Stays Nothing for a top-level record, and that value is passed through to the
			' binder.
			Dim parentRecordName As String = Nothing
			If record.ParentRecord IsNot Nothing Then
				parentRecordName = record.ParentRecord.Name
			End If

			If record.IsTablePanel Then
				PanelBinderObj.BindTable(record.Name, record.TableDefinition.TableName, record.ForeignKeyName, _
					parentRecordName, record.QueryDef, record.DataSource, record.DataSourceArg, record.InsideControl, record.InsideItemTemplate)

				' The dialog title is rebound only when the table name changed and a non-blank
				' title exists. The True argument marks a table panel; the record branch passes
				' False.
				If record.TableNameWasChanged AndAlso _
					record.TitleName IsNot Nothing AndAlso _
					record.TitleName.Trim() <> "" Then
					PanelBinderObj.BindDialogTitle(record.TitleName, record.TableDefinition.TableName, record.PanelType, True, True, record.InsideControl, record.InsideItemTemplate)
				End If

				' Only table panels get an order-by binding; record panels never reach
				' UpdateSortOrder from here.
				UpdateSortOrder(record.Name, record.DefaultSortOrder, record.SecondarySortOrder)
			Else
				' True only for the exact panel type "Add One Record"; every other record panel is
				' bound as not adding a record.
				Dim addRecordPanelFlag As Boolean = (record.PanelType = "Add One Record")
				PanelBinderObj.BindRecord(record.Name, record.TableDefinition.TableName, record.ForeignKeyName, parentRecordName, addRecordPanelFlag, record.QueryDef, record.DataSource, record.DataSourceArg, record.InsideControl, record.InsideItemTemplate)
				If record.TableNameWasChanged AndAlso Not record.TitleName Is Nothing AndAlso Not record.TitleName.Trim() = "" Then
					PanelBinderObj.BindDialogTitle(record.TitleName, record.TableDefinition.TableName, record.PanelType, False, True, record.InsideControl, record.InsideItemTemplate)
				End If
			End If
		End Sub

		Public Sub UpdateSortOrder(ByVal tableControlName As String, ByVal defaultSortOrder As String, ByVal secondarySortOrder As String)
			PanelBinderObj.BindOrderBy(tableControlName, defaultSortOrder, secondarySortOrder)
		End Sub

		Public Sub AddSearch(ByVal search As SearchInfo)
			If search Is Nothing Then
				Throw New ArgumentNullException("The search filter cannot be nothing.")
			End If
			If search.Fields Is Nothing Then
				' A search with no field list returns without binding anything.
				Return
			End If
			Dim field As String
			Dim list As ArrayList = New ArrayList(5)
			For Each field In search.Fields
				Dim colDef As ColumnDefinition = RecInfo.TableDefinition.GetColumnByAnyName(field)
				' Unlike the other Add methods, unknown search fields are skipped silently, so the
				' list may be empty and an empty array is then bound.
				If colDef IsNot Nothing Then
					list.Add(colDef)
				End If
			Next

			Dim correspondingLabelName As String = ""
			Dim correspondingHelpButtonName As String = ""
			Dim buttonType As String = ""
			Dim correspondingHelpButtonImageURL As String = ""

			If search.CorrespondingLabel IsNot Nothing Then
				correspondingLabelName = search.CorrespondingLabel.Attribute("NAME")
			End If
			If search.CorrespondingButton IsNot Nothing Then
				correspondingHelpButtonName = search.CorrespondingButton.Attribute("NAME")
				correspondingHelpButtonImageURL = search.CorrespondingButton.Attribute("IMAGEURL")
			End If

			If search.CorrespondingButton IsNot Nothing Then
				' Keeps the part of the tag name after the first colon. For example,
				' "asp:ImageButton" has the colon at index 3, so Substring(4) gives "ImageButton";
				' a tag with no colon gives IndexOf -1 and the whole tag name is kept.
				buttonType = search.CorrespondingButton.TagName.Substring(search.CorrespondingButton.TagName.IndexOf(":") + 1)
				buttonType = ConvertToButtonType(buttonType)
			End If

			PanelBinderObj.BindSearchFilter(search.Name, RecInfo.Name, "", correspondingLabelName, search.Operator, _
				search.IsCaseSensitive, DirectCast(list.ToArray(GetType(ColumnDefinition)), ColumnDefinition()), correspondingHelpButtonName, _
				buttonType, correspondingHelpButtonImageURL, search.CorrespondingButtonURL, RecInfo.Name, True)
		End Sub

		''' <summary>
		''' Maps a tag name to its canonical casing. For example, "imagebutton" becomes
		''' "ImageButton". Any name other than the three supported button types throws
		''' ArgumentException.
		''' </summary>
		Private Function ConvertToButtonType(ByVal buttonType As String) As String
			If StringUtils.InvariantUCase(buttonType).Equals(StringUtils.InvariantUCase("Button")) Then
				Return "Button"
			ElseIf StringUtils.InvariantUCase(buttonType).Equals(StringUtils.InvariantUCase("ImageButton")) Then
				Return "ImageButton"
			ElseIf StringUtils.InvariantUCase(buttonType).Equals(StringUtils.InvariantUCase("LinkButton")) Then
				Return "LinkButton"
			Else
				Throw New ArgumentException("The passed button type [" & buttonType & "] is not supported.")
			End If
		End Function

		Public Sub DeleteSearch(ByVal search As SearchInfo)
			PanelBinderObj.RemoveCompositor(search.Name)
		End Sub

		Public Sub AddButton(ByVal button As ButtonInfo)
			If button Is Nothing Then
				Throw New ArgumentNullException("The button cannot be nothing.")
			End If

			' Every binding made here is owned by this editor's record; parentType tells the
			' binder whether that owner is a table or a record.
			Dim parentName As String = RecInfo.Name
			Dim parentType As String = "Record"
			If RecInfo.IsTablePanel Then
				parentType = "Table"
			End If

			Dim buttonType As String = "Button"
			Dim buttonText As String = ""
			Dim buttonImageURL As String = ""
			Dim buttonAction As String = ""
			Dim buttonValidate As String = "False"
			Dim onUpdateAction As String = ""

			Dim redirectURL As String = ""
			Dim normalText As String = ""
			Dim commandName As String = ""
			Dim displayAsLink As Boolean = False
			Dim buttonValue As String = ""
			Dim includesText As Boolean = True
			Dim actionContextArray As New ArrayList(1)
			' Defaults to the panel name. Cancel, OK and Save on a one-record panel set it to
			' Nothing, and their context array holds "page" instead.
			Dim actionContext As String = parentName
			Dim danglingFlag As Boolean = False

			Select Case button.ButtonActionType
				Case ButtonActionTypes.AddButton
					actionContextArray.Add(parentName)
					buttonValue = "Btn:Add"
					buttonAction = "AddRecord"
				Case ButtonActionTypes.CancelButton
					buttonValue = "Btn:Cancel"
					buttonAction = "ResetData"
					redirectURL = "Back"
					actionContextArray.Add("page")
					actionContext = Nothing
				Case ButtonActionTypes.DeleteButton
					actionContextArray.Add(parentName)
					buttonValue = "Btn:Delete"
					buttonAction = "DeleteRecord"
					' Only on "Edit Multiple Records" panels is deletion deferred until update.
					If RecInfo.PanelType = "Edit Multiple Records" Then
						onUpdateAction = "DeleteOnUpdate"
					End If
				Case ButtonActionTypes.EditButton
					buttonValue = "Btn:Edit"
					buttonAction = "Redirect"
					redirectURL = PanelBuilder.GetEditPageRedirectURL(button.TableAlias, "Edit", "Record")
				Case ButtonActionTypes.ExportButton
					actionContextArray.Add(parentName)
					buttonValue = "Btn:Export"
					buttonAction = "ExportData"
				Case ButtonActionTypes.NewButton
					buttonValue = "Btn:New"
					buttonAction = "Redirect"
					redirectURL = PanelBuilder.GetNewPageRedirectURL(button.TableAlias, "Add", "Record")
				Case ButtonActionTypes.OKButton
					actionContextArray.Add("page")
					buttonValue = "Btn:OK"
					redirectURL = "Back"
					actionContext = Nothing
					' OK validates input only on single edit or add panels.
					If RecInfo.PanelType = "Edit One Record" OrElse _
						RecInfo.PanelType = "Add One Record" Then

						buttonValidate = "True"
					End If
				Case ButtonActionTypes.SaveButton
					actionContextArray.Add("page")
					buttonValue = "Btn:Save"
					buttonAction = "UpdateData"
					buttonValidate = "True"
					If DesignTemplateHelper.IsOneRecordPanel(RecInfo.PanelType) Then
						redirectURL = "Back"
						normalText = "updatedata"
						actionContext = Nothing
					End If
				Case ButtonActionTypes.RowEditButton
					' The row edit and row view cases are the only ones that change buttonType, so
					' they are the only buttons that reach BindButton below. They are image
					' buttons with an icon, a command name, link display and the dangling flag
					' set.
					buttonType = "ImageButton"
					redirectURL = PanelBuilder.GetEditPageRedirectURL(button.TableAlias, "Edit", "Record")
					buttonImageURL = "../Images/icon_edit.gif"
					commandName = "Txt:EditRecord"
					displayAsLink = True
					danglingFlag = True
				Case ButtonActionTypes.RowViewButton
					buttonType = "ImageButton"
					redirectURL = PanelBuilder.GetViewPageRedirectURL(button.TableAlias, "Show", "Record")
					buttonImageURL = "../Images/icon_view.gif"
					commandName = "Txt:ViewRecord"
					displayAsLink = True
					danglingFlag = True
			End Select

			' Edit and Delete act on the rows chosen in the table panel's selection column.
			If RecInfo.IsTablePanel AndAlso (button.ButtonActionType = ButtonActionTypes.EditButton OrElse button.ButtonActionType = ButtonActionTypes.DeleteButton) Then
				PanelBinderObj.BindSelection(PanelBuilder.GetRowSelectionName(parentName), parentName)
			End If
			' A plain button is bound as the Application Wizard's Save button: a PushButton showing
			' its text (Cancel for Btn:Cancel).
			If buttonType = "Button" Then
				' Stripping the prefix turns "Btn:Save" into "Save". An action type that matches
				' no case leaves buttonValue empty and binds a push button with empty text. The
				' early return means the action, redirect and context values set above are not
				' passed on for these buttons.
				PanelBinderObj.BindPushButton(button.Name, buttonValue.Replace("Btn:", ""))
				Return
			End If

			PanelBinderObj.BindButton( _
				button.Name, buttonType, parentName, parentType, _
				"", buttonImageURL, buttonText, buttonValidate, buttonAction, _
				False, onUpdateAction, actionContextArray, redirectURL, normalText, commandName, _
				displayAsLink, buttonValue, includesText, "..\Shared\ThemeButton.html", actionContext, danglingFlag)
		End Sub

		Public Sub DeleteButton(ByVal button As ButtonInfo)
			PanelBinderObj.RemoveCompositor(button.Name)
		End Sub

		Public Sub AddPageTotal(ByVal pageTotal As PageTotalInfo)
			If pageTotal Is Nothing Then
				Throw New ArgumentNullException("The page total cannot be nothing.")
			End If
			Dim columnDef As ColumnDefinition = RecInfo.TableDefinition.GetColumnByAnyName(pageTotal.FieldName)
			If columnDef Is Nothing Then
				Throw New ArgumentException("The field does not exist in the table definition.")
			End If
			' Page totals and grand totals bind the same way: the field must resolve to a column,
			' and the total is attached to this editor's record.
			PanelBinderObj.BindPageTotal(pageTotal.Name, columnDef, RecInfo.Name, False)
		End Sub

		Public Sub DeletePageTotal(ByVal pageTotal As PageTotalInfo)
			PanelBinderObj.RemoveCompositor(pageTotal.Name)
		End Sub

		Public Sub AddGrandTotal(ByVal grandTotal As GrandTotalInfo)
			If grandTotal Is Nothing Then
				Throw New ArgumentNullException("The grand total cannot be nothing.")
			End If
			Dim columnDef As ColumnDefinition = RecInfo.TableDefinition.GetColumnByAnyName(grandTotal.FieldName)
			If columnDef Is Nothing Then
				Throw New ArgumentException("The field does not exist in the table definition.")
			End If
			PanelBinderObj.BindGrandTotal(grandTotal.Name, columnDef, RecInfo.Name, False)
		End Sub

		Public Sub DeleteGrandTotal(ByVal grandTotal As GrandTotalInfo)
			PanelBinderObj.RemoveCompositor(grandTotal.Name)
		End Sub

		Public Sub Rename(ByVal oldName As String, ByVal newName As String)
			' Compositors are identified only by name, so later Delete calls must use the new
			' name.
			PanelBinderObj.RenameCompositor(oldName, newName)
		End Sub

	End Class
End Namespace
