' Builds the HTML strings for the Designer's form pages: text, file and password inputs, text
' areas, select lists, check boxes, radio buttons, submit, push, image and anchor buttons, and
' small inline scripts. Each renderer is Shared, returns a string, and branches on a controlState
' value to emit nothing, plain encoded text, a disabled control or a live one. Shared fields carry
' page-wide state from call to call. RenderAccessKeyLabel picks a letter that the next rendered
' control takes as its accesskey, the first enabled button other than Cancel and Help gets the
' default-button template, and the first enabled focusable control claims the initial-focus
' script. Because these fields keep their values between calls, ResetState restores most of them;
' without it a later page would find the default button and the access keys already taken.
Imports System.Web


Namespace Designer
''' <summary>
''' Has no instance data: all members are constants or Shared, so one copy of the page state serves
''' every caller in the process.
''' </summary>
Friend Class HtmlControls

#Region "   Captions"

    Friend Const ButtonWidthUnit As String = "55"

    ''' <summary>
    ''' Captions double as lookup keys. GetImageKey maps them to image names by exact string
    ''' comparison, and RenderButton tests against CancelCaption and HelpCaption, so changing a
    ''' caption's text also changes which image or behaviour it gets.
    ''' </summary>
    Friend Const AddCaption As String = "Add"

    Friend Const BackCaption As String = "< Back"

    Friend Const BindCaption As String = "Bind"

    ''' <summary>
    ''' RenderButton never makes a button with this caption the default, and always appends an
    ''' onclick that calls top.ExitDialogWindow and returns false so the form is not submitted.
    ''' </summary>
    Friend Const CancelCaption As String = "Cancel"

    Friend Const ConfigureCaption As String = "Configure"

    Friend Const ConfigureMenuCaption As String = "ConfigureMenu"

    Friend Const ConnectCaption As String = "Connect"

    Friend Const CopyCaption As String = "Copy"

    Friend Const DatabaseCaption As String = "Database"

    Friend Const DatabaseMenuCaption As String = "DatabaseMenu"

    Friend Const DatabasesCaption As String = "Databases"

    Friend Const DeleteCaption As String = "Delete"

    Friend Const DisconnectCaption As String = "Disconnect"

    Friend Const EditCaption As String = "Edit"

    Friend Const ExportCaption As String = "Export"

    Friend Const FinishCaption As String = "Finish"

    Friend Const GenerateCaption As String = "Generate"

    Friend Const GenerateMenuCaption As String = "GenerateMenu"

    Friend Const HelpToolbarCaption As String = "HelpToolbar"

    Friend Const HelpCaption As String = "Help"

    Friend Const HelpMenuCaption As String = "HelpMenu"

    Friend Const ImportCaption As String = "Import"

    Friend Const ImportMenuCaption As String = "ImportMenu"

    Friend Const LinkTablesCaption As String = "Link Tables"

    Friend Const MenuBuilderCaption As String = "Menu Builder"

    Friend Const NextCaption As String = "Next >"

    Friend Const NewCaption As String = "New"

    Friend Const FileMenuCaption As String = "FileMenu"

    Friend Const OkCaption As String = "OK"

    Friend Const OpenCaption As String = "Open"

    Friend Const PageBuilderCaption As String = "Page Builder"

    Friend Const PropertiesCaption As String = "Properties"

    Friend Const QueryCaption As String = "Query"

    Friend Const RefreshCaption As String = "Refresh"

    Friend Const ResetCaption As String = "Reset"

    Friend Const RelinkTablesCaption As String = "Relink Tables"

    Friend Const RemoveCaption As String = "Remove"

    Friend Const RunCaption As String = "Run"

    Friend Const RunPropertiesCaption As String = "RunProperties"

    Friend Const SaveCaption As String = "Save"

    Friend Const SchemaCaption As String = "Schema"

    Friend Const SearchChangesCaption As String = "Search for Changes"

    Friend Const TablesCaption As String = "Tables"

    Friend Const ToolsMenuCaption As String = "ToolsMenu"

    Friend Const UndoCaption As String = "Undo"

    Friend Const UnlinkTablesCaption As String = "Unlink Tables"

    ''' <summary>
    ''' The menu titles map to the numbered menu_dropdown images in GetImageKey rather than to
    ''' button images.
    ''' </summary>
    Friend Const FileMenuTitle As String = "File Menu"

    Friend Const DatabaseMenuTitle As String = "Database Menu"

    Friend Const GenerateMenuTitle As String = "Generate Menu"

    Friend Const HelpMenuTitle As String = "Help Menu"

    Friend Const RunMenuTitle As String = "Run Menu"

    Friend Const ToolsMenuTitle As String = "Tools Menu"

#End Region

#Region "   Enumerations"

    ''' <summary>
    ''' Most renderers treat HIDDEN as no output, DISPLAY_ONLY as encoded text, DISABLED as a
    ''' control with a disabled attribute, and ENABLED as a live control that may also claim the
    ''' focus script. Check boxes and radio buttons are the exception: DISPLAY_ONLY renders them as
    ''' disabled inputs instead of text.
    ''' </summary>
    Friend Enum controlState
        [HIDDEN] = 0
        DISPLAY_ONLY = 1
        [DISABLED] = 2
        ENABLED = 3
    End Enum

#End Region

#Region "   Constants"

    ''' <summary>
    ''' This is the default NAME for submit buttons. RenderButton counts every button rendered under
    ''' it in ButtonCounter, and the focus scripts use it to index into the form's collection of
    ''' such buttons.
    ''' </summary>
    Friend Const ButtonActionField As String = "buttonAction"

    ''' <summary>
    ''' ControlChars.Quote supplies the double quotes around each attribute value.
    ''' </summary>
    Friend Const TableOpenTag As String = "<TABLE BORDER=" & ControlChars.Quote & "0" & ControlChars.Quote & " CELLPADDING=" & ControlChars.Quote & "0" & ControlChars.Quote & " CELLSPACING=" & ControlChars.Quote & "0" & ControlChars.Quote & " WIDTH=" & ControlChars.Quote & "100%" & ControlChars.Quote & ">"

    Friend Const TableCloseTag As String = "</TABLE>"

    ''' <summary>
    ''' Slots: {0} VALUE caption, {1} NAME, {2} extra attributes, {3} CSS class, {4} the part of the
    ''' rollover image file name between "button_" and "_over"/"_off". TYPE="BUTTON" means the
    ''' browser does not submit the form on click.
    ''' </summary>
    Friend Const ButtonTemplate As String = "<INPUT class=""{3}"" onmouseover=""this.style.backgroundImage='url(/Designer/Images/button_{4}_over.gif)'"" onmouseout=""this.style.backgroundImage='url(/Designer/Images/button_{4}_off.gif)'"" TYPE=""BUTTON"" VALUE=""{0}"" NAME=""{1}"" {2}>"

    ''' <summary>
    ''' This matches ButtonTemplate except for TYPE="SUBMIT", so clicking posts the form with
    ''' NAME={1} and VALUE={0}.
    ''' </summary>
    Friend Const SubmitButtonTemplate As String = "<INPUT class=""{3}"" onmouseover=""this.style.backgroundImage='url(/Designer/Images/button_{4}_over.gif)'"" onmouseout=""this.style.backgroundImage='url(/Designer/Images/button_{4}_off.gif)'"" TYPE=""SUBMIT"" VALUE=""{0}"" NAME=""{1}"" {2}>"

    ''' <summary>
    ''' This differs from SubmitButtonTemplate only in onmouseout, which restores the _default image
    ''' instead of _off, so the default button keeps its distinct look after hover.
    ''' </summary>
    Friend Const DefaultSubmitTemplate As String = "<INPUT class=""{3}"" onmouseover=""this.style.backgroundImage='url(/Designer/Images/button_{4}_over.gif)'"" onmouseout=""this.style.backgroundImage='url(/Designer/Images/button_{4}_default.gif)'"" TYPE=""SUBMIT"" VALUE=""{0}"" NAME=""{1}"" {2}>"

    ''' <summary>
    ''' All slots shift by one because {0} is the SRC image: {1} VALUE, {2} NAME, {3} extra
    ''' attributes, {4} class, {5} rollover file-name part.
    ''' </summary>
    Friend Const ImageButtonTemplate As String = "<INPUT class=""{4}"" onmouseover=""this.style.backgroundImage='url(/Designer/Images/button_{5}_over.gif)'"" onmouseout=""this.style.backgroundImage='url(/Designer/Images/button_{5}_off.gif)'"" TYPE=""IMAGE"" SRC=""{0}"" VALUE=""{1}"" NAME=""{2}"" {3}>"

    ''' <summary>
    ''' {0} becomes the anchor ID and {4} the IMG NAME. RenderAnchorImage passes the caption and the
    ''' image key unencoded.
    ''' </summary>
    Friend Const AnchorImageTemplate As String = "<A ID=""{0}"" HREF=""{1}"" TARGET=""{2}"" {3}><IMG NAME=""{4}"" SRC=""{5}"" BORDER=""0""></A>"

    Friend Const HiddenInputTemplate As String = "<INPUT TYPE=""HIDDEN"" NAME=""{0}"" VALUE=""{1}"">"

    Friend Const TextInputTemplate As String = "<INPUT TYPE=""TEXT"" NAME=""{0}"" VALUE=""{1}"" SIZE=""{2}"" {3}>"

    Friend Const TextInputMaxTemplate As String = "<INPUT TYPE=""TEXT"" NAME=""{0}"" VALUE=""{1}"" SIZE=""{2}"" MAXLENGTH=""{3}"" {4}>"

    Friend Const FileInputTemplate As String = "<INPUT TYPE=""file"" NAME=""{0}"" VALUE=""{1}"" SIZE=""{2}"" MAXLENGTH=""{3}"" {4}>"

    Friend Const PasswordInputTemplate As String = "<INPUT TYPE=""PASSWORD"" NAME=""{0}"" VALUE=""{1}"" SIZE=""{2}"" MAXLENGTH=""{3}"" {4}>"

    Friend Const TextAreaTemplate As String = "<TEXTAREA NAME=""{0}"" COLS=""{1}"" ROWS=""{2}"" {4}>{3}</TEXTAREA>"

    Friend Const SelectOpenTemplate As String = "<SELECT NAME=""{0}"" SIZE=""{1}"" {2} {3}>"

    Friend Const SelectCloseTemplate As String = "</SELECT>"

    ''' <summary>
    ''' {2} carries the selected marker. SelectOption.RenderOption fills this template from the
    ''' option's own Value and Display.
    ''' </summary>
    Friend Const OptionTemplate As String = "<OPTION VALUE=""{0}"" {2}>{1}</OPTION>"

    Friend Const RadioTemplate As String = "<INPUT TYPE=""RADIO"" NAME=""{0}"" VALUE=""{1}"" {2} {3}>"

    Friend Const CheckboxTemplate As String = "<INPUT TYPE=""CHECKBOX"" NAME=""{0}"" VALUE=""{1}"" {2} {3}>"

    ''' <summary>
    ''' A literal brace would be read as a format item by String.Format, so the JavaScript braces
    ''' come in as arguments {3} and {4}. The visible checkbox has no NAME. Its onclick copies
    ''' 'True' or 'False' into the hidden input named {0}, so the form posts a value even when the
    ''' box is unchecked.
    ''' </summary>
    Friend Const CheckboxScriptTemplate As String = "<INPUT TYPE=""CHECKBOX"" ONCLICK=""if (this.checked) {3} this.form.{0}.value = 'True'; {4} else {3} this.form.{0}.value = 'False'; {4}"" {1}{5}><INPUT TYPE=""HIDDEN"" NAME=""{0}"" VALUE=""{2}"">"

    Friend Const TrueText As String = "True"

    Friend Const FalseText As String = "False"

    Friend Const DotText As String = "."

    ''' <summary>
    ''' Used by checkboxes, radio buttons and buttons. Text inputs, text areas, select lists and
    ''' anchors use DisabledStyleAttribute, which also greys the background.
    ''' </summary>
    Friend Const DisabledAttribute As String = " disabled"

    Friend Const DisabledStyleAttribute As String = " disabled style=""background='#dddddd';"""

    ''' <summary>
    ''' If FocusTarget holds this marker, RenderFocusScript returns an empty string for every
    ''' control, so no control on the page gets the initial-focus script.
    ''' </summary>
    Friend Const UnknownMarker As String = "<<UNKNOWN>>"

    Friend Const ShowAccessKeys As Boolean = True

    ''' <summary>
    ''' Only characters in this set can become access keys. Letters are matched after upper-casing,
    ''' so the lower-case letters of a caption qualify too.
    ''' </summary>
    Friend Const AccessKeyCharacters As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ1234567890.,"

    ''' <summary>
    ''' These letters start out as already used, so RenderAccessKeyLabel never assigns them.
    ''' ResetState copies this string back into UsedAccessKeys.
    ''' </summary>
    Friend Const DefaultAccessKeyExclusions As String = "ADEFHTV"

#End Region


#Region "   Accessible Labels"

    ''' <summary>
    ''' Set by RenderAccessKeyLabel. The next control renderer that checks it appends it as an
    ''' accesskey attribute and clears it, so each chosen key lands on exactly one control.
    ''' </summary>
    Friend Shared CurrentAccessKey As String = ""
    ''' <summary>
    ''' Grows by one upper-case character per assigned key, and it is searched to keep keys unique
    ''' on a page. Its starting value equals DefaultAccessKeyExclusions.
    ''' </summary>
    Friend Shared UsedAccessKeys As String = "ADEFHTV"

    Friend Shared PendingFocusTarget As String = "" ' the name of the control that gets the initial focus
    Friend Shared FocusIndex As Integer = -1 ' the index of this control on the stack (-1 if not on the stack)
    Friend Shared SelectOnFocus As Boolean = False ' true if this control should be selected

    ''' <summary>
    ''' RenderButton treats a zero value as "no default button yet" and raises it when it renders
    ''' one, so at most one button per page gets the default template until ResetState.
    ''' </summary>
    Friend Shared DefaultButtonCount As Integer = 0 ' # of default buttons rendered
    ''' <summary>
    ''' Starts at -1 and RenderButton adds one for every call under ButtonActionField, hidden ones
    ''' included. After n such buttons it holds n-1, the zero-based index of the last one.
    ''' </summary>
    Friend Shared ButtonCounter As Integer = -1 ' # of times buttonAction buttons have been rendered

    Friend Shared Encoder As New HttpUtility


    ''' <summary>
    ''' The text is encoded first and the spaces replaced afterwards, because encoding after the
    ''' replacement would turn the ampersand of &amp;nbsp; into &amp;amp;. For example, "a&amp;b c"
    ''' becomes "a&amp;amp;b&amp;nbsp;c", and the non-breaking spaces keep multi-word captions from
    ''' wrapping.
    ''' </summary>
    Friend Shared Function EncodeWithNbsp(ByVal s As String) As String
        Dim t1 As String = System.Web.HttpUtility.HtmlEncode(s)
        Return t1.Replace(" ", "&nbsp;")
    End Function

    ''' <summary>
    ''' This reverses EncodeWithNbsp in the opposite order: &amp;nbsp; goes back to spaces before
    ''' HtmlDecode, so "a&amp;amp;b&amp;nbsp;c" round-trips to "a&amp;b c".
    ''' </summary>
    Friend Shared Function DecodeNbsp(ByVal s As String) As String
        Dim t1 As String = s.Replace("&nbsp;", " ")
        Return System.Web.HttpUtility.HtmlDecode(t1)
    End Function

    Friend Shared Function HtmlEncodeText(ByVal s As String) As String
        Return System.Web.HttpUtility.HtmlEncode(s)
    End Function

    Friend Shared Function HtmlDecodeText(ByVal s As String) As String
        Return System.Web.HttpUtility.HtmlDecode(s)
    End Function

    ''' <summary>
    ''' Setting this to "" lets the next enabled focusable control claim focus. Setting it to a
    ''' control's name reserves focus for that control, and UnknownMarker suppresses focus scripts
    ''' entirely.
    ''' </summary>
    Friend Shared Property FocusTarget() As String
        Get
            Return PendingFocusTarget
        End Get
        Set(ByVal Value As String)
            PendingFocusTarget = Value
        End Set
    End Property


    ''' <summary>
    ''' FocusTarget and CurrentAccessKey are not touched here, so a name left in FocusTarget keeps
    ''' reserving focus on the next page unless the caller clears it.
    ''' </summary>
    Friend Shared Sub ResetState()
        ' Resets the page-wide variables
        UsedAccessKeys = DefaultAccessKeyExclusions
        FocusIndex = -1
        SelectOnFocus = False
        ButtonCounter = -1
        DefaultButtonCount = 0
    End Sub

    ''' <summary>
    ''' Returns displayStr HTML-encoded, with the chosen access-key character wrapped in &lt;u&gt;,
    ''' and records that character in CurrentAccessKey for the next control. Example: "Delete" with
    ''' the default exclusions skips D and E and picks L, giving "De&lt;u&gt;l&lt;/u&gt;ete" and
    ''' CurrentAccessKey "L".
    ''' </summary>
    Friend Shared Function RenderAccessKeyLabel(ByVal displayStr As String, Optional ByVal accessKeyStr As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String
        ' If accessKeyStr is passed in, only that letter can become the access key;
        ' in any case the letter must not be in the UsedAccessKeys string yet

        RenderAccessKeyLabel = "" : Dim i As Integer : Dim ch As Integer = -1
        ' HIDDEN returns before CurrentAccessKey is cleared, so a key chosen by an earlier label
        ' is still pending afterwards.
        If state = controlState.HIDDEN Then Return ""
        CurrentAccessKey = ""

        ' AccessKeyCharacters has the characters A - Z, followed by 0 - 9, followed by period and comma.

        If state = controlState.ENABLED Then
            ' The scan runs left to right, so the earliest eligible character wins. When
            ' accessKeyStr is given, only an occurrence of that one character can match, and if it
            ' is already used no key is assigned at all.
            For i = 0 To displayStr.Length - 1
                Dim ch1 As String = displayStr.Substring(i, 1)

                ' A character is eligible only if no earlier label on the page has taken it and it
                ' is a letter, a digit, a period or a comma. Spaces and other punctuation are
                ' skipped.
                If (UsedAccessKeys.IndexOf(ch1.ToUpper(System.Globalization.CultureInfo.InvariantCulture)) < 0) And _
                    (AccessKeyCharacters.IndexOf(ch1.ToUpper(System.Globalization.CultureInfo.InvariantCulture)) >= 0) Then
                    ' see if no accessKey is specified or the specified one matches current char
                    If (accessKeyStr = "" Or accessKeyStr.ToUpper(System.Globalization.CultureInfo.InvariantCulture) = ch1.ToUpper(System.Globalization.CultureInfo.InvariantCulture)) Then
                        ch = i
                        CurrentAccessKey = ch1.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                        ' Recording the key here is what stops later labels from picking it. For
                        ' "Save" followed by "Search", the first label gets S and the second falls
                        ' through to R.
                        UsedAccessKeys = UsedAccessKeys & CurrentAccessKey
                        Exit For
                    End If
                End If
            Next
        End If

        ' This path is taken for DISPLAY_ONLY and DISABLED labels, and for enabled labels where
        ' every character is ineligible. The whole caption is then encoded with no underline and
        ' no key.
        If ch = -1 Then
            RenderAccessKeyLabel = RenderAccessKeyLabel & EncodeWithNbsp(displayStr)
        Else
            ' Make it look like the letter has been underlined
            RenderAccessKeyLabel = RenderAccessKeyLabel & EncodeWithNbsp(displayStr.Substring(0, ch)) & "<u>" & HtmlEncodeText(displayStr.Substring(ch, 1)) & "</u>" & EncodeWithNbsp(displayStr.Substring(ch + 1))
        End If
    End Function


#End Region


#Region "   Exposed Methods"

    ''' <summary>
    ''' The box is rendered checked when checkValue equals value. A Nothing value becomes "", so it
    ''' matches only an empty checkValue.
    ''' </summary>
    Friend Shared Function RenderCheckbox(ByVal value As String, ByVal name As String, ByVal checkValue As String, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        RenderCheckbox = ""

        ' Turn Nothing into an empty string
        If value Is Nothing Then value = ""

        ' This takes the key left by the preceding RenderAccessKeyLabel call and clears it, so a
        ' label placed before this control gives the key to this control.
        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If

        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY, controlState.DISABLED, controlState.ENABLED
                ' DISPLAY_ONLY still emits an input, only disabled, so the checked state stays
                ' visible.
                If state = controlState.DISPLAY_ONLY Or state = controlState.DISABLED Then extraHTML = extraHTML & DisabledAttribute
                RenderCheckbox = RenderCheckbox & String.Format(CheckboxTemplate, HtmlEncodeText(name), HtmlEncodeText(checkValue), IIf(checkValue = value, "CHECKED", ""), extraHTML)

        End Select
        ' Names containing "*" never get a focus script. Any other enabled checkbox can claim the
        ' initial focus if no other control has it yet.
        If state = controlState.ENABLED AndAlso name.IndexOf("*") < 0 Then RenderCheckbox = RenderCheckbox & RenderFocusScript(name, -1, False)
    End Function


    ''' <summary>
    ''' Works like RenderCheckbox, with Nothing for radioValue also becoming "". Radio buttons never
    ''' emit a focus script, so they never claim the initial focus.
    ''' </summary>
    Friend Shared Function RenderRadio(ByVal value As String, ByVal name As String, ByVal radioValue As String, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        RenderRadio = ""

        ' Turn Nothing into an empty string
        If value Is Nothing Then value = ""
        If radioValue Is Nothing Then radioValue = ""

        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If

        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY, controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISPLAY_ONLY Or state = controlState.DISABLED Then extraHTML = extraHTML & DisabledAttribute
                RenderRadio = RenderRadio & String.Format(RadioTemplate, HtmlEncodeText(name), HtmlEncodeText(radioValue), IIf(radioValue = value, "CHECKED", ""), extraHTML)

        End Select
    End Function

#End Region


#Region "   List Box"

    ''' <summary>
    ''' The placeholder anchor, named after the control plus "PlaceHolder", is emitted for every
    ''' state including HIDDEN. BuildScrollLink produces events that scroll back to it after a
    ''' resubmit.
    ''' </summary>
    Friend Shared Function RenderSelectList(ByVal value As String, ByVal name As String, ByVal numRows As Integer, ByVal multipleSelect As Boolean, ByVal choices() As SelectOption, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String
        RenderSelectList = ""
        If value Is Nothing Then value = ""
        Dim selectedItem As SelectOption
        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If

        ' Put a marker just in case this control needs to be repositioned when redrawn
        RenderSelectList = RenderSelectList & "<a id=""" & name & "PlaceHolder"" style=""position:relative"" />"

        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY
                ' Only the Display text of the first option whose Value equals value is shown. If
                ' no option matches, only the placeholder anchor is output.
                If Not choices Is Nothing Then
                    For Each selectedItem In choices
                        If Not selectedItem Is Nothing Then
                            If selectedItem.Value = value Then
                                RenderSelectList = RenderSelectList & EncodeWithNbsp(selectedItem.Display)
                                Exit For
                            End If
                        End If
                    Next
                End If

            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then extraHTML = extraHTML & DisabledStyleAttribute
                ' numRows fills SIZE, and MULTIPLE is added when multipleSelect is True.
                RenderSelectList = RenderSelectList & String.Format(SelectOpenTemplate, HtmlEncodeText(name), numRows, IIf(multipleSelect, "MULTIPLE", ""), extraHTML)
                If Not choices Is Nothing Then
                    Dim b As Boolean = False
                    For Each selectedItem In choices
                        If Not selectedItem Is Nothing Then
                            ' once a row is selected, pass a string nobody will type so no further row is selected
                            RenderSelectList = RenderSelectList & selectedItem.RenderOption(CStr(IIf(b, "fsakfsadghhsadfkdjfkoeriewioreiasaghsj87das", value)), multipleSelect)
                            ' The flag is set after the matching option has been rendered, so only
                            ' the first option with the matching value receives the real value;
                            ' any later duplicates receive the existing sentinel instead.
                            If selectedItem.Value = value Then b = True
                        End If
                    Next
                End If
                RenderSelectList = RenderSelectList & SelectCloseTemplate

        End Select
        ' Unlike text inputs, select lists ask for focus without select().
        If state = controlState.ENABLED Then RenderSelectList = RenderSelectList & RenderFocusScript(name, -1, False)

    End Function

#End Region

#Region "   ListBox with Value array"

    ''' <summary>
    ''' Each option whose Value appears in value() gets its own Value as the selection marker, so
    ''' any number can be selected. A Nothing array selects nothing. MULTIPLE is always emitted.
    ''' </summary>
    Friend Shared Function RenderMultiSelectList(ByVal value() As String, ByVal name As String, ByVal numRows As Integer, ByVal choices() As SelectOption, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String


        Dim selectedItem As SelectOption
        Dim s As String

        RenderMultiSelectList = ""

        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If

        ' Put a marker just in case this control needs to be repositioned when redrawn
        RenderMultiSelectList = RenderMultiSelectList & "<a id=""" & name & "PlaceHolder"" style=""position:relative"" />"

        Select Case state
            Case controlState.HIDDEN
                ' no HTML
            Case controlState.DISPLAY_ONLY
                If Not choices Is Nothing Then
                    For Each selectedItem In choices
                        If Not selectedItem Is Nothing Then
                            ' In display-only mode just the first option found in value() is
                            ' shown, even when several are selected.
                            If Not value Is Nothing AndAlso Array.IndexOf(value, selectedItem.Value) >= 0 Then
                                RenderMultiSelectList = RenderMultiSelectList & EncodeWithNbsp(selectedItem.Display)
                                Exit For
                            End If
                        End If
                    Next
                End If

            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then extraHTML = extraHTML & DisabledStyleAttribute
                RenderMultiSelectList = RenderMultiSelectList & String.Format(SelectOpenTemplate, HtmlEncodeText(name), numRows, "MULTIPLE", extraHTML)
                If Not choices Is Nothing Then
                    For Each selectedItem In choices
                        If Not selectedItem Is Nothing Then
                            s = ""
                            ' Array.IndexOf compares with String equality. For value = {"b","c"}
                            ' and options a, b, c, RenderOption receives "", "b" and "c" in turn.
                            If Not value Is Nothing AndAlso Array.IndexOf(value, selectedItem.Value) >= 0 Then
                                s = selectedItem.Value
                            End If
                            RenderMultiSelectList = RenderMultiSelectList & selectedItem.RenderOption(s, True)
                        End If
                    Next
                End If
                RenderMultiSelectList = RenderMultiSelectList & SelectCloseTemplate

        End Select
        If state = controlState.ENABLED Then RenderMultiSelectList = RenderMultiSelectList & RenderFocusScript(name, -1, False)

    End Function

#End Region


    ''' <summary>
    ''' A maxlen of 0 means "same as size", so RenderTextInput(v, "x", 30) produces SIZE="30"
    ''' MAXLENGTH="30". All three input wrappers defer state handling, access keys and focus to
    ''' RenderFormattedInput.
    ''' </summary>
    Friend Shared Function RenderTextInput(ByVal value As String, ByVal name As String, ByVal size As Integer, Optional ByVal maxlen As Integer = 0, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String
        If maxlen = 0 Then
            maxlen = size
        End If
        Return RenderFormattedInput(TextInputMaxTemplate, value, name, size, maxlen, extraHTML, state)
    End Function

    ''' <summary>
    ''' Uses the same maxlen default and the same state handling as RenderTextInput, with the file
    ''' input template.
    ''' </summary>
    Friend Shared Function RenderFileInput(ByVal value As String, ByVal name As String, ByVal size As Integer, Optional ByVal maxlen As Integer = 0, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String
        If maxlen = 0 Then
            maxlen = size
        End If
        Return RenderFormattedInput(FileInputTemplate, value, name, size, maxlen, extraHTML, state)

    End Function

    ''' <summary>
    ''' The value is written HTML-encoded into the VALUE attribute like any other input, and in
    ''' DISPLAY_ONLY state it is shown as plain text.
    ''' </summary>
    Friend Shared Function RenderPasswordInput(ByVal value As String, ByVal name As String, ByVal size As Integer, Optional ByVal maxlen As Integer = 0, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        If maxlen = 0 Then
            maxlen = size
        End If
        Return RenderFormattedInput(PasswordInputTemplate, value, name, size, maxlen, extraHTML, state)
    End Function

    ''' <summary>
    ''' The value goes between the tags as slot {3}, HTML-encoded, while extraHTML is slot {4}
    ''' inside the opening tag.
    ''' </summary>
    Friend Shared Function RenderTextArea(ByVal value As String, ByVal name As String, ByVal cols As Integer, ByVal rows As Integer, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        RenderTextArea = ""
        ' Turn Nothing into an empty string
        If value Is Nothing Then value = ""
        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If

        Select Case state
            Case controlState.HIDDEN
                ' no HTML
            Case controlState.DISPLAY_ONLY
                RenderTextArea = RenderTextArea & EncodeWithNbsp(value)
            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then extraHTML = extraHTML & DisabledStyleAttribute
                RenderTextArea = RenderTextArea & String.Format(TextAreaTemplate, HtmlEncodeText(name), cols, rows, HtmlEncodeText(value), extraHTML)

        End Select
        ' An enabled text area that claims focus also has its content selected, because doSelect
        ' is True.
        If state = controlState.ENABLED Then RenderTextArea = RenderTextArea & RenderFocusScript(name, -1, True)
    End Function

#Region "   Buttons"

    ''' <summary>
    ''' state is not consulted, so the hidden input is always emitted. It also neither consumes the
    ''' access key nor claims focus.
    ''' </summary>
    Friend Shared Function RenderHiddenInput(ByVal value As String, ByVal name As String, Optional ByVal state As controlState = controlState.ENABLED) As String
        Dim s As String = ""
        If value Is Nothing Then value = ""
        s = s & String.Format(HiddenInputTemplate, HtmlEncodeText(name), HtmlEncodeText(value))
        Return s
    End Function

    ''' <summary>
    ''' OK is rendered first, so it becomes the page's default button when no default exists yet and
    ''' okState is enabled. nextButton and backButton are passed as extraHTML to OK and Cancel, not
    ''' as captions.
    ''' </summary>
    Friend Shared Function RenderButtonBar(Optional ByVal stackName As String = ButtonActionField, Optional ByVal backButton As String = "", Optional ByVal nextButton As String = "", Optional ByVal cancelState As controlState = controlState.ENABLED, Optional ByVal okState As controlState = controlState.ENABLED, Optional ByVal helpState As controlState = controlState.ENABLED) As String
        RenderButtonBar = ""

        RenderButtonBar = RenderButtonBar & "<table cellpadding=""0"" cellspacing=""0"" width=""100%""><tr>"
        RenderButtonBar = RenderButtonBar & "<td width=""0"" align=""left"">" & RenderButton(OkCaption, stackName, nextButton, okState) & "&nbsp;</td>"
        RenderButtonBar = RenderButtonBar & "<td width=""0"" align=""left"">" & RenderButton(CancelCaption, stackName, backButton, cancelState) & "&nbsp;</td>"
        ' Help always posts under ButtonActionField regardless of stackName. Its onclick returns
        ' false, so the help call runs without submitting the form.
        RenderButtonBar = RenderButtonBar & "<td width=""100%"" align=""left"">" & RenderButton(HelpCaption, ButtonActionField, " onclick=""JavaScript:top.invokeOnlineHelp();return false;"" TABINDEX=""3"" ", helpState) & "&nbsp;&nbsp;</td>"
        RenderButtonBar = RenderButtonBar & "</tr></table>"

    End Function

    ''' <summary>
    ''' backButton is extra attribute text appended to every button, each followed by its own
    ''' TABINDEX. Next is rendered first, so it becomes the default when enabled. If nextState is
    ''' DISABLED, Finish is the first eligible button and becomes the default instead.
    ''' </summary>
    Friend Shared Function RenderWizardButtons(Optional ByVal backButton As String = "", Optional ByVal cancelState As controlState = controlState.ENABLED, Optional ByVal backState As controlState = controlState.ENABLED, Optional ByVal nextState As controlState = controlState.ENABLED, Optional ByVal finishState As controlState = controlState.ENABLED, Optional ByVal helpState As controlState = controlState.ENABLED) As String

        RenderWizardButtons = ""

        RenderWizardButtons = RenderWizardButtons & "<table border=""0"" cellpadding=""0"" align=""left"" cellspacing=""0"" width=""100%""><tr width=""100%"">"

        RenderWizardButtons = RenderWizardButtons & "<td colspan=""5"" width=""10""></td>"
        ' The first-row cells span two rows, so Back, which is rendered in the second row, sits in
        ' the column under Next.
        RenderWizardButtons = RenderWizardButtons & "<td rowspan=""2"" width=""10"" align=""left"" valign=""bottom"">" & RenderButton(NextCaption, ButtonActionField, backButton & " TABINDEX=""1"" ", nextState) & "&nbsp;</td>"
        RenderWizardButtons = RenderWizardButtons & "<td rowspan=""2"" width=""10"" align=""left"" valign=""bottom"">&nbsp;" & RenderButton(FinishCaption, ButtonActionField, backButton & " TABINDEX=""2"" ", finishState) & "&nbsp;</td>"
        RenderWizardButtons = RenderWizardButtons & "<td rowspan=""2"" width=""10"" align=""left"" valign=""bottom"">&nbsp;" & RenderButton(CancelCaption, ButtonActionField, backButton & " TABINDEX=""3"" ", cancelState) & "&nbsp;</td>"
        ' Online help button
        RenderWizardButtons = RenderWizardButtons & "<td rowspan=""2"" width=""100%"" align=""left"" valign=""bottom"">&nbsp;" & RenderButton(HelpCaption, ButtonActionField, " onclick=""JavaScript:return top.invokeOnlineHelp();return false;"" TABINDEX=""3"" ", helpState) & "</td>"


        RenderWizardButtons = RenderWizardButtons & "</tr><tr>"
        RenderWizardButtons = RenderWizardButtons & "<td width=""10"" align=""left"" valign=""bottom"">" & RenderButton(BackCaption, ButtonActionField, backButton & " TABINDEX=""4"" ", backState) & "</td>"

        RenderWizardButtons = RenderWizardButtons & "<td></td>"
        RenderWizardButtons = RenderWizardButtons & "<td></td>"
        RenderWizardButtons = RenderWizardButtons & "<td></td>"
        RenderWizardButtons = RenderWizardButtons & "<td></td>"

        RenderWizardButtons = RenderWizardButtons & "</tr></table>"

    End Function

    ''' <summary>
    ''' Short captions use the class button_medium with minWidth 75. In the format call, imageName
    ''' fills the class slot {3} and minWidth fills slot {4}, so the rollover URLs of a medium
    ''' button read button_75_over.gif and button_75_off.gif.
    ''' </summary>
    Friend Shared Function RenderButton(ByVal displayStr As String, Optional ByVal stackName As String = ButtonActionField, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        RenderButton = ""
        Dim minWidth As Integer = 75
        If displayStr Is Nothing Then displayStr = "" ' dont dump null strings

        Dim imageName As String = "button_medium"
        Dim btnType As String = SubmitButtonTemplate

        ' Captions longer than 12 characters switch to the large class. "Search for Changes" has
        ' 18 characters, so it becomes button_large with 125 in the image slot.
        If displayStr.Length > 12 Then
            imageName = "button_large" ' use the large button for longer display strings
            minWidth = 125
        End If

        ' The first enabled button on the page, other than Cancel and Help, is the default action button
        If (displayStr <> CancelCaption And displayStr <> HelpCaption And DefaultButtonCount = 0) AndAlso (state <> controlState.DISPLAY_ONLY And state <> controlState.DISABLED And state <> controlState.HIDDEN) Then
            ' Raising the counter here shuts out every later button on the page until ResetState.
            ' The default button's class gets "_default" and its onmouseout restores the _default
            ' image.
            DefaultButtonCount = DefaultButtonCount + 1
            imageName = imageName & "_default"
            btnType = DefaultSubmitTemplate
        End If
        ' The handler is appended whatever the state, but it only reaches the output in the
        ' DISABLED and ENABLED branches.
        If displayStr = CancelCaption Then extraHTML = extraHTML & " onclick=""JavaScript:top.ExitDialogWindow();return false;"""

        Select Case state
            Case controlState.HIDDEN
                ' no HTML
            Case controlState.DISPLAY_ONLY
                RenderButton = RenderButton & EncodeWithNbsp(displayStr) ' just the caption

            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then
                    extraHTML = extraHTML & DisabledAttribute
                    imageName = imageName.Replace("_default", "")
                    imageName = imageName & "_disabled"
                End If
                ' Caption and name are HTML-encoded, while extraHTML is inserted as is.
                RenderButton = RenderButton & String.Format(btnType, HtmlEncodeText(displayStr), HtmlEncodeText(stackName), extraHTML, imageName, minWidth)

        End Select
        ' The counter advances for every state, HIDDEN included, so it counts calls rather than
        ' visible buttons.
        If stackName = ButtonActionField Then
            ' initial focus is not set for buttonAction buttons
            ButtonCounter = ButtonCounter + 1
        End If
    End Function

    ''' <summary>
    ''' Uses the same submit template as RenderButton, but never claims the default button, ignores
    ''' Cancel's onclick, does not consume an access key and leaves ButtonCounter unchanged.
    ''' </summary>
    Friend Shared Function RenderPlainButton(ByVal displayStr As String, Optional ByVal stackName As String = ButtonActionField, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        RenderPlainButton = ""
        Dim minWidth As Integer = 75
        If displayStr Is Nothing Then displayStr = "" ' dont dump null strings

        Dim imageName As String = "button_medium"
        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY
                RenderPlainButton = RenderPlainButton & EncodeWithNbsp(displayStr) ' just the caption

            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then
                    extraHTML = extraHTML & DisabledAttribute
                    imageName = "button_medium_disabled"
                End If

                RenderPlainButton = RenderPlainButton & String.Format(SubmitButtonTemplate, HtmlEncodeText(displayStr), HtmlEncodeText(stackName), extraHTML, imageName, minWidth)

        End Select

    End Function

#End Region

#Region "   No Default Action Buttons"


    ''' <summary>
    ''' Uses TYPE="BUTTON", so clicking does not submit the form; any action must come from
    ''' extraHTML. It does consume a pending access key, and it never becomes the default button.
    ''' </summary>
    Friend Shared Function RenderPushButton(ByVal displayStr As String, ByVal stackName As String, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        RenderPushButton = ""
        Dim minWidth As Integer = 75
        Dim imageName As String = "button_medium"
        If displayStr Is Nothing Then displayStr = "" ' dont dump null strings

        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If

        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY
                RenderPushButton = RenderPushButton & EncodeWithNbsp(displayStr) ' just the caption

            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then extraHTML = extraHTML & DisabledAttribute

                RenderPushButton = RenderPushButton & String.Format(ButtonTemplate, HtmlEncodeText(displayStr), HtmlEncodeText(stackName), extraHTML, imageName, minWidth)
        End Select

    End Function

#End Region

#Region "   Icon button related"

    ''' <summary>
    ''' Comparisons are exact against the caption constants. An unrecognised caption returns "".
    ''' </summary>
    Private Shared Function GetImageKey(ByVal displayStr As String) As String
        ' return a key for rollover tables
        Dim imageKey As String = ""
        Dim s As String = displayStr
        If s = AddCaption Then
            imageKey = "button_add"
        ElseIf s = BackCaption Then
            imageKey = "button_back"
        ElseIf s = BindCaption Then
            imageKey = "button_bind"
        ElseIf s = CancelCaption Then
            imageKey = "button_cancel"
        ElseIf s = ConfigureCaption Then
            imageKey = "button_config"
        ElseIf s = ConfigureMenuCaption Then
            imageKey = "button_config_menu"
        ElseIf s = ConnectCaption Then
            imageKey = "button_connect"
        ElseIf s = CopyCaption Then
            imageKey = "button_copy"
        ElseIf s = DatabaseCaption Then
            imageKey = "button_adddb"
        ElseIf s = DatabaseMenuCaption Then
            imageKey = "button_database_menu"
        ElseIf s = DatabasesCaption Then
            imageKey = "button_databases"
        ElseIf s = DeleteCaption Then
            imageKey = "button_delete"
        ElseIf s = DisconnectCaption Then
            imageKey = "button_disconnect"
        ElseIf s = EditCaption Then
            imageKey = "button_edit"
        ElseIf s = ExportCaption Then
            imageKey = "button_export"
        ElseIf s = FileMenuCaption Then
            imageKey = "button_file_menu"
        ElseIf s = FinishCaption Then
            imageKey = "button_finish"
        ElseIf s = GenerateMenuCaption Then
            imageKey = "button_generate_menu"
        ElseIf s = HelpToolbarCaption Then
            imageKey = "button_help"
        ElseIf s = HelpMenuCaption Then
            imageKey = "button_help_menu"
        ElseIf s = ImportCaption Then
            imageKey = "button_import"
        ElseIf s = ImportMenuCaption Then
            imageKey = "button_import_menu"
        ElseIf s = LinkTablesCaption Then
            imageKey = "button_linktables"
        ElseIf s = MenuBuilderCaption Then
            imageKey = "button_menu_builder"
        ElseIf s = NextCaption Then
            imageKey = "button_next"
        ElseIf s = NewCaption Then
            imageKey = "button_new"
        ElseIf s = OkCaption Then
            imageKey = "button_ok"
        ElseIf s = OpenCaption Then
            imageKey = "button_open"
        ElseIf s = PageBuilderCaption Then
            imageKey = "button_page_builder"
        ElseIf s = PropertiesCaption Then
            imageKey = "button_properties"
        ElseIf s = RefreshCaption Then
            imageKey = "button_refresh"
        ElseIf s = RelinkTablesCaption Then
            imageKey = "button_relink"
        ElseIf s = RemoveCaption Then
            imageKey = "button_remove"
        ElseIf s = RunCaption Then
            imageKey = "button_run"
        ElseIf s = RunPropertiesCaption Then
            ' RunProperties shares the Run image key.
            imageKey = "button_run"
        ElseIf s = QueryCaption Then
            imageKey = "button_query"
        ElseIf s = SchemaCaption Then
            imageKey = "button_schema"
        ElseIf s = SearchChangesCaption Then
            imageKey = "button_search"
        ElseIf s = TablesCaption Then
            imageKey = "button_tables"
        ElseIf s = ToolsMenuCaption Then
            imageKey = "button_tools_menu"
        ElseIf s = UnlinkTablesCaption Then
            imageKey = "button_unlink"
        ElseIf s = DatabaseMenuTitle Then
            imageKey = "menu_dropdown1"
        ElseIf s = FileMenuTitle Then
            imageKey = "menu_dropdown2"
        ElseIf s = HelpMenuTitle Then
            imageKey = "menu_dropdown3"
        ElseIf s = GenerateMenuTitle Then
            imageKey = "menu_dropdown4"
        ElseIf s = RunMenuTitle Then
            imageKey = "menu_dropdown5"
        ElseIf s = ToolsMenuTitle Then
            imageKey = "menu_dropdown6"
        End If
        Return imageKey
    End Function

    ' If imageName is not passed, the name is computed from the displayString
    Friend Shared Function RenderImageButton(ByVal displayStr As String, Optional ByVal stackName As String = ButtonActionField, Optional ByVal imageName As String = Nothing, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String


        RenderImageButton = ""
        Dim buttonWidth As Integer = 75
        If displayStr Is Nothing Then displayStr = "" ' dont dump null strings

        ' When no image name is given, the looked-up key also replaces stackName, so the posted
        ' NAME identifies the icon. For an unrecognised caption the key is "", giving SRC
        ' "/Designer/Images/_off.gif".
        If imageName Is Nothing Then
            imageName = GetImageKey(displayStr)
            stackName = imageName
        End If

        ' The swap_image and swap_image_restore handlers run on both mouse hover and keyboard
        ' focus, so tabbing to the icon highlights it the same way hovering does.
        extraHTML = extraHTML & " onmouseover=""swap_image('" & imageName & "');"
        extraHTML = extraHTML & """"
        extraHTML = extraHTML & " onmouseout=""swap_image_restore('" & imageName & "');"
        extraHTML = extraHTML & """"
        extraHTML = extraHTML & " onfocus=""swap_image('" & imageName & "');"
        extraHTML = extraHTML & """"
        extraHTML = extraHTML & " onblur=""swap_image_restore('" & imageName & "');"
        extraHTML = extraHTML & """"

        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY
                RenderImageButton = RenderImageButton & EncodeWithNbsp(displayStr) ' just the caption - Never has icon

            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then extraHTML = extraHTML & DisabledAttribute
                ' The icon image comes from the _off file. The class slot always receives
                ' "button_medium" and the image-name slot 75, whatever the caption length.
                RenderImageButton = RenderImageButton & String.Format(ImageButtonTemplate, "/Designer/Images/" & imageName & "_off.gif", HtmlEncodeText(displayStr), HtmlEncodeText(stackName), extraHTML, "button_medium", buttonWidth)
        End Select
    End Function

#End Region

#Region "   Icon figured out by input parameters"

    ''' <summary>
    ''' displayStr is written unencoded as the anchor ID and imageName as the IMG NAME, which is the
    ''' name the swap_image handlers pass, and the image source is the _off file for that key.
    ''' </summary>
    Friend Shared Function RenderAnchorImage(ByVal displayStr As String, ByVal target As String, Optional ByVal targetFrame As String = "", Optional ByVal imageName As String = Nothing, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        ' This function uses the image name to locate the correct image.

        RenderAnchorImage = ""
        If displayStr Is Nothing Then displayStr = ""
        If imageName Is Nothing Then
            imageName = GetImageKey(displayStr)
        End If

        ' For the RunProperties caption no rollover handlers are added, so its icon does not
        ' change on hover or focus.
        If displayStr <> RunPropertiesCaption Then
            extraHTML = extraHTML & " onmouseover=""swap_image('" & imageName & "');"
            extraHTML = extraHTML & """"
            extraHTML = extraHTML & " onmouseout=""swap_image_restore('" & imageName & "');"
            extraHTML = extraHTML & """"
            extraHTML = extraHTML & " onfocus=""swap_image('" & imageName & "');"
            extraHTML = extraHTML & """"
            extraHTML = extraHTML & " onblur=""swap_image_restore('" & imageName & "');"
            extraHTML = extraHTML & """"
        End If
        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY
                RenderAnchorImage = RenderAnchorImage & EncodeWithNbsp(displayStr) ' just the caption - Never has icon

            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then extraHTML = extraHTML & DisabledStyleAttribute
                ' target and targetFrame are inserted unencoded into HREF and TARGET.
                RenderAnchorImage = RenderAnchorImage & String.Format(AnchorImageTemplate, displayStr, target, targetFrame, extraHTML, imageName, "/Designer/Images/" & imageName & "_off.gif")
        End Select
    End Function

#End Region

#Region "Helper functions"

    ''' <summary>
    ''' The first enabled control rendered while FocusTarget is "" claims focus, and its name, index
    ''' and select flag are stored for GetFocusScript. Later controls with other names get "". A
    ''' call for the already-claimed name emits the script again.
    ''' </summary>
    Private Shared Function RenderFocusScript(ByVal controlToFocus As String, Optional ByVal stackIndex As Integer = -1, Optional ByVal doSelect As Boolean = False) As String


        RenderFocusScript = ""
        If controlToFocus = "" Then Return ""
        ' The UnknownMarker check comes first, so the marker stays in place and no control can
        ' overwrite it.
        If FocusTarget = UnknownMarker Then Return ""

        If FocusTarget = "" Or controlToFocus = FocusTarget Then
            FocusTarget = controlToFocus
            FocusIndex = stackIndex
            SelectOnFocus = doSelect

            RenderFocusScript = RenderFocusScript & vbCrLf & "<SCRIPT LANGUAGE=""JavaScript"">" & vbCrLf
            RenderFocusScript = RenderFocusScript & "<!--" & vbCrLf

            Dim s As String = ""

            ' With an index the script addresses the index-th element of
            ' document.myForm["buttonAction"], for example ["buttonAction"](2). Otherwise it uses
            ' the control's name as a property of myForm.
            If stackIndex <> -1 Then
                s = "[""" & ButtonActionField & """](" & CStr(stackIndex) & ")"
            Else
                s = "." & FocusTarget
            End If
            RenderFocusScript = RenderFocusScript & "    window.focus();" & vbCrLf
            RenderFocusScript = RenderFocusScript & "    document.myForm" & s & ".focus();" & vbCrLf
            If doSelect Then
                RenderFocusScript = RenderFocusScript & "    document.myForm" & s & ".select();" & vbCrLf
            End If
            RenderFocusScript = RenderFocusScript & "//-->" & vbCrLf
            RenderFocusScript = RenderFocusScript & "</SCRIPT>" & vbCrLf

        End If

    End Function


    ''' <summary>
    ''' Rebuilds the focus and select statements from the stored FocusTarget, FocusIndex and
    ''' SelectOnFocus without SCRIPT tags or window.focus(), so the caller can embed them in its own
    ''' script. It returns "" when nothing has claimed focus.
    ''' </summary>
    Private Shared Function GetFocusScript() As String


        GetFocusScript = ""
        If FocusTarget = "" Then Exit Function

        Dim s As String = ""
        If FocusIndex <> -1 Then
            s = "[""" & ButtonActionField & """](" & CStr(FocusIndex) & ")"
        Else
            s = "." & FocusTarget
        End If

        GetFocusScript = GetFocusScript & "    document.myForm" & s & ".focus();" & vbCrLf
        If SelectOnFocus Then
            GetFocusScript = GetFocusScript & "    document.myForm" & s & ".select();" & vbCrLf
        End If

    End Function

#End Region

#Region "View Source functions"

    ''' <summary>
    ''' Only double quotes are escaped, with a backslash, so markup such as NAME="x" can sit inside
    ''' the JavaScript string literal. The rest of s is written into the literal as is.
    ''' </summary>
    Friend Shared Function WrapDocumentWrite(ByVal s As String) As String


        Dim t As String = ""
        s = s.Replace("""", "\""")
        t = t & "<SCRIPT LANGUAGE=""JavaScript"">" & vbCrLf
        t = t & "<!--" & vbCrLf
        t = t & "    document.write( """ & s & """ );" & vbCrLf
        t = t & "//-->" & vbCrLf
        t = t & "</SCRIPT>" & vbCrLf
        WrapDocumentWrite = t

    End Function

#End Region

#Region "   Control scrolling"

    ''' <summary>
    ''' For eventName "onchange" and control "Tables" the result is
    ''' onchange='myForm.scrollTo.value="TablesPlaceHolder";this.form.submit();'. This needs a
    ''' scrollTo field in myForm and the placeholder anchor written by the select-list or radio-pair
    ''' renderers.
    ''' </summary>
    Friend Shared Function BuildScrollLink(ByVal eventName As String, ByVal controlToScrollTo As String) As String


        ' return click events that scroll to the placeholder of a certain control

        Dim temp As String = controlToScrollTo & "PlaceHolder"

        BuildScrollLink = eventName & "='myForm.scrollTo.value=""" & temp & """;this.form.submit();'"
    End Function

#End Region

#Region "   Textbox"

    ''' <summary>
    ''' Uses the template without MAXLENGTH, so the browser imposes no length limit. When it claims
    ''' focus, its text is also selected.
    ''' </summary>
    Friend Shared Function RenderTextBox(ByVal value As String, ByVal name As String, ByVal controlSize As Integer, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        RenderTextBox = ""
        If value Is Nothing Then value = ""

        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If
        Select Case state
            Case controlState.HIDDEN
                ' no HTML
            Case controlState.DISPLAY_ONLY
                RenderTextBox = RenderTextBox & EncodeWithNbsp(value)
            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then extraHTML = extraHTML & DisabledStyleAttribute
                RenderTextBox = RenderTextBox & String.Format(TextInputTemplate, HtmlEncodeText(name), HtmlEncodeText(value), controlSize, extraHTML)
        End Select
        If state = controlState.ENABLED Then RenderTextBox = RenderTextBox & RenderFocusScript(name, -1, True)

    End Function

#End Region


#Region "   Generate Checkbox htmlstring for Boolean DDF values"

    ''' <summary>
    ''' A Nothing value is treated as "False". Only the exact text "True" checks the box and seeds
    ''' the hidden input with True; any other text, such as "true" or "1", renders unchecked and
    ''' posts False.
    ''' </summary>
    Friend Shared Function RenderCheckboxControl(ByVal value As String, ByVal name As String, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        RenderCheckboxControl = ""
        If IsNothing(value) Then value = "False"
        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If

        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY, controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISPLAY_ONLY Or state = controlState.DISABLED Then extraHTML = extraHTML & DisabledAttribute

                ' With value "True" the checkbox receives "CHECKED " and the hidden field
                ' VALUE="True". The braces passed as {3} and {4} complete the if/else blocks in
                ' the onclick script.
                RenderCheckboxControl = RenderCheckboxControl & String.Format(CheckboxScriptTemplate, HtmlEncodeText(name), IIf(value = TrueText, "CHECKED ", ""), IIf(value = TrueText, TrueText, FalseText), "{", "}", extraHTML)

        End Select
        If state = controlState.ENABLED Then RenderCheckboxControl = RenderCheckboxControl & RenderFocusScript(name, -1, False)
    End Function

#End Region


#Region "   Radio buttons"

    ''' <summary>
    ''' Renders two radio inputs with the same name and values True and False, labelled Yes and No.
    ''' Unlike RenderSelectList, the placeholder anchor is emitted only when the state is not
    ''' HIDDEN.
    ''' </summary>
    Friend Shared Function RenderRadioPair(ByVal value As String, ByVal name As String, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String

        RenderRadioPair = ""

        ' Turn Nothing into an empty string
        If value Is Nothing Then value = ""
        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If

        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY, controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISPLAY_ONLY Or state = controlState.DISABLED Then extraHTML = extraHTML & DisabledAttribute

                ' Set a marker just in case this control needs to be repositioned when redrawn
                RenderRadioPair = RenderRadioPair & "<a id=""" & name & "PlaceHolder"" style=""position:relative"" />"

                ' Yes is checked only when value is exactly "True". The No test uses <>, so every
                ' other value, including "" from Nothing, checks No, and exactly one of the pair
                ' is always checked.
                RenderRadioPair = RenderRadioPair & String.Format(RadioTemplate, HtmlEncodeText(name), TrueText, IIf(value = TrueText, "CHECKED", ""), extraHTML)
                RenderRadioPair = RenderRadioPair & "Yes"
                RenderRadioPair = RenderRadioPair & String.Format(RadioTemplate, HtmlEncodeText(name), FalseText, IIf(value <> TrueText, "CHECKED", ""), extraHTML)
                RenderRadioPair = RenderRadioPair & "No"

        End Select
    End Function

    ' Renders an input from a format string with name, value, size and maximum length
    Private Shared Function RenderFormattedInput(ByVal template As String, ByVal value As String, ByVal name As String, ByVal size As Integer, ByVal maxlen As Integer, Optional ByVal extraHTML As String = "", Optional ByVal state As controlState = controlState.ENABLED) As String
        ' Shared by the text, file and password wrappers: {0} name, {1} value, {2} size, {3}
        ' maxlen, {4} extra attributes. Both name and value are HTML-encoded before formatting.
        RenderFormattedInput = ""
        If value Is Nothing Then value = ""
        If CurrentAccessKey <> "" Then
            extraHTML = extraHTML & "accesskey=""" & CurrentAccessKey & """"
            CurrentAccessKey = ""
        End If

        Select Case state
            Case controlState.HIDDEN
                ' no HTML

            Case controlState.DISPLAY_ONLY
                RenderFormattedInput = RenderFormattedInput & EncodeWithNbsp(value)

            Case controlState.DISABLED, controlState.ENABLED
                If state = controlState.DISABLED Then extraHTML = extraHTML & DisabledStyleAttribute
                RenderFormattedInput = RenderFormattedInput & String.Format(template, HtmlEncodeText(name), HtmlEncodeText(value), size, maxlen, extraHTML)

        End Select
        ' doSelect is True, so an input that claims the initial focus also has its existing text
        ' selected.
        If state = controlState.ENABLED Then RenderFormattedInput = RenderFormattedInput & RenderFocusScript(name, -1, True)
    End Function

#End Region

End Class


End Namespace
