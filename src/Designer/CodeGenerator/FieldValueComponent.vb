' Generates design-time ASP.NET markup for a single field-value control. The tag comes from the
' FieldDisplayStyle attribute and the data type of the bound column. RenderControl is the entry
' point. It resolves the column from the Table and Field attributes through LookupTableDefinition
' and GetDataColumn, copies attributes into the Friend fields, and dispatches to one Render*
' helper per display style. Editable date, currency and integer text boxes are wrapped in a
' one-row table: a cell for the input with a client key handler, a cell for server-side
' increment/decrement buttons, and a cell for the date selector and validators. The column lookup
' is never cached, so every DataTypeIs* check and format helper calls GetDataColumn again.
Imports BaseClasses.Utils

Namespace Designer.CodeGenerator

    Partial Friend Class FieldValueComponent
        Inherits ControlGenerator

        'control generation code
        Friend ShowCalendar As Boolean = False

        Friend Context As Global.GalvaVik.Designer.Schema.ApplicationDataCache

        ''' <summary>
        ''' Backing store for DisplayControlDisplaysFieldContent. RenderControl sets it through that
        ''' property, and it decides whether the control is wrapped in the table layout and whether
        ''' the extra cells are written and closed.
        ''' </summary>
        Friend _renderKeyHandler As Boolean = False
        ''' <summary>
        ''' Set by RenderControl to the resolved column's Name, or to the control ID when no column
        ''' resolves but a Name attribute exists. It is used as the FieldName substitution in the
        ''' max-length validator's default error message.
        ''' </summary>
        Friend FieldName As String = ""
        Friend FieldAttribute As String = ""
        ''' <summary>
        ''' Copied from the FieldDisplayStyle attribute in RenderControl. The dispatch Select Case,
        ''' IsEditableBoundColumn, the max-length validator and the large-list check all read it, so
        ''' they must run after that assignment.
        ''' </summary>
        Friend DisplayStyle As String = ""
        Friend TableName As String = ""

        ''' <summary>
        ''' Reports the value RenderControl stored from ShouldRenderCalendar, so it stays at its
        ''' default False until RenderControl has run.
        ''' </summary>
        Private ReadOnly Property IsCalendarShown() As Boolean
            Get
                Return ShowCalendar
            End Get
        End Property

        'control generation code
        Protected Overrides Sub RenderControl()
            Dim separateDateSelector As String = ""

            ' Evaluated before DisplayStyle is assigned below, which is why ShouldRenderCalendar
            ' reads the FieldDisplayStyle attribute itself instead of the field.
            ShowCalendar = ShouldRenderCalendar()

            ' If the column lookup finds no column (GetDataColumn also returns Nothing when the lookup
            ' throws), FieldName falls back to the control ID, but only when a Name attribute is present;
            ' otherwise it keeps its previous value.
            Dim dataColumn As Global.BaseClasses.Data.BaseColumn = GetDataColumn()
            If Not IsNothing(dataColumn) Then
                FieldName = dataColumn.Name
            ElseIf attributes.IsAttributePresent("Name") Then
                FieldName = Me.ID
            End If

            ' Each attribute is copied only when present, so an absent attribute leaves whatever
            ' value the field already held.
            If Me.attributes.IsAttributePresent("Field") Then
                FieldAttribute = Me.attributes.GetAttribute("Field")
            End If

            If Me.attributes.IsAttributePresent("Table") Then
                TableName = Me.attributes.GetAttribute("Table")
            End If

            If Me.attributes.IsAttributePresent("FieldDisplayStyle") Then
                DisplayStyle = Me.attributes.GetAttribute("FieldDisplayStyle")
            End If

            ' True only for a TextBox on a date, currency or integer column. For the rest of this
            ' method it switches on the table layout, the onkeyup handler and the
            ' increment/decrement cell.
            Me.DisplayControlDisplaysFieldContent = IsEditableBoundColumn()

            ' RequiredRoles is stored wrapped in PRoles, WUG and AM tags, and stripping them
            ' leaves the bare role text; for example <PRoles>Admin</PRoles> becomes Admin. The
            ' value is only used by the TextBox branch below.
            Dim requiredRoles = ""
            If attributes.IsPropertyExists("RequiredRoles".ToString, True) Then
                Dim thisRoles As Global.GalvaVik.Designer.ComponentDefinitions.PassthroughValue = attributes.GetProperty("RequiredRoles".ToString, True)
                requiredRoles = thisRoles.Value.Replace("<PRoles>", "").Replace("</PRoles>", "")
                requiredRoles = requiredRoles.Replace("<WUG>", "").Replace("</WUG>", "")
                requiredRoles = requiredRoles.Replace("<AM>", "").Replace("</AM>", "")
            End If
            ' An empty style renders the plain control tag, and any style not listed throws an
            ' ArgumentException, so a new display style needs its own Case here.
            Select Case DisplayStyle
                Case "TextBox"
                    If Me.DisplayControlDisplaysFieldContent Then
                        RenderBeginTableAndTR(writer)
                        Dim numberDivString As String = ""
                        Dim populateNumberDivActionString As String = ""
                        ' Chooses the client onkeyup script and the matching server-side button
                        ' expression by column type. Month-typed columns are tested before general
                        ' dates. When increment/decrement is disabled, both strings stay empty and
                        ' the control tag gets an empty handler.
                        If Not DesignerContext.IsIncrementDecrementEnabled(attributes) Then
                            numberDivString = ""
                            populateNumberDivActionString = ""
                        ElseIf DataTypeIsSpecificMonth() Then
                            ' An empty result means the column's date format is not one the
                            ' selector accepts (see isValidFormatForDateSelector), and the
                            ' DateFormat onkeyup script is then left out as well.
                            populateNumberDivActionString = GetDateValueForPopulateNumberDivActionString(False)
                            If populateNumberDivActionString <> "" Then
                                Dim column As Global.BaseClasses.Data.BaseColumn = GetDataColumn()
                                numberDivString = "DateFormat(this, this.value, event.keyCode, '" + DesignerContext.GetDateFormatPattern(column, GetDataFormatForDateSelector(column)) + "')"
                            End If
                        ElseIf DataTypeIsSpecificDate() Then
                            populateNumberDivActionString = GetDateValueForPopulateNumberDivActionString(True)
                            If populateNumberDivActionString <> "" Then
                                Dim column As Global.BaseClasses.Data.BaseColumn = GetDataColumn()
                                numberDivString = "DateFormat(this, this.value, event.keyCode, '" + DesignerContext.GetDateFormatPattern(column, GetDataFormatForDateSelector(column)) + "')"
                            End If
                        ElseIf DataTypeIsCurrency() Then
                            ' The three column format values are built the same way and in the
                            ' same order as in GetCurrencyValueForPopulateNumberDivActionString,
                            ' so the client script and the server buttons receive matching
                            ' arguments.
                            numberDivString = "adjustCurrency(this, event.keyCode,'" + DesignerContext.FormatColumnDisplay(Me.attributes, GetDataColumn()) + "', '" + DesignerContext.GetColumnFormatPattern(Me.attributes, GetDataColumn()) + "', '" + DesignerContext.IsColumnFormatMatching(Me.attributes, GetDataColumn()).ToString + "');"
                            populateNumberDivActionString = GetCurrencyValueForPopulateNumberDivActionString()
                        Else
                            ' Fallback for integer-number columns, the only remaining type that
                            ' can make DisplayControlDisplaysFieldContent true.
                            numberDivString = "adjustInteger(this, event.keyCode)"
                            populateNumberDivActionString = GetIntegerValueForPopulateNumberDivActionString()
                        End If

                        ' The quoted roles become an extra last argument of the generated
                        ' data-binding call by rewriting its ") %>" ending. For example, Admin
                        ' turns an ending of ,"") %> into ,"", "Admin") %>. An empty button string
                        ' contains no such ending and is left unchanged.
                        If requiredRoles <> "" Then
                            requiredRoles = """" & requiredRoles & """"
                            populateNumberDivActionString = populateNumberDivActionString.Replace(") %>", ", " & requiredRoles & ") %>")
                        End If

                        ' The first cell holds the input control with the key handler. The second
                        ' cell is opened here for the buttons, and possibly the large-list link,
                        ' and is left open until the closing sequence further below.
                        writer.WriteLine("<td style=""padding-right: 5px; vertical-align:top"">")
                        RenderFieldValueControlTag("onkeyup", numberDivString)
                        writer.WriteLine("</td>")
                        writer.WriteLine("<td style=""padding-right: 5px; white-space:nowrap;"">")
                        writer.WriteLine(populateNumberDivActionString)
                    Else
                        RenderFieldValueControlTag("", "")
                    End If
                Case "Label"
                    RenderFieldValueLabel()
                Case "ListBox"
                    RenderFieldValueListBox()
                Case "Literal"
                    RenderFieldValueLiteral()
                Case "DropDownList"
                    RenderFieldValueDropDownList()
                Case "RadioButtonList"
                    RenderFieldValueRadioButtonList()
                Case "FileUpload"
                    RenderFieldValueFileUpload()
                Case "LinkButton"
                    RenderFvLinkButton()
                Case "ImageButton"
                    RenderFvImageButton()
                Case "PushButton"
                    RenderFvPushButton()
                Case "Image"
                    RenderFieldValueImage()
                Case "CheckBox"
                    RenderFvCheckBox()
                Case "FileDownload"
                    RenderFvLinkButton()
                Case ""
                    RenderFieldValueControlTag("", "")
                Case Else
                    Throw New ArgumentException("ImlFieldValueComponent.RenderControlTag does not yet support " + Me.DisplayStyle)
            End Select

            ' Written straight after the control. DropDownList never enables the table layout, so
            ' the link is not placed in a cell.
            If ShouldRenderLargeListSelector() Then
                writer.WriteLine()
                RenderFvLlsHyperlink()
            End If

            ' With the table layout, this closes the button cell and opens a third cell, which
            ' RenderEndTableAndTR later closes. Without the layout, the date selector follows the
            ' control directly.
            If DisplayControlDisplaysFieldContent Then
                writer.WriteLine("</td>")
                writer.WriteLine("<td style=""padding-right: 5px"">")

                If DataTypeIsSpecificDate() Then
                    RenderFieldValueDateSelector()
                End If
            Else
                If DataTypeIsSpecificDate() Then
                    RenderFieldValueDateSelector()
                End If
            End If

            ' Both validator helpers are gated by the same GenerateValidator property, and the
            ' max-length helper further limits itself to the TextBox style.
            If ShouldGenerateValidator() Then
                RenderFieldValueValidator()
                RenderTextBoxMaxLengthValidator()
            End If

            ' Mirrors the RenderBeginTableAndTR call in the TextBox branch, so the table, row and
            ' last cell are closed only when they were opened.
            If DisplayControlDisplaysFieldContent Then
                RenderEndTableAndTR(writer)
            End If
        End Sub

        ''' <summary>
        ''' Builds a data-binding expression that calls
        ''' SystemUtils.GenerateIncrementDecrementButtons at page run time for the control found by
        ''' controlIDPrefix. The leading Boolean is true when IsFrameworkVersionTwo or FrameworkInfo
        ''' reports true. The three trailing empty strings are the format slots that only the
        ''' currency and date variants fill.
        ''' </summary>
        Private Function GetIntegerValueForPopulateNumberDivActionString() As String
            If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
                Return "<%# SystemUtils.GenerateIncrementDecrementButtons(true, Container.FindControl(""" + controlIDPrefix + _
                    """),""NumberTextBox"","""","""","""") %>"
            Else
                Return "<%# SystemUtils.GenerateIncrementDecrementButtons(false, Container.FindControl(""" + controlIDPrefix + _
                    """),""NumberTextBox"","""","""","""") %>"
            End If
        End Function

        ''' <summary>
        ''' Same expression as the integer variant, but with type CurrencyTextBox and the three
        ''' column format values in the trailing slots. Each of the three values calls GetDataColumn
        ''' again.
        ''' </summary>
        Private Function GetCurrencyValueForPopulateNumberDivActionString() As String
            Dim columnCurrencySymbol As String = DesignerContext.FormatColumnDisplay(Me.attributes, GetDataColumn())

            Dim columnCurrencyDecimalSeparator As String = DesignerContext.GetColumnFormatPattern(Me.attributes, GetDataColumn())

            Dim columnCurrencySymbolFollowsValue As String = DesignerContext.IsColumnFormatMatching(Me.attributes, GetDataColumn()).ToString

            If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
                Return "<%# SystemUtils.GenerateIncrementDecrementButtons(true, Container.FindControl(""" + controlIDPrefix + _
    """),""CurrencyTextBox"",""" + columnCurrencySymbol + """,""" + columnCurrencyDecimalSeparator + _
    """,""" + columnCurrencySymbolFollowsValue + """) %>"
            Else
                Return "<%# SystemUtils.GenerateIncrementDecrementButtons(false, Container.FindControl(""" + controlIDPrefix + _
    """),""CurrencyTextBox"",""" + columnCurrencySymbol + """,""" + columnCurrencyDecimalSeparator + _
    """,""" + columnCurrencySymbolFollowsValue + """) %>"
            End If
        End Function

        ''' <summary>
        ''' Prefers an explicit DataFormat property over the column's display format. When the
        ''' property is absent, dc must not be Nothing, because its ToDisplayStringFormat is read.
        ''' </summary>
        Private Function GetDataFormatForDateSelector(ByVal dc As Global.BaseClasses.Data.BaseColumn) As String
            Dim dataFormat As String = ""
            If Me.attributes.IsPropertyExists("DataFormat", False) Then
                dataFormat = Me.attributes.GetPropertyString("DataFormat", False)
            Else
                dataFormat = dc.ToDisplayStringFormat
            End If
            Return dataFormat
        End Function

        ''' <summary>
        ''' Accepts exactly "d" (case-sensitive) for any column. MM/YYYY in any letter case is
        ''' accepted only on month-typed columns. For example, "mm/yyyy" passes for a Date column
        ''' type, while "D" never passes here.
        ''' </summary>
        Private Function isValidFormatForDateSelector(ByVal dataFormat As String) As Boolean
            Dim dataFormatIsValid As Boolean = False

            If dataFormat.Equals("d") Then
                dataFormatIsValid = True
            ElseIf DataTypeIsSpecificMonth() AndAlso StringUtils.InvariantUCase(dataFormat).Equals(StringUtils.InvariantUCase("MM/YYYY")) Then
                dataFormatIsValid = True
            End If
            Return dataFormatIsValid
        End Function

        ''' <summary>
        ''' Checks for an exact, case-sensitive match against the single-letter standard .NET date
        ''' and time format specifiers. Anything longer, such as a custom pattern like dd/MM/yyyy,
        ''' returns False.
        ''' </summary>
        Private Function isValidDotNetFormat(ByVal dataFormat As String) As Boolean
            Dim dotNetFormats As String() = {"d", "D", "F", "m", "M", "t", "T", "s", "S", "y", "Y"}
            Dim dataFormatIsValid As Boolean = False
            For Each item As String In dotNetFormats
                If item.Equals(dataFormat) Then
                    dataFormatIsValid = True
                End If
            Next
            Return dataFormatIsValid
        End Function

        ''' <summary>
        ''' Returns an empty string when the column's format fails isValidFormatForDateSelector, and
        ''' callers treat that as no buttons and no client script. Otherwise GetDateFormatPattern
        ''' turns the format into a pattern, which is passed as the format argument of a DateTextBox
        ''' button call.
        ''' </summary>
        Private Function GetDateValueForPopulateNumberDivActionString(Optional ByVal IncrementMonth As Boolean = True) As String
            Dim dc As Global.BaseClasses.Data.BaseColumn
            Dim dataFormat As String
            Dim increment As Boolean = False
            Dim numberDiv As String = ""
            dataFormat = ""
            dc = GetDataColumn()
            dataFormat = GetDataFormatForDateSelector(dc)
            If isValidFormatForDateSelector(dataFormat) Then
                numberDiv = DesignerContext.GetDateFormatPattern(dc, dataFormat)
            Else
                Return ""
            End If
            If DesignerContext.IsFrameworkVersionTwo() OrElse DesignerContext.FrameworkInfo() Then
                Return "<%# SystemUtils.GenerateIncrementDecrementButtons(true, Container.FindControl(""" + controlIDPrefix + _
                    """),""DateTextBox"",""" + numberDiv + ""","""","""") %>"
            Else
                Return "<%# SystemUtils.GenerateIncrementDecrementButtons(false, Container.FindControl(""" + controlIDPrefix + _
                    """),""DateTextBox"",""" + numberDiv + ""","""","""") %>"
            End If
        End Function

        ''' <summary>
        ''' Wraps _renderKeyHandler. RenderControl sets it once from IsEditableBoundColumn before
        ''' any markup is written, and later steps in RenderControl read it to keep the table markup
        ''' balanced.
        ''' </summary>
        Private Property DisplayControlDisplaysFieldContent() As Boolean
            Get
                Return _renderKeyHandler
            End Get
            Set(ByVal value As Boolean)
                _renderKeyHandler = value
            End Set
        End Property

        ''' <summary>
        ''' Date (not time-only), currency or integer columns qualify only with a TextBox style,
        ''' compared case-insensitively here. Every other combination, including an unresolved
        ''' column, gives False.
        ''' </summary>
        Private Function IsEditableBoundColumn() As Boolean
            If DataTypeIsSpecificDate() OrElse _
                DataTypeIsCurrency() OrElse _
                DataTypeIsIntegerNumber() Then
                If StringUtils.InvariantUCase(DisplayStyle).Equals(StringUtils.InvariantUCase("TextBox")) Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Opens the wrapping table and row but no cell; RenderControl writes the first td itself.
        ''' </summary>
        Private Sub RenderBeginTableAndTR(ByRef writer As Global.BaseClasses.Web.AspxTextWriter)
            writer.WriteLine("<table border=""0"" cellpadding=""0"" cellspacing=""0"">")
            writer.WriteLine("<tr>")
        End Sub

        ''' <summary>
        ''' Closes the last open cell as well as the row and table, so it must follow the third cell
        ''' that RenderControl opens.
        ''' </summary>
        Private Sub RenderEndTableAndTR(ByRef writer As Global.BaseClasses.Web.AspxTextWriter)
            writer.WriteLine("</td>")
            writer.WriteLine("</tr>")
            writer.WriteLine("</table>")
        End Sub

        ''' <summary>
        ''' True only when the current edition equals EditionNames.EnterpriseName.
        ''' </summary>
        Private Function IsEnterpriseEdition() As Boolean
            If EditionManager.GetEdition() = EditionManager.EditionNames.EnterpriseName Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Unbound controls, meaning no resolved column and no Field property, go through
        ''' RenderAspNetExpression instead of getting a tag. Bound ones get the control ID, the
        ''' standard attributes with Text listed, and an asp:Label.
        ''' </summary>
        Private Sub RenderFieldValueLabel()
            If IsUnbound() Then
                RenderAspNetExpression()
            Else
                RenderControlID(controlIDPrefix)
                RenderStandardAttributes(CreateOneDimensionalStringArray("Text"), Nothing)
                writer.RenderBeginAndEndTags("asp:Label", True)
            End If
        End Sub

        ''' <summary>
        ''' Same bound/unbound split as the label, emitting asp:Literal for bound fields.
        ''' </summary>
        Private Sub RenderFieldValueLiteral()
            If IsUnbound() Then
                RenderAspNetExpression()
            Else
                RenderControlID(controlIDPrefix)
                RenderStandardAttributes(CreateOneDimensionalStringArray("Text"), Nothing)
                writer.RenderBeginAndEndTags("asp:Literal", True)
            End If
        End Sub

        ''' <summary>
        ''' Same bound/unbound split as the label, emitting asp:Image with Text listed for the
        ''' standard attributes.
        ''' </summary>
        Private Sub RenderFieldValueImage()
            If IsUnbound() Then
                RenderAspNetExpression()
            Else
                RenderControlID(controlIDPrefix)

                RenderStandardAttributes(CreateOneDimensionalStringArray("Text"), Nothing)

                writer.RenderBeginAndEndTags("asp:Image", True)
            End If
        End Sub

        ''' <summary>
        ''' The list styles share RenderListControl and differ only in the control type name passed.
        ''' </summary>
        Private Sub RenderFieldValueDropDownList()
            RenderListControl("DropDownList")
        End Sub

        Private Sub RenderFieldValueRadioButtonList()
            RenderListControl("RadioButtonList")
        End Sub

        Private Sub RenderFieldValueListBox()
            RenderListControl("ListBox")
        End Sub

        ''' <summary>
        ''' Text and Field are both passed to RenderStandardAttributes. The tag prefix switches to
        ''' BaseClasses: under the AspNet1 framework setting and stays asp: otherwise.
        ''' </summary>
        Private Sub RenderFieldValueFileUpload()
            If IsUnbound() Then
                RenderAspNetExpression()
            Else
                RenderControlID(controlIDPrefix)

                attributes.IsAttributePresent("Field")

                ' set the Text attribute
                RenderStandardAttributes(CreateOneDimensionalStringArray("Text", "Field"), Nothing)

                Dim tagPrefix As String = "asp:"
                If AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.AspNet1 Then
                    tagPrefix = "BaseClasses:"
                End If

                ' Render the FileUpload start tag
                writer.RenderBeginAndEndTags(tagPrefix + "FileUpload", True)
            End If
        End Sub

        ''' <summary>
        ''' Adds CommandName=Redirect only when neither a plain nor a prefix-qualified CommandName
        ''' property is set, so a configured command is never overridden here. RedirectURL is listed
        ''' with Text for the standard attributes. The FileDownload style also renders through this
        ''' method.
        ''' </summary>
        Private Sub RenderFvLinkButton()
            If IsUnbound() Then
                RenderAspNetExpression()
            Else
                RenderControlID(controlIDPrefix)
                If Not attributes.IsPropertyExists("CommandName", True) AndAlso Not attributes.IsPropertyExists(controlIDPrefix + ":CommandName", True) Then
                    writer.AddAttribute("CommandName", "Redirect", False)
                End If
                RenderStandardAttributes(CreateOneDimensionalStringArray("Text", "RedirectURL"), Nothing)
                writer.RenderBeginAndEndTags("asp:LinkButton", True)
            End If
        End Sub

        ''' <summary>
        ''' Same default CommandName rule as the link button, emitting asp:Button.
        ''' </summary>
        Private Sub RenderFvPushButton()
            If IsUnbound() Then
                RenderAspNetExpression()
            Else
                RenderControlID(controlIDPrefix)
                If Not attributes.IsPropertyExists("CommandName", True) AndAlso Not attributes.IsPropertyExists(controlIDPrefix + ":CommandName", True) Then
                    writer.AddAttribute("CommandName", "Redirect", False)
                End If
                RenderStandardAttributes(CreateOneDimensionalStringArray("Text"), Nothing)
                writer.RenderBeginAndEndTags("asp:Button", True)
            End If
        End Sub

        ''' <summary>
        ''' Same default CommandName rule as the link button, emitting asp:ImageButton.
        ''' </summary>
        Private Sub RenderFvImageButton()
            If IsUnbound() Then
                RenderAspNetExpression()
            Else
                RenderControlID(controlIDPrefix)
                If Not attributes.IsPropertyExists("CommandName", True) AndAlso Not attributes.IsPropertyExists(controlIDPrefix + ":CommandName", True) Then
                    writer.AddAttribute("CommandName", "Redirect", False)
                End If
                RenderStandardAttributes(CreateOneDimensionalStringArray("Text"), Nothing)
                writer.RenderBeginAndEndTags("asp:ImageButton", True)
            End If
        End Sub

        ''' <summary>
        ''' Passes the checked and unchecked value properties, along with Text, to
        ''' RenderStandardAttributes.
        ''' </summary>
        Private Sub RenderFvCheckBox()
            If IsUnbound() Then
                RenderAspNetExpression()
            Else
                RenderControlID(controlIDPrefix)
                RenderStandardAttributes(CreateOneDimensionalStringArray("Text", "CheckedValue", "TreatOtherValuesasChecked", "UncheckedValue"), Nothing)
                writer.RenderBeginAndEndTags("asp:CheckBox", True)
            End If
        End Sub

        ''' <summary>
        ''' Writes the ValSep:Text property if it is set, otherwise a non-breaking space, directly
        ''' between the control and its validator.
        ''' </summary>
        Private Sub RenderValidatorSeparator()
            Dim separator As String
            If Not attributes.IsPropertyExists("ValSep:Text", True) Then
                separator = "&nbsp;"
            Else
                separator = attributes.GetPropertyString("ValSep:Text", True)
            End If
            writer.Write(separator)
        End Sub

        ''' <summary>
        ''' Runs only for the TextBox style, and is skipped when the validator's own Enabled
        ''' property is FALSE in any letter case. The validator targets the full control ID,
        ''' GetControlIDPrefix plus controlIDPrefix. Without a configured ErrorMessage, a
        ''' Val:ValueTooLong resource expression is built with FieldName substituted, so
        ''' RenderControl must set FieldName first.
        ''' </summary>
        Private Sub RenderTextBoxMaxLengthValidator()
            If DisplayStyle <> "TextBox" Then
                Return
            End If
            Dim validatorID As String = TextBoxMaxLengthValidatorID()
            If attributes.IsPropertyExists(validatorID + ":Enabled", True) AndAlso StringUtils.InvariantUCase(attributes.GetPropertyString(validatorID + ":Enabled", True)) = "FALSE" Then
                Return
            End If
            RenderValidatorSeparator()
            RenderControlID(validatorID)
            writer.AddAttribute("ControlToValidate", GetControlIDPrefix() + controlIDPrefix, False)
            Dim errorMessage As String
            Dim substitutions As Hashtable
            If Not attributes.IsPropertyExists(validatorID + ":ErrorMessage", True) Then
                substitutions = New Hashtable()
                substitutions.Add("FieldName", FieldName)
                errorMessage = Global.GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("Val:ValueTooLong", substitutions)
                writer.AddAttribute("ErrorMessage", errorMessage, True)
                writer.WriteLine()
            End If
            RenderStandardAttributes(validatorID, CreateOneDimensionalStringArray("Text"), Nothing)
            writer.RenderBeginAndEndTags("BaseClasses:TextBoxMaxLengthValidator", False)
        End Sub

        ''' <summary>
        ''' Renders the large-list selector link for a foreign-key DropDownList and points it at the
        ''' field through ControlToUpdate. Text falls back to the LLS:Text resource expression, and
        ''' then to "more" if that expression is empty.
        ''' </summary>
        Private Sub RenderFvLlsHyperlink()
            Dim thisVisible As String
            Dim linkButtonID As String
            Dim dc As Global.BaseClasses.Data.BaseColumn
            linkButtonID = FvLlsHyperLinkUniqueID()
            RenderControlID(linkButtonID)
            writer.AddAttribute("ControlToUpdate", GetControlIDPrefix() + controlIDPrefix, False)

            If Not attributes.IsPropertyExists(linkButtonID + ":Text", True) Then
                Dim largeListSelectorLink As String = Global.GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("LLS:Text", New Hashtable())
                If Len(largeListSelectorLink) < 1 Then
                    largeListSelectorLink = "more"
                End If

                writer.AddAttribute("Text", largeListSelectorLink, True)
            End If

            ' Add a "MinListItems" property
            If attributes.IsPropertyExists("MinListItems", True) Then
                ' A MinListItems value of DEFAULT, in any letter case, is replaced by the
                ' application's LargeListSelectorThreshold option; any other value is passed
                ' through unchanged.
                Dim minListItems As String = attributes.GetPropertyString("MinListItems", False)

                If String.Equals(StringUtils.InvariantUCase(minListItems), "DEFAULT") Then
                    minListItems = CStr(AppInfoSettings.Current.GetOptionValue("LargeListSelectorThreshold", "GeneralAppOptions/LargeListSelectorControls"))
                Else
                    minListItems = attributes.GetPropertyString("MinListItems", False)
                End If

                writer.AddAttribute("MinListItems", minListItems, False)
            End If

            ' Visibility is inherited only when the link has no Visible property of its own. The
            ' field's Visible is checked before the prefix-qualified one. Only a value of false
            ' (any case) adds Visible=False; true or any other value adds nothing.
            If Not attributes.IsPropertyExists(linkButtonID + ":Visible", True) Then
                If attributes.IsPropertyExists("Visible", True) Then
                    thisVisible = attributes.GetPropertyString("Visible", True)
                ElseIf attributes.IsPropertyExists(Me.controlIDPrefix + ":Visible", True) Then
                    thisVisible = attributes.GetPropertyString(Me.controlIDPrefix + ":Visible", True)
                End If
                If Not IsNothing(thisVisible) Then
                    Const csFalse As String = "false"
                    Const csTrue As String = "true"
                    Dim visValue As String = StringUtils.InvariantLCase(thisVisible)
                    Select Case visValue
                        Case csTrue
                            ' This is the default
                        Case csFalse
                            writer.AddAttribute("Visible", "False", False)
                    End Select
                End If
            End If

            dc = GetDataColumn()
            If dc IsNot Nothing Then

                ' For a single-column foreign key, the link targets the parent table and parent
                ' column, plus the first primary-key display column when one exists. Otherwise it
                ' targets the field's own table and column. If no column resolves, no Table or
                ' Field attribute is written.
                If dc.IsNonCompositeForeignKeyElement() Then
                    Dim fk As Global.BaseClasses.Data.ForeignKey
                    fk = dc.TableDefinition.GetForeignKey(dc)
                    writer.AddAttribute("Table", fk.PrimaryKeyTableDefinition.Name, False)
                    writer.AddAttribute("Field", fk.GetParentColumn(dc).UniqueName, False)
                    If fk.GetPrimaryKeyDisplayColumns() IsNot Nothing AndAlso fk.GetPrimaryKeyDisplayColumns().Length > 0 Then
                        writer.AddAttribute("DisplayField", fk.GetPrimaryKeyDisplayColumns()(0).UniqueName, False)
                    End If
                Else
                    writer.AddAttribute("Table", dc.TableDefinition.Name, False)
                    writer.AddAttribute("Field", dc.UniqueName, False)
                End If
            End If

            RenderStandardAttributes(linkButtonID, CreateOneDimensionalStringArray("Text"), Nothing)

            writer.RenderBeginAndEndTags("Selectors:FvLlsHyperLink", False)
        End Sub

        ''' <summary>
        ''' Writes nothing when the framework setting is Unknown or AspNet1, when Enabled is false,
        ''' or when no DateSelectorType property exists. A DateSelectorType of none returns.
        ''' Calendarwithbutton first writes an ImageButton popup, as does default when the
        ''' CalendarControl option is "Calendar with button", and the extender then links to it
        ''' through PopupButtonID. Default with option None returns, and other values get a plain
        ''' extender.
        ''' </summary>
        Private Sub RenderFieldValueDateSelector()
            If AppInfoSettings.Current.GetFrameworkFromString() <> DesignerSettings.WhichFrameworkVersion.Unknown Then
                If AppInfoSettings.Current.GetFrameworkFromString() = DesignerSettings.WhichFrameworkVersion.AspNet1 Then
                    Exit Sub
                End If

                Dim calendarAttrValue As String = CalendarExtenderUniqueID()
                Dim dsHyperLinkID As String = FvDsHyperLinkUniqueID()
                Dim popupButtonAttrValue As String = DSPopupButtonUniqueID()
                Dim bDateSelectorTypeIsCalendarWithButton As Boolean = False
                Dim dateFormatName As String = ""

                Dim column As Global.BaseClasses.Data.BaseColumn = GetDataColumn()

                bDateSelectorTypeIsCalendarWithButton = False
                dateFormatName = "d"

                Dim dateSelectorTypeCalendarEnabled As Boolean = True

                ' Only the literal false, in any letter case, disables the selector; any other
                ' Enabled value leaves it on.
                If attributes.IsPropertyExists("Enabled", True) Then
                    Dim enabled As String = attributes.GetPropertyString("Enabled", True)
                    Select Case StringUtils.InvariantLCase(enabled)
                        Case "false"
                            dateSelectorTypeCalendarEnabled = False
                    End Select
                End If

                ' get the Date Selector style for the datetimebox
                If dateSelectorTypeCalendarEnabled AndAlso attributes.IsPropertyExists("DateSelectorType", True) Then
                    Dim thisDateSelectorStyle As String = attributes.GetPropertyString("DateSelectorType", True)
                    If Not IsNothing(thisDateSelectorStyle) Then
                        Select Case StringUtils.InvariantLCase(thisDateSelectorStyle)
                            Case "none"
                                Return
                            Case "calendarwithbutton"
                                ' render the popup button

                                writer.WriteBeginTag("asp:ImageButton")
                                writer.WriteAttribute("runat", "server")
                                writer.WriteAttribute("ID", popupButtonAttrValue)
                                writer.WriteAttribute("ImageUrl", "~/Images/DateSelector.gif")
                                writer.WriteAttribute("CausesValidation", "false")
                                writer.WriteLine(">"c)
                                writer.WriteEndTag("asp:ImageButton")
                                bDateSelectorTypeIsCalendarWithButton = True
                            Case "default"
                                Dim dateSelectorDefault As String = CStr(AppInfoSettings.Current.GetOptionValue("CalendarControl", "GeneralAppOptions/PageControls"))
                                If dateSelectorDefault = "Calendar with button" Then
                                    ' render the calendar with popup button
                                    writer.WriteBeginTag("asp:ImageButton")
                                    writer.WriteAttribute("runat", "server")
                                    writer.WriteAttribute("ID", popupButtonAttrValue)
                                    writer.WriteAttribute("ImageUrl", "~/Images/DateSelector.gif")
                                    writer.WriteAttribute("CausesValidation", "false")
                                    writer.WriteLine(">"c)
                                    writer.WriteEndTag("asp:ImageButton")
                                    bDateSelectorTypeIsCalendarWithButton = True
                                ElseIf dateSelectorDefault = "None" Then
                                    Return
                                End If
                        End Select
                    End If
                    ' The extender's TargetControlID is GetControlIDPrefix() plus controlIDPrefix,
                    ' the same full ID the validators and selector links point at.
                    writer.WriteBeginTag("Selectors:CalendarExtendarClass")
                    writer.WriteAttribute("runat", "server")
                    writer.WriteAttribute("ID", calendarAttrValue)

                    ' set the "target" attribute equal to the id we just rendered
                    writer.WriteAttribute("TargetControlID", GetControlIDPrefix() + controlIDPrefix)

                    writer.WriteAttribute("CssClass", "MyCalendar")

                    If bDateSelectorTypeIsCalendarWithButton Then
                        writer.WriteAttribute("PopupButtonID", popupButtonAttrValue)
                    End If

                    ' Lower-case mm is rewritten to MM before validation, and anything that is not
                    ' a single standard specifier falls back to d. For example, DataFormat D stays
                    ' D, while dd/mm/yyyy becomes dd/MM/yyyy and then d.
                    dateFormatName = GetDataFormatForDateSelector(column).Replace("mm", "MM")

                    If Not isValidDotNetFormat(dateFormatName) Then
                        dateFormatName = "d"
                    End If
                    writer.WriteAttribute("Format", dateFormatName)

                    writer.WriteLine(">"c)
                    writer.WriteEndTag("Selectors:CalendarExtendarClass")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a date selector link the same way as the large-list link: Text falls back to the
        ''' DS:Text resource expression and then to "select", and visibility is inherited from the
        ''' field. Format comes from the DataFormat property, or from the column's display format
        ''' when the column resolves; otherwise no Format is written.
        ''' </summary>
        Private Sub RenderFvDsHyperlink()
            Dim thisVisible As String
            Dim linkButtonID As String

            linkButtonID = FvDsHyperLinkUniqueID()

            RenderControlID(linkButtonID)
            writer.AddAttribute("ControlToUpdate", GetControlIDPrefix() + controlIDPrefix, False)

            If Not attributes.IsPropertyExists(linkButtonID + ":Text", True) Then
                Dim selectLinkText As String = Global.GalvaVik.Designer.X.ResourceHelper.BuildResourceExpression("DS:Text", New Hashtable())

                If Len(selectLinkText) < 1 Then
                    selectLinkText = "select"
                End If
                writer.AddAttribute("Text", selectLinkText, True)
            End If

            If Not attributes.IsPropertyExists(linkButtonID + ":Visible", True) Then
                If attributes.IsPropertyExists("Visible", True) Then
                    thisVisible = attributes.GetPropertyString("Visible", True)
                ElseIf attributes.IsPropertyExists(Me.controlIDPrefix + ":Visible", True) Then
                    thisVisible = attributes.GetPropertyString(Me.controlIDPrefix + ":Visible", True)
                End If

                If Not IsNothing(thisVisible) Then
                    Const csFalse As String = "false"
                    Const csTrue As String = "true"
                    Dim visValue As String = StringUtils.InvariantLCase(thisVisible)
                    Select Case visValue
                        Case csTrue
                            ' This is the default
                        Case csFalse
                            writer.AddAttribute("Visible", "False", False)
                    End Select
                End If
            End If

            If attributes.IsPropertyExists("DataFormat", True) Then
                writer.AddAttribute("Format", attributes.GetPropertyString("DataFormat", False), False)
            Else
                Dim column As Global.BaseClasses.Data.BaseColumn
                column = GetDataColumn()
                If column IsNot Nothing Then
                    writer.AddAttribute("Format", column.ToDisplayStringFormat, False)
                End If
            End If

            RenderStandardAttributes(linkButtonID, CreateOneDimensionalStringArray("Text"), Nothing)

            writer.RenderBeginAndEndTags("Selectors:FvDsHyperLink", False)
        End Sub

        ' get the ID of the RequiredFieldValidator
        Private Function RequiredFieldValidatorID() As String
            ' Each ID helper appends a fixed suffix to controlIDPrefix; for example, a prefix of
            ' Price gives PriceRequiredFieldValidator.
            Return controlIDPrefix + "RequiredFieldValidator"
        End Function

        Private Function TextBoxMaxLengthValidatorID() As String
            Return controlIDPrefix + "TextBoxMaxLengthValidator"
        End Function

        Private Function FieldValueValidatorID() As String
            Return controlIDPrefix + "FieldValueValidator"
        End Function

        Private Function RecordControlCustomValidatorID() As String
            Return controlIDPrefix + "RecordControlCustomValidator"
        End Function

        Private Function CustomValidatorID() As String
            Return controlIDPrefix + "CustomValidator"
        End Function

        ''' <summary>
        ''' Appends the index as text, so prefix Price with index 2 gives PriceRecord2.
        ''' </summary>
        Private Function RecordIDRecordN(ByVal indexNumber As Integer) As String
            Return controlIDPrefix + "Record" & CStr(indexNumber)
        End Function

        Private Function FvLlsHyperLinkUniqueID() As String
            Return controlIDPrefix + "FvLlsHyperLink"
        End Function

        Private Function FvDsHyperLinkUniqueID() As String
            Return controlIDPrefix + "FvDsHyperLink"
        End Function

        ''' <summary>
        ''' Unlike the other ID helpers, this helper and DSPopupButtonUniqueID also prepend
        ''' GetControlIDPrefix(), matching the full IDs used for TargetControlID and
        ''' ControlToValidate.
        ''' </summary>
        Private Function CalendarExtenderUniqueID() As String
            Return GetControlIDPrefix() + controlIDPrefix + "CalendarExtender"
        End Function

        Private Function DSPopupButtonUniqueID() As String
            Return GetControlIDPrefix() + controlIDPrefix + "PopupButton"
        End Function

        ''' <summary>
        ''' Returns the InternalUse:DataSource property, or Nothing when it is absent.
        ''' </summary>
        Protected Overridable Function GetInternalDataSource() As String
            Dim dataSourceAttr As String
            If attributes.IsPropertyExists("InternalUse:DataSource", True) Then
                dataSourceAttr = attributes.GetPropertyString("InternalUse:DataSource", True)
            End If
            Return dataSourceAttr
        End Function

        ''' <summary>
        ''' A control counts as bound if its column resolves or a Field property exists, even when
        ''' that field cannot be found in the table.
        ''' </summary>
        Private Function IsUnbound() As Boolean
            If GetDataColumn() Is Nothing AndAlso Not attributes.IsPropertyExists("Field", False) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns Nothing when the Table attribute is missing or empty, or when loading throws, so
        ''' callers only ever see a table definition or Nothing.
        ''' </summary>
        Private Function LookupTableDefinition() As Global.BaseClasses.Data.TableDefinition
            Dim tableAttr As String
            Try
                If attributes.IsAttributePresent("Table") Then
                    tableAttr = attributes.GetAttribute("Table")
                End If
                If Len(tableAttr) > 0 Then
                    Dim tableDef As Global.BaseClasses.Data.TableDefinition
                    Dim loader As TableDefinitionLoader = GetTableLoader()
                    tableDef = loader.GetTableDefinition(tableAttr)
                    Return tableDef
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing whenever the table does not resolve or any lookup step throws. Regular
        ''' tables try the internal column name first and then any name; virtual tables use the
        ''' any-name lookup only. The lookup is repeated on every call, and each DataTypeIs* helper
        ''' makes its own call.
        ''' </summary>
        Private Function GetDataColumn() As Global.BaseClasses.Data.BaseColumn
            Dim fieldNameValue As String
            Try
                Dim tableDef As Global.BaseClasses.Data.TableDefinition = LookupTableDefinition()
                If Not IsNothing(tableDef) Then
                    If attributes.IsAttributePresent("Field") Then
                        fieldNameValue = attributes.GetAttribute("Field")
                    End If
                    Dim column As Global.BaseClasses.Data.BaseColumn = Nothing
                    If tableDef.TableType <> Global.BaseClasses.Data.TableDefinition.TableTypes.Virtual Then
                        column = tableDef.ColumnList.GetByInternalName(fieldNameValue)
                        If IsNothing(column) Then
                            column = tableDef.ColumnList.GetByAnyName(fieldNameValue)
                        End If
                    Else
                        column = tableDef.ColumnList.GetByAnyName(fieldNameValue)
                    End If
                    Return column
                End If
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        Private Function IsForeignKeyColumn() As Boolean
            Dim column As Global.BaseClasses.Data.BaseColumn = GetDataColumn()
            Return Not IsNothing(column) AndAlso column.IsNonCompositeForeignKeyElement()
        End Function

        ''' <summary>
        ''' True for DateTime-valued columns unless the database type is time-only, so a time column
        ''' gets neither a date selector nor date buttons.
        ''' </summary>
        Private Function DataTypeIsSpecificDate() As Boolean
            Dim column As Global.BaseClasses.Data.BaseColumn = GetDataColumn()
            If Not IsNothing(column) AndAlso column.IsColumnValueTypeDateTime() Then
                If Global.BaseClasses.Data.DataTypes.IsDbTypeTime(column.DbDataType) Then
                    Return False
                End If
                Return True
            End If
            Return False
        End Function

        Private Function DataTypeIsCurrency() As Boolean
            Dim column As Global.BaseClasses.Data.BaseColumn = GetDataColumn()
            Return Not IsNothing(column) AndAlso column.ColumnType = Global.BaseClasses.Data.BaseColumn.ColumnTypes.Currency
        End Function

        ''' <summary>
        ''' Tests for ColumnType Date. RenderControl checks this before DataTypeIsSpecificDate, so a
        ''' column that passes both takes the month branch there.
        ''' </summary>
        Private Function DataTypeIsSpecificMonth() As Boolean
            Dim column As Global.BaseClasses.Data.BaseColumn = GetDataColumn()
            Return Not IsNothing(column) AndAlso column.ColumnType = Global.BaseClasses.Data.BaseColumn.ColumnTypes.Date
        End Function

        Private Function DataTypeIsIntegerNumber() As Boolean
            Dim column As Global.BaseClasses.Data.BaseColumn = GetDataColumn()
            Return Not IsNothing(column) AndAlso column.ColumnType = Global.BaseClasses.Data.BaseColumn.ColumnTypes.Number
        End Function

        ''' <summary>
        ''' Defaults to True when the attribute is absent. An AutoGenerateItems value that
        ''' Boolean.Parse rejects throws a FormatException.
        ''' </summary>
        Private Function IsAutoGenerateItems() As Boolean
            Dim autoGenerate As Boolean = True
            If attributes.IsAttributePresent("AutoGenerateItems") Then
                autoGenerate = Boolean.Parse(attributes.GetAttribute("AutoGenerateItems"))
            End If
            Return autoGenerate
        End Function

        ''' <summary>
        ''' Defaults to True, and a GenerateValidator value that cannot be parsed is ignored, which
        ''' keeps True.
        ''' </summary>
        Friend Overridable Function ShouldGenerateValidator() As Boolean
            Dim generateValidator As Boolean = True
            If attributes.IsPropertyExists("GenerateValidator", True) Then
                Try
                    generateValidator = Boolean.Parse(attributes.GetPropertyString("GenerateValidator", True))
                Catch ex As Exception
                End Try
            End If
            Return generateValidator
        End Function

        ''' <summary>
        ''' True only when the application's DisplayLargeListSelector option is on, the style is
        ''' DropDownList, the column is a single-column foreign key, and AutoGenerateItems is not
        ''' false.
        ''' </summary>
        Friend Overridable Function ShouldRenderLargeListSelector() As Boolean
            If Not CBool(AppInfoSettings.Current.GetOptionValue("DisplayLargeListSelector", "GeneralAppOptions/LargeListSelectorControls")) Then
                Return False
            End If
            Select Case DisplayStyle
                Case "DropDownList"
                    If IsForeignKeyColumn() AndAlso IsAutoGenerateItems() Then
                        Return True
                    End If
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Reads FieldDisplayStyle from the attribute rather than the DisplayStyle field, because
        ''' RenderControl calls this before assigning that field. Only a TextBox on a non-time date
        ''' column returns True, and the application option None turns the calendar off for every
        ''' field.
        ''' </summary>
        Friend Overridable Function ShouldRenderCalendar() As Boolean
            Dim calendarOption As String = CStr(AppInfoSettings.Current.GetOptionValue("CalendarControl", "GeneralAppOptions/PageControls"))
            If calendarOption = "None" Then
                Return False
            End If
            Dim fieldDisplayStyle As String = ""
            If attributes.IsAttributePresent("FieldDisplayStyle") Then
                fieldDisplayStyle = attributes.GetAttribute("FieldDisplayStyle")
            End If
            Select Case fieldDisplayStyle
                Case "TextBox"
                    If DataTypeIsSpecificDate() Then
                        Return True
                    End If
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Returns Nothing without using the writer, so unbound fields produce no tag from the
        ''' Render* helpers that call it.
        ''' </summary>
        Private Function RenderAspNetExpression() As Object
            Return Nothing
        End Function
    End Class

End Namespace
