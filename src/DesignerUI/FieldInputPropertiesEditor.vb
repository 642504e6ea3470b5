' Holds the state and constants of a partial properties editor for a field input, plus its event
' handlers. Display-style radio buttons drive the UI: RefreshStyleOptions shows the option panels
' that match the checked style, and RefreshDisplayOptions enables the display-format and encoding
' groups. Help picture boxes open topics through HelpLauncher. Checking or unchecking multi-line
' text mode deletes five button-related components. Editing the display format applies the
' designer culture and then restores the thread culture, unless IsCultureLocked is set.
Imports System.Globalization
Imports System.Threading

Namespace DesignerUI
    Partial Friend Class FieldInputPropertiesEditor
        Inherits TagBinderBase
        Friend SelectedStyleText As String
        Friend SelectedStyleFileName As String
        Friend DesignerSettingsContext As GalvaVik.Designer.Schema.ApplicationDataCache
        Friend IsInitializing As Boolean
        Friend IsLoadingData As Boolean
        ''' <summary>
        ''' Names of control properties and of their values, such as TextMode with its MultiLine,
        ''' SingleLine and Password values, and the Yes/No texts paired with CheckedValue and
        ''' UncheckedValue.
        ''' </summary>
        Friend Const ColumnsPropertyName As String = "Columns"
        Friend Const TextModePropertyName As String = "TextMode"
        Friend Const RowsPropertyName As String = "Rows"
        Friend Const MultiLinePropertyName As String = "MultiLine"
        Friend Const SingleLinePropertyName As String = "SingleLine"
        Friend Const PasswordPropertyName As String = "Password"
        Friend Const ClassPropertyName As String = "Class"
        Friend Const CssClassPropertyName As String = "CssClass"
        Friend Const FieldInputCssClass As String = "field_input"
        Friend Const CheckedValuePropertyName As String = "CheckedValue"
        Friend Const UncheckedValuePropertyName As String = "UncheckedValue"
        Friend Const YesText As String = "Yes"
        Friend Const NoText As String = "No"
        Friend Const AutoGenerateItemsPropertyName As String = "AutoGenerateItems"
        Friend Const MaxGeneratedItemsPropertyName As String = "MaxGeneratedItems"

        'Common Tags
        Friend Const NonBreakingSpaceHtml As String = "&nbsp;"
        Friend Const FormatPlaceholder As String = "{0}"

        ''' <summary>
        ''' Each key pairs a control name and one of its properties, separated by a colon.
        ''' </summary>
        Friend Const RequiredValidatorEnabledKey As String = "RequiredFieldValidator:Enabled"
        Friend Const RequiredValidatorInitialValueKey As String = "RequiredFieldValidator:InitialValue"

        Friend Const EditableDataNotice As String = _
            "Only data in physical tables with primary keys are editable."

        Friend Const DataFormatPropertyName As String = "DataFormat"

        Friend IsCultureLocked As Boolean

        Friend Const DefaultItemText As String = "(default)"

        Friend Const EnableIncrementDecrementPropertyName As String = "EnableIncrementDecrementButtons"


        Friend StylesFileName As String
        Friend DisplayFormatText As String
        Friend Const LoadDataPropertyName As String = "LoadData"
        Friend Const SaveDataPropertyName As String = "SaveData"
        Friend Const VisiblePropertyName As String = "Visible"

        Friend Const AspOpenTag As String = "<%"

        Friend Const FilenameFieldPropertyName As String = "FilenameField"

        Friend FileNameText As String
        Friend DownloadFileName As String

        'Date selector
        Friend Const DateSelectorTypePropertyName As String = "DateSelectorType"

        ''' <summary>
        ''' Uses the same control-colon-property key form as the validator keys above.
        ''' </summary>
        Friend Const DateSelectorHyperLinkVisibleKey As String = "FvDsHyperLink:Visible"

        Friend IsDesignerInitialized As Boolean

        Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
            ' Passes the clicked control as the help owner, where the other help handlers pass the
            ' form itself.
            HelpLauncher.ShowHelpTopic(CType(sender, System.Windows.Forms.Control), "TablePropertiesDisplayFormat")
        End Sub

        ''' <summary>
        ''' CheckedChanged fires on both checking and unchecking, so both refreshes run for either
        ''' change. The two refreshes set independent controls, so their order does not matter.
        ''' </summary>
        Private Sub rbtnDSImage_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtnDSImage.CheckedChanged
            Me.RefreshStyleOptions()
            Me.RefreshDisplayOptions()
        End Sub

        ''' <summary>
        ''' Runs on every CheckedChanged of rbtnTMMultiLine, whether it becomes checked or
        ''' unchecked, and passes the same five names to DeleteComponent each time.
        ''' </summary>
        Private Sub RemoveButtonProperties() Handles rbtnTMMultiLine.CheckedChanged
            Me.DeleteComponent("CausesValidation")
            Me.DeleteComponent("Consumers")
            Me.DeleteComponent("RedirectURL")
            Me.DeleteComponent("RedirectArgument")
            Me.DeleteComponent("CommandName")
        End Sub

        Private Sub pbxDisplayStyleHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxDisplayStyleHelp.Click
            HelpLauncher.ShowHelpTopic(Me, "DisplayStyle")
        End Sub

        Private Sub pbxFlDownLoadFldHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxFlDownLoadFldHelp.Click
            ' Opens the same DisplayStyle topic as the display-style help icon.
            HelpLauncher.ShowHelpTopic(Me, "DisplayStyle")
        End Sub

        Private Sub cmbDisplayFormat_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDisplayFormat.TextChanged
            ' While IsCultureLocked is True, the handler leaves the thread culture untouched.
            If IsCultureLocked Then
                Return
            End If
            ' Captures the culture before ApplyDesignerCulture so that the Finally block can put
            ' it back.
            Dim savedCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
            Try
                Dialogs.DesignerStartup.ApplyDesignerCulture()
            Finally
                Try
                    ' Restores the captured culture even if ApplyDesignerCulture throws, so the
                    ' culture after the handler equals the one before it. An exception raised
                    ' while restoring is caught and ignored.
                    Thread.CurrentThread.CurrentCulture = savedCulture
                Catch ex As Exception
                End Try
            End Try
        End Sub

        Private Sub pbxListStyleHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbxListStyleHelp.Click
            HelpLauncher.ShowHelpTopic(Me, "ListStyleOptions")
        End Sub

        ''' <summary>Shows only the option panel of the selected display style.</summary>
        Private Sub RefreshStyleOptions()
            ' The literal and label styles share one panel, and so do the three list styles and
            ' the three button styles. Example: with only rbtnDSListBox checked,
            ' pnlListStyleOptions is the only panel shown. rbtnDSImage appears in no expression,
            ' so with only it checked, every panel is hidden.
            pnlLiteralLabelStyleOptions.Visible = rbtnDSLiteral.Checked OrElse rbtnDSLabel.Checked
            pnlTextBoxStyleOptions.Visible = rbtnDSTextBox.Checked
            pnlCheckBoxStyleOptions.Visible = rbtnDSCheckBox.Checked
            pnlListStyleOptions.Visible = rbtnDSDropDownList.Checked OrElse rbtnDSListBox.Checked OrElse rbtnDSRadioButtonList.Checked
            pnlButtonStyleOptions.Visible = rbtnDSPushButton.Checked OrElse rbtnDSLinkButton.Checked OrElse rbtnDSImageButton.Checked
            pnlFileDownload.Visible = rbtnDSFileDownLoad.Checked
        End Sub

        ''' <summary>
        ''' A display format applies to styles that show the value as text; encoding only to the
        ''' literal and label styles.
        ''' </summary>
        Private Sub RefreshDisplayOptions()
            ' Example: with only rbtnDSTextBox checked, gbxDisplayFormat is enabled and
            ' gbxEncoding is disabled. With only rbtnDSCheckBox checked, both groups are disabled.
            gbxDisplayFormat.Enabled = rbtnDSLiteral.Checked OrElse rbtnDSLabel.Checked OrElse rbtnDSTextBox.Checked
            gbxEncoding.Enabled = rbtnDSLiteral.Checked OrElse rbtnDSLabel.Checked
        End Sub
    End Class
End Namespace
