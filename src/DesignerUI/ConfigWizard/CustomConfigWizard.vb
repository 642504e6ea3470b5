' A wizard form built on the TSWizards BaseWizard that gathers substitution parameters for a code
' customization and turns template text into generated code. The constructor hooks the LoadSteps
' event, gives the Finish button an access key and shifts the button row. The shared
' ApplySubstitutions goes through each CodeFragment, replaces ${Name} placeholders using a
' Hashtable keyed by TypeNameHashkey, and stores the result in UpdatedCode. The region and
' constructor helpers read the current code language from AppInfoSettings to choose VB or C#
' syntax, and the sentinel lookup shows a message box when an insertion point is missing.
#Region "Imports statements"

Imports System
Imports System.Collections
Imports System.Drawing

Imports System.Windows.Forms

Imports System.Resources

Imports TSWizards
Imports BaseClasses.Data
Imports BaseClasses.Utils

Imports GalvaVik.Designer
Imports GalvaVik.Designer.ComponentDefinitions
#End Region

Namespace DesignerUI.ConfigWizard

Partial Friend Class CustomConfigWizard
    Inherits BaseWizard

    ''' <summary>
    ''' Names that identify the parameter-substitution step and the finish step among the wizard's
    ''' steps.
    ''' </summary>
    Friend Const ParameterSubstitutionStepName As String = "CustomConfigParameterSubstitutionStep"
    Friend Const FinishStepName As String = "CustomConfigFinishStep"

    Friend Navigator As SubstitutionStepEditor
    Friend State As CustomConfigFinishStep


    'VB File markers
    Friend Const PublicClassKeyword As String = "Public Class"
    ''' <summary>
    ''' The leading CrLf makes a search match only a class declaration that starts a line, not the
    ''' keyword in the middle of text.
    ''' </summary>
    Friend Const PublicClassLineKeyword As String = vbCrLf + "Public Class"
    Friend Const VbEndClassKeyword As String = "End Class"
    Friend Const VbRecordControlDeclaration As String = "Public Class CustomRecordControl"
    Friend Const VbTableControlDeclaration As String = "Public Class CustomTableControl"

    'C# File markers
    Friend Const OpenBrace As String = "{"
    Friend Const CloseBrace As String = "}"
    Friend Const CsClassKeyword As String = "public class"
    Friend Const CsClassLineKeyword As String = vbCrLf + "public class"
    ''' <summary>
    ''' C# closing-brace marker followed by the trailing comment that ends a class.
    ''' </summary>
    Friend Const CsEndClassComment As String = "} // End class"
    Friend Const CsRecordControlDeclaration As String = "public class CustomRecordControl"
    Friend Const CsTableControlDeclaration As String = "public class CustomTableControl"
    Friend Const PublicKeyword As String = "public"
    Friend Const PublicKeywordSpaced As String = "public "
    Friend Const EmptyParameters As String = "()"
    Friend Const IndentText As String = "    "
    ''' <summary>
    ''' Constructor header text that already includes the opening brace, indented eight spaces, and
    ''' a line break, so the body text can be appended directly.
    ''' </summary>
    Friend Const CsTableControlConstructor As String = "public CustomTableControl()" + vbCrLf + "        {" + vbCrLf
    Friend Const CsRecordControlConstructor As String = "public CustomRecordControl()" + vbCrLf + "        {" + vbCrLf

    ''' <summary>
    ''' Kinds of C# constructor: a page, a table control or a record control.
    ''' </summary>
    Friend Enum CSharpConstructorType
        Page = 0
        TableControl = 1
        RecordControl = 2
    End Enum

    Friend Const SafeKeyword As String = "safe"
    Friend Const AscxExtension As String = "ascx"
    Friend Const AspxExtension As String = "aspx"
    Friend Const PagesFolderName As String = "Pages"
    Friend Const DataAccessLayerName As String = "Data Access Layer"
    Friend Const BusinessLayerName As String = "Bussiness Layer"
    Friend Const SignInControlName As String = "SignIn_Control"
    Friend Const SignInControlFileName As String = "SignIn_Control.ascx"
    Friend Const BaseApplicationPageName As String = "BaseApplicationPage"
    Friend Const BaseApplicationPageTypeName As String = "BaseApplicationPage"

    ''' <summary>
    ''' Shared, so one value is seen by every wizard instance; WizardCancelled reads and writes it.
    ''' </summary>
    Friend Shared InitializedFlag As Boolean = False

    Friend IsLoading As Boolean

    Friend StepCount As Integer


    'Custom Functionality
    Friend StepTab As Crownwood.DotNetMagic.Controls.TabPage


    Friend ComponentDef As ComponentDefinition

    ''' <summary>
    ''' Holds the cursor that was in place before ShowWaitCursor; Nothing until that method runs.
    ''' </summary>
    Friend SavedCursor As Cursor = Nothing

    Friend Sub ShowWaitCursor()

        ' Each call must be paired with RestoreCursor; a second call before restoring saves the
        ' wait cursor itself, and restoring then leaves the wait cursor showing.
        SavedCursor = Me.Cursor
        Me.Cursor = Windows.Forms.Cursors.WaitCursor
    End Sub

    Friend Sub RestoreCursor()
        Me.Cursor = SavedCursor
    End Sub

    Friend Sub New()
        MyBase.New()

        InitializeComponent()

        'Load the steps
        AddHandler LoadSteps, AddressOf Me.CustomConfigWizard_LoadSteps

        ' Only the exact text "Finish" becomes "&Finish", which makes Alt+F an access key; text
        ' that is already prefixed or is different is left alone.
        If Me.finish.Text = "Finish" Then
            Me.finish.Text = "&" + Me.finish.Text
        End If

        ' Runs after InitializeComponent because it reads the button positions set by the designer
        ' code.
        SwitchToTransparentVideoButton()

    End Sub 'New

    ''' <summary>
    ''' Backed by the shared InitializedFlag, so setting it on one wizard changes the value for all
    ''' wizards.
    ''' </summary>
    Friend Shared Property WizardCancelled() As Boolean
        Get
            Return InitializedFlag
        End Get
        Set(ByVal value As Boolean)
            InitializedFlag = value
        End Set
    End Property

    Friend Property ComponentData() As ComponentDefinition
        Get
            Return ComponentDef
        End Get
        Set(ByVal value As ComponentDefinition)
            ComponentDef = value
        End Set
    End Property

#Region "Help"
    '/ <summary>
    '/ Help Button
    '/ </summary>
    Friend WithEvents helpButton As System.Windows.Forms.Button
#End Region

    ''' <summary>
    ''' Hides the video button and moves each button one slot along the row: help takes the video
    ''' slot, cancel takes help's, finish takes cancel's, next takes finish's and back takes next's.
    ''' </summary>
    Private Sub SwitchToTransparentVideoButton()
        Me.video.Visible = False
        ' All old positions are read before any are assigned, because each assignment overwrites a
        ' location that a later button needs.
        Dim helpLocation As Point = Me.help.Location
        Dim cancelLocation As Point = Me.cancel.Location
        Dim finishLocation As Point = Me.finish.Location
        Dim nextLocation As Point = Me.next.Location
        Me.help.Location = Me.video.Location
        Me.cancel.Location = helpLocation
        Me.finish.Location = cancelLocation
        Me.next.Location = finishLocation
        Me.back.Location = nextLocation
    End Sub

    Protected Overrides Sub OnVideoClicked(ByVal e As EventArgs)
        ' Opens the video help under a fixed topic key instead of running the base behavior.
        HelpLauncher.OpenVideos("Video:ConfigurationWizard")
    End Sub

    Friend ReadOnly Property BreadCrumbForWizard() As Hashtable
        Get
            Return MyBase.BreadCrumbs
        End Get
    End Property

    'This function takes the collection of Substitution parameters from the children components

    Friend Function FindSubstitutionValue(ByVal collection As Hashtable, ByVal typeName As String) As String
        Dim substitutionValue As String

        ' Keys are matched on Type, ignoring case. The first match ends the loop, and because
        ' Hashtable order is unspecified, any one of several keys with the same type may be the
        ' one used.
        For Each key As TypeNameHashkey In collection.Keys
            If (StringUtils.InvariantUCase(key.Type).Equals(StringUtils.InvariantUCase(typeName))) Then
                Dim value As Object
                value = collection(key)


                ' A stored value is either a SubstitutionVariableInformation, whose
                ' SubstitutionValue is used, or a plain string, which is used as it is.
                If TypeOf value Is SubstitutionVariableInformation Then
                    Dim substitutionVariable As SubstitutionVariableInformation = CType(collection(key), SubstitutionVariableInformation)
                    substitutionValue = substitutionVariable.SubstitutionValue
                    Exit For
                Else
                    substitutionValue = CType(value, String)
                    Exit For
                End If
            End If
        Next

        ' Returns Nothing when no key matches the type name.
        Return substitutionValue
    End Function


    Private Function GetRegionString(ByVal regionString As String, ByVal regionName As String) As String
        Dim codeString As String
        Dim regionStartTag As String = ""
        Dim regionEndTag As String = ""
        ' Only C# and VB set tags; for any other language both tags stay empty.
        Select Case (AppInfoSettings.Current.GetCodeLanguageFromString)
            Case Management.CodeLanguage.CSharp
                regionStartTag = "#region"
                regionEndTag = "#endregion"

            Case Management.CodeLanguage.VB
                regionStartTag = "#Region"
                regionEndTag = "#End Region"
        End Select


        ' For example, in VB with the name Custom this gives a newline, #Region "Custom", a
        ' newline, the body, a newline, #End Region and a newline.
        codeString = Environment.NewLine + regionStartTag + " """ + regionName + """" + Environment.NewLine + regionString + Environment.NewLine + regionEndTag + Environment.NewLine

        Return codeString
    End Function

    Private Function GetConstructor(ByVal constructorName As String, ByVal constructorText As String) As String
        Dim constructor As New System.Text.StringBuilder()

        ' For any language other than C# or VB the builder stays empty and an empty string is
        ' returned.
        Select Case (AppInfoSettings.Current.GetCodeLanguageFromString)
            Case Management.CodeLanguage.CSharp
                constructor.Append(Environment.NewLine + "public " + constructorName + "()")
                ' The body is placed between the braces with no added line breaks, so the caller's
                ' text must supply its own.
                constructor.Append(Environment.NewLine + "{" + constructorText + "}")
            Case Management.CodeLanguage.VB
                constructor.Append(Environment.NewLine + "Public Sub " + constructorName + "()")

                ' End Sub is appended right after the body text, so the text should end with a
                ' line break.
                constructor.Append(Environment.NewLine + constructorText + "End Sub")
        End Select
        Return constructor.ToString
    End Function

    ''' <summary>
    ''' Shared because it uses no instance state; it can be run on a fragment list without building
    ''' a wizard.
    ''' </summary>
    Friend Shared Sub ApplySubstitutions(ByVal parameterSubsHash As Hashtable, ByVal generatedFileInfo As ArrayList, ByVal resourceDictionary As SortedList, Optional ByVal isEverything As Boolean = False)

        ' One TableAccessInfo is reused for every class-name lookup in this call.
        Dim resourceSubst As New TableAccessInfo()

        Dim defaultResourceDictionary As SortedList = resourceDictionary
        Dim substitutedReferencePath As String = ""
        Dim substitutionValue2 As String

        Dim currentFileCurrentReference As String

        ' This varible maps the table name to the table definition.
        ' It is used to cache the table object.
        Dim connectionToTableDefinitionMap As New Hashtable()

        Dim generatedFileInfoI As CodeFragment
        ' Each item's ContentParam is only read. The result goes to UpdatedCode, so running this again starts
        ' from the original template. With no parameters, UpdatedCode receives ContentParam unchanged.
        For Each generatedFileInfoI In generatedFileInfo
            currentFileCurrentReference = generatedFileInfoI.ContentParam

            If Not (parameterSubsHash Is Nothing) Then
                Dim key As TypeNameHashkey
                For Each key In parameterSubsHash.Keys

                    Dim substVariable As String

                    ' For a key named Customers the placeholder searched for is ${Customers}.
                    substVariable = "${" + key.Name + "}"

                    Dim substtitutionVariableInformation As SubstitutionVariableInformation = Nothing
                    ' Check if this is one of those user entered values that contains a substitution variable.

                    If TypeOf parameterSubsHash(key) Is SubstitutionVariableInformation Then
                        substtitutionVariableInformation = DirectCast(parameterSubsHash(key), SubstitutionVariableInformation)
                    End If


                    ' For a table parameter the ${Name} placeholder itself is later replaced with
                    ' the raw table name taken from SubstitutionValue.
                    If Not IsNothing(substtitutionVariableInformation) AndAlso substtitutionVariableInformation.SubstitutionType = "TableName" Then

                        substitutedReferencePath = substtitutionVariableInformation.SubstitutionValue
                        substitutionValue2 = substitutedReferencePath

                        ' The nested forms ${${Customers}ClassName} and
                        ' ${${Customers}RecordClassName} are replaced here, before the plain
                        ' ${Customers} replacement at the end of the loop; doing it the other way
                        ' round would leave text such as ${OrdersClassName} that no longer
                        ' matches.
                        Dim tableControllValue As String = String.Concat("${${", key.Name, "}ClassName}")

                        Dim tableRecordControllValue As String = String.Concat("${${", key.Name, "}RecordClassName}")

                        ' The case-insensitive presence check skips the class-name lookup when the
                        ' fragment does not use this placeholder.
                        If StringUtils.InvariantUCase(currentFileCurrentReference).IndexOf(StringUtils.InvariantUCase(tableControllValue)) >= 0 Then
                            currentFileCurrentReference = currentFileCurrentReference.Replace(tableControllValue, resourceSubst.GetTableAccessClassName(substitutedReferencePath, substtitutionVariableInformation.Connection))


                        End If

                        If StringUtils.InvariantUCase(currentFileCurrentReference).IndexOf(StringUtils.InvariantUCase(tableRecordControllValue)) >= 0 Then

                            currentFileCurrentReference = currentFileCurrentReference.Replace(tableRecordControllValue, resourceSubst.GetRecordClassName(substitutedReferencePath))


                        End If

                    ElseIf Not IsNothing(substtitutionVariableInformation) AndAlso substtitutionVariableInformation.SubstitutionType = "FieldName" Then

                        Dim tableDefinition As TableDefinition = Nothing
                        ' The cache lasts for one call and is keyed by table name alone, so later
                        ' parameters for the same table reuse the first definition whatever their
                        ' Connection is.
                        If connectionToTableDefinitionMap.ContainsKey(substtitutionVariableInformation.TableName) Then
                            tableDefinition = _
                             DirectCast(connectionToTableDefinitionMap(substtitutionVariableInformation.TableName), _
                                        TableDefinition)

                        Else
                            tableDefinition = ApplicationFunctions.GetBaseClassTableDefinition( _
                                substtitutionVariableInformation.TableName, _
                                substtitutionVariableInformation.Connection)
                            connectionToTableDefinitionMap.Add(substtitutionVariableInformation.TableName, _
                                                               tableDefinition)
                        End If

                        ' Substitute the fields
                        substitutionValue2 = DesignerContext.GetColumnFormatForTable(tableDefinition, substtitutionVariableInformation.SubstitutionValue)
                    Else 'This section handles all other substitution parameters, except the TableName and Fieldname

                        ' Any key name that contains TABLE, ignoring case, is converted to a table
                        ' name first; a name that contains both TABLE and FIELD is therefore
                        ' treated as a table.
                        If StringUtils.InvariantUCase(key.Name).IndexOf(StringUtils.InvariantUCase("TABLE")) >= 0 Then
                            substitutionValue2 = BaseClasses.Data.TableDefinition.GetVbName(CType(parameterSubsHash(key), String))

                        ElseIf StringUtils.InvariantUCase(key.Name).IndexOf(StringUtils.InvariantUCase("FIELD")) >= 0 Then
                            substitutionValue2 = BaseClasses.Data.BaseColumn.GetVbName(CType(parameterSubsHash(key), String))

                        ElseIf key.Type = "ResourceValue" Then

                            ' A ResourceValue key is reached only when its name contains neither
                            ' TABLE nor FIELD.
                            substitutionValue2 = CType(parameterSubsHash(key), String)
                            If Not IsNothing(defaultResourceDictionary) AndAlso defaultResourceDictionary.Contains(substitutionValue2) Then

                                ' With isEverything set, the resource key is inserted as it is
                                ' instead of as a lookup call.
                                If Not isEverything Then

                                    Dim objCallString As String = "Me"
                                    If (AppInfoSettings.Current.GetCodeLanguageFromString() = Management.CodeLanguage.CSharp) Then
                                        objCallString = "this"
                                    End If

                                    ' For example, the key Title in VB becomes
                                    ' Me.GetResourceValue("Title", "<app short name>"); in C# the
                                    ' receiver is this.
                                    substitutionValue2 = objCallString + ".GetResourceValue(""" + substitutionValue2 + """, """ + DesignerContext.GetApplicationShortName() + """)"
                                End If
                            Else

                                ' Text that is not a known resource is turned into a string
                                ' literal in the target language unless isEverything is set.
                                If Not isEverything Then
                                    Dim closeString As String = ""
                                    Dim openString As String = ""
                                    Dim quoteEscape As String = ""
                                    If (DesignerContext.GetCodeLanguage() = Management.CodeLanguage.VB) Then
                                        closeString = " & "
                                        openString = " vbCrLf "
                                        quoteEscape = """"""
                                    Else
                                        closeString = " + "
                                        openString = "System.Environment.NewLine"
                                        quoteEscape = "\"""
                                    End If
                                    ' Quotes are escaped before the wrapping quotes are added, so
                                    ' the outer quotes are not doubled.
                                    substitutionValue2 = substitutionValue2.Replace("""", quoteEscape)

                                    Dim replaceString As String = """" + closeString + openString + closeString + """"
                                    ' In VB, the text He said "hi" followed by a newline and bye
                                    ' becomes "He said ""hi""" & vbCrLf & "bye". Only full
                                    ' Environment.NewLine sequences are split; a lone line feed
                                    ' stays inside the literal.
                                    substitutionValue2 = substitutionValue2.Replace(Environment.NewLine, replaceString)
                                    substitutionValue2 = """" + substitutionValue2 + """"

                                End If
                            End If
                        Else

                            ' Any other parameter value is cast to String and inserted verbatim.
                            substitutionValue2 = CType(parameterSubsHash(key), String)
                        End If

                    End If

                    ' Replace is case-sensitive and replaces every occurrence. Because keys come
                    ' in Hashtable order, a value that itself contains another ${...} placeholder
                    ' is replaced only if that key comes later.
                    currentFileCurrentReference = currentFileCurrentReference.Replace(substVariable, substitutionValue2)

                Next
            End If
            ' Every fragment gets UpdatedCode, even one with no placeholders.
            generatedFileInfoI.UpdatedCode = currentFileCurrentReference

        Next

    End Sub

    ''' <summary>
    ''' This message is shown when we cannot find the insertion point sentinel
    ''' text in the file for inserting the new code.
    ''' </summary>
    ''' <param name="sentinelText">Sentinel text indicating the insertion point</param>
    Private Sub ReportWarning(ByVal sentinelText As String)
        ' Shows the missing sentinel text on its own line so that the user can see which marker
        ' was expected.
        MessageBox.Show("Unable to find insertion point sentinel text:" + Environment.NewLine + _
                        sentinelText, "CodeCustomization Not Inserted", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Return the starting index of the sentinel text searched for.
    ''' If the sentinel text is not found 
    ''' then it shows a warning message and returns -1.
    ''' </summary>
    Private Function GetStartIndexOfSentinelText(ByVal fileContents As String, ByVal searchText As String, ByVal startIndex As Integer) As Integer
        Dim index As Integer

        ' A startIndex past the end of fileContents makes IndexOf throw instead of returning -1.
        index = fileContents.IndexOf(searchText, startIndex)

        ' Callers must check for -1; the warning has already been shown by the time it is
        ' returned.
        If index = -1 Then
            ReportWarning(searchText)
            Return -1
        End If
        Return index
    End Function

    Private Sub helpButton_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles helpButton.Click
        ' The help topic is keyed by the upper-cased name of the current step, so each step can
        ' have its own page.
        HelpLauncher.ShowHelpTopic(Me.CurrentStep, StringUtils.InvariantUCase(Me.CurrentStep.Name))
    End Sub

End Class
End Namespace
