' Supplies the code customization wizard's fixed strings, shared state and code-generation
' helpers. The fixed strings include step names, VB and C# class markers, folder names and
' constructor openings. The constructor attaches LoadWizardSteps to LoadSteps, and the Back and
' Next overrides refresh the display after the base wizard has changed steps. The helpers pick C#
' or VB syntax and file extensions from AppInfoSettings.Current, build code-file paths under the
' directories that DesignerContext reports, and find insertion sentinels in text. A missing
' sentinel is reported to the user in a message box and returned to the caller as -1.
Option Strict On
Option Explicit On


Imports BaseClasses
Imports BaseClasses.Data
Imports BaseClasses.Utils

Imports System.Text

Imports GalvaVik.Designer
Imports GalvaVik.Designer.AppInfoSettings
Imports System.Drawing

Namespace DesignerUI
Partial Friend Class CustomizationWizard
    Inherits TSWizards.BaseWizard


#Region "Constants"


    ''' <summary>
    ''' These must match the names the steps are registered under, and the layout code sets
    ''' FirstStepName to the value of IntroductionStepName, so the wizard opens on the introduction
    ''' step.
    ''' </summary>
    Friend Const IntroductionStepName As String = "CustomizationIntroductionStep"
    Friend Const SelectionStepName As String = "CustomizationSelectionStep"
    Friend Const ParameterSubstitutionStepName As String = "CustomizationParameterSubstitutionStep"
    Friend Const FinishStepName As String = "CustomizationFinishStep"

    Friend Const SelectFilePrompt As String = "Select the file"
    Friend Const SelectTheTextPrefix As String = "Select the "
    Friend Const PublicClassKeyword As String = "Public Class"
    ''' <summary>
    ''' The CRLF prefix means a text search matches the keyword only where a line break directly
    ''' precedes it, not where it follows other text on the same line.
    ''' </summary>
    Friend Const PublicClassWithNewline As String = vbCrLf & "Public Class"
    Friend Const EndClassKeyword As String = "End Class"
    Friend Const CustomRecordControlDeclaration As String = "Public Class CustomRecordControl"
    Friend Const CustomTableControlDeclaration As String = "Public Class CustomTableControl"
    Friend Const OpenBrace As String = "{"
    Friend Const CloseBrace As String = "}"
    Friend Const PublicClassLowerKeyword As String = "public class"
    Friend Const PublicClassLowerWithNewline As String = vbCrLf & "public class"
    Friend Const EndClassComment As String = "} // End class"
    Friend Const CustomRecordControlClassLower As String = "public class CustomRecordControl"
    Friend Const CustomTableControlClassLower As String = "public class CustomTableControl"
    Friend Const PublicKeyword As String = "public"
    Friend Const PublicWithSpace As String = "public "
    Friend Const EmptyParentheses As String = "()"
    Friend Const IndentFourSpaces As String = "    "
    ''' <summary>
    ''' Each opening ends with an eight-space-indented brace and a line break, so body lines can be
    ''' appended directly after it.
    ''' </summary>
    Friend Const TableControlConstructorBody As String = "public CustomTableControl()" & vbCrLf & "        {" & vbCrLf
    Friend Const RecordControlConstructorBody As String = "public CustomRecordControl()" & vbCrLf & "        {" & vbCrLf
    Friend Const SafeFolderName As String = "safe"
    Friend Const AscxExtension As String = "ascx"
    Friend Const AspxExtension As String = "aspx"
    Friend Const PagesFolderName As String = "Pages"
    Friend Const DataAccessLayerName As String = "Data Access Layer"
    Friend Const BusinessLayerName As String = "Business Layer"
    Friend Const PagePrefix As String = "P_"
    Friend Const SignInControlFileBase As String = "SignIn_Control"
    Friend Const SignInControlName As String = "SignInControl"
    Friend Const SignInControlFileName As String = "SignIn_Control.ascx"
    Friend Const BaseApplicationPageName As String = "BaseApplicationPage"
    Friend Const BaseApplicationPageTypeName As String = "BaseApplicationPage"
    Friend Const NotYetLinkedTableSuffix As String = "_Not_Yet_Linked_Table"

#End Region

#Region "Variables"


    ' reference to steps       
    Friend IntroductionStepRef As OnlineHelpPanel ' CustomizationIntroductionStep
    Friend SelectionStepRef As CodeCustomizationWizardForm ' CustomizationSelectionStep
    Friend FinishStepRef As FinishStep2 ' CustomizationFinishStep
    Friend ParameterStepRef As SubstitutionEditorControl

    Friend IsDirty As Boolean
    Friend CurrentStepIndex As Integer
    Friend StepTab As Crownwood.DotNetMagic.Controls.TabPage

    Friend CurrentStepTitleText As String

    ''' <summary>
    ''' ShowWaitCursor saves the cursor here and RestoreCursor puts it back; calling RestoreCursor
    ''' without a prior ShowWaitCursor assigns Nothing.
    ''' </summary>
    Friend PreviousCursor As System.Windows.Forms.Cursor = Nothing

    ''' <summary>
    ''' Shared, so every wizard instance in the process reads and writes the same flag through
    ''' IsCustomizing.
    ''' </summary>
    Friend Shared _customizingFlag As Boolean = False

#End Region

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The handler is attached in the constructor, so it is in place before the base wizard
        ' raises LoadSteps.
        AddHandler Me.LoadSteps, AddressOf Me.LoadWizardSteps
        ' The ampersand makes F the button's access key; the caption is changed only when it is
        ' still exactly "Finish", so any other caption is left as it is.
        If Me.finish.Text = "Finish" Then
            Me.finish.Text = "&Finish"
        End If
    End Sub

    Friend Shared Property IsCustomizing() As Boolean
        Get
            Return _customizingFlag
        End Get
        Set(ByVal value As Boolean)
            _customizingFlag = value
        End Set
    End Property

    Friend ReadOnly Property StepBreadCrumbs() As System.Collections.Hashtable
        Get
            Return BreadCrumbs
        End Get
    End Property

    Friend Property CurrentStepTitle() As String
        Get
            Return CurrentStepTitleText
        End Get
        Set(ByVal value As String)
            CurrentStepTitleText = value
        End Set
    End Property

    ''' <summary>
    ''' The base class moves to the previous step first, so UpdateStepDisplay works from the new
    ''' current step.
    ''' </summary>
    Protected Overrides Sub OnBackClicked(ByVal e As System.EventArgs)
        MyBase.OnBackClicked(e)
        Me.UpdateStepDisplay()
    End Sub

    ''' <summary>
    ''' Same order as OnBackClicked: the step changes first, then the display is refreshed.
    ''' </summary>
    Protected Overrides Sub OnNextClicked(ByVal e As System.EventArgs)
        MyBase.OnNextClicked(e)
        Me.UpdateStepDisplay()
    End Sub

    ''' <summary>
    ''' Pair each call with RestoreCursor; a second call before restoring saves the wait cursor over
    ''' PreviousCursor, and the original cursor is lost.
    ''' </summary>
    Private Sub ShowWaitCursor()
        PreviousCursor = Me.Cursor
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub

    Private Sub RestoreCursor()
        Me.Cursor = PreviousCursor
    End Sub

    Private Function GetEmptyObject() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' Directive spelling follows the code language, and for a language other than C# or VB both
    ''' tags stay empty. Example: code "x = 1" with region name "Init" in VB gives CRLF, #Region
    ''' "Init", CRLF, x = 1, CRLF, #End Region, CRLF.
    ''' </summary>
    Private Function WrapInRegion(ByVal code As String, ByVal regionName As String) As String
        Dim endTag As String
        Dim startTag As String = ""
        endTag = ""
        Select Case AppInfoSettings.Current.GetCodeLanguageFromString()
            Case System.Management.CodeLanguage.CSharp
                startTag = "#region"
                endTag = "#endregion"
            Case System.Management.CodeLanguage.VB
                startTag = "#Region"
                endTag = "#End Region"
        End Select
        ' IsNothing is tested first so that Trim is never called on Nothing; a name that is blank
        ' or all spaces also gets the default.
        If IsNothing(regionName) OrElse regionName.Trim().Length = 0 Then
            regionName = "Code Customization"
        End If
        Return vbCrLf & startTag & " """ & regionName & """" & vbCrLf & code & vbCrLf & endTag & vbCrLf
    End Function

    ''' <summary>
    ''' Returns the path DesignerContext resolves for controlPath, taken from the page-controls
    ''' location when isPage is True and from the target-controls location otherwise; no file
    ''' content is read.
    ''' </summary>
    Friend Shared Function ReadTemplate(ByVal controlPath As String, ByVal isPage As Boolean) As String
        Dim result As String = ""
        If isPage Then
            result = DesignerContext.GetPageControlsPath(controlPath)
        Else
            result = DesignerContext.GetTargetControlsPath(controlPath)
        End If
        Return result
    End Function

    Private Function UsesFrameworkTwo() As Boolean
        Return DesignerContext.IsFrameworkVersionTwo()
    End Function

    ''' <summary>
    ''' The body is inserted exactly as given. C# puts it between braces with no added line breaks,
    ''' and VB puts it between the Sub line and End Sub, so the body must bring its own line breaks.
    ''' Example: C# with name Foo and body "x();" gives CRLF, public Foo(), CRLF, {x();}. A language
    ''' that is neither C# nor VB yields an empty string.
    ''' </summary>
    Private Function BuildConstructor(ByVal name As String, ByVal body As String) As String
        Dim builder As New StringBuilder()
        Select Case AppInfoSettings.Current.GetCodeLanguageFromString()
            Case System.Management.CodeLanguage.CSharp
                builder.Append(vbCrLf & "public " & name & "()")
                builder.Append(vbCrLf & "{" & body & "}")
            Case System.Management.CodeLanguage.VB
                builder.Append(vbCrLf & "Public Sub " & name & "()")
                builder.Append(vbCrLf & body & "End Sub")
        End Select
        Return builder.ToString()
    End Function

    Private Function GetBaseCodeFilePath(ByVal fileName As String) As String
        ' In VB, Nothing compares equal to "", so a Nothing name also returns "" rather than a
        ' bare directory path.
        If fileName = "" Then
            Return ""
        End If
        Dim baseDir As String = DesignerContext.GetBaseDirectory()
        Dim extension As String = ""
        Select Case AppInfoSettings.Current.GetCodeLanguageFromString()
            Case System.Management.CodeLanguage.CSharp
                extension &= ".cs"
            Case System.Management.CodeLanguage.VB
                extension &= ".vb"
        End Select
        ' Example: "Page1" in a C# project becomes baseDir\Page1.cs; with neither language
        ' selected, no extension is added.
        Return baseDir & "\" & fileName & extension
    End Function

    ''' <summary>
    ''' Same rules as GetBaseCodeFilePath, but rooted in the template directory.
    ''' </summary>
    Private Function GetTemplateCodeFilePath(ByVal fileName As String) As String
        If fileName = "" Then
            Return ""
        End If
        Dim templateDir As String = DesignerContext.GetTemplateDirectory()
        Dim extension As String = ""
        Select Case AppInfoSettings.Current.GetCodeLanguageFromString()
            Case System.Management.CodeLanguage.CSharp
                extension &= ".cs"
            Case System.Management.CodeLanguage.VB
                extension &= ".vb"
        End Select
        Return templateDir & "\" & fileName & extension
    End Function

    ''' <summary>
    ''' Builds the same path as GetTemplateCodeFilePath for every input.
    ''' </summary>
    Private Function GetCustomCodeFilePath(ByVal fileName As String) As String
        If fileName = "" Then
            Return ""
        End If
        Dim templateDir As String = DesignerContext.GetTemplateDirectory()
        Dim extension As String = ""
        Select Case AppInfoSettings.Current.GetCodeLanguageFromString()
            Case System.Management.CodeLanguage.CSharp
                extension &= ".cs"
            Case System.Management.CodeLanguage.VB
                extension &= ".vb"
        End Select
        Return templateDir & "\" & fileName & extension
    End Function

    ''' <summary>
    ''' Case-insensitive containment test rather than a prefix test: the path counts as long as the
    ''' base or template directory appears anywhere in it. Example: C:\App\Pages\x.aspx matches a
    ''' base directory of C:\App.
    ''' </summary>
    Private Shared Function IsInApplicationDirectory(ByVal filePath As String) As Boolean
        Dim templateDir As String
        Dim result As Boolean
        Dim baseDir As String = ""
        templateDir = ""
        baseDir = DesignerContext.GetBaseDirectory()
        templateDir = DesignerContext.GetTemplateDirectory()
        result = False
        If StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(baseDir)) >= 0 OrElse StringUtils.InvariantUCase(filePath).IndexOf(StringUtils.InvariantUCase(templateDir)) >= 0 Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Fetches the loader cached under "primary" on every call and asks it for the named table.
    ''' </summary>
    Friend Shared Function GetPrimaryTableDefinition(ByVal tableName As String) As TableDefinition
        Dim result As TableDefinition
        Dim loader As TableDefinitionLoader = DesignerCache.GetTableLoader("primary")
        result = loader.GetTableDefinition(tableName)
        Return result
    End Function

    Private Sub ShowSentinelNotFound(ByVal sentinel As String)
        System.Windows.Forms.MessageBox.Show("Unable to find insertion point sentinel text:" & vbCrLf & sentinel, "Customization Not Inserted", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Returns -1 only after showing the warning box, so callers just test for -1. Passing
    ''' startIndex lets repeated searches skip past an earlier match. This IndexOf overload compares
    ''' using the current culture.
    ''' </summary>
    Private Function FindSentinel(ByVal text As String, ByVal sentinel As String, ByVal startIndex As Integer) As Integer
        Dim index As Integer = text.IndexOf(sentinel, startIndex)
        If index = -1 Then
            Me.ShowSentinelNotFound(sentinel)
            Return -1
        End If
        Return index
    End Function

    Private Sub helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpButton.Click
        ' The help topic key is the current step's name, upper-cased using the invariant culture.
        HelpLauncher.ShowHelpTopic(CurrentStep, StringUtils.InvariantUCase(CurrentStep.Name))
    End Sub

    ''' <summary>
    ''' The base OnVideoClicked is not called; a fixed video topic replaces it.
    ''' </summary>
    Protected Overrides Sub OnVideoClicked(ByVal e As System.EventArgs)
        HelpLauncher.OpenVideos("Video:CodeCustomization")
    End Sub

    Friend Enum CSharpConstructorType As Integer
        Page = 0
        TableControl = 1
        RecordControl = 2
    End Enum

End Class
End Namespace
