' Hosts the five-step new-page wizard and holds the values its steps read and write: the project,
' the source and target paths, the source page, the properties, the page name parts and the flags.
' InitializeSteps builds the steps once at construction and chains them in order by name.
' ValidateSteps runs each step's check in that same order and stops at the first failure, showing
' that step. A helper picks a starting folder for a save dialog and falls back to the
' application's Pages folder.
Imports GalvaVik.Designer
Imports TSWizards

Namespace DesignerUI
  Partial Friend Class PageCreationWizard

    ''' <summary>
    ''' These are the keys under which InitializeSteps registers each step, and PreviousStep and
    ''' NextStep refer to other steps by these strings.
    ''' </summary>
    Friend Const IntroductionStepName As String = "PageCreationIntroductionStep"
    Friend Const SelectionStepName As String = "PageCreationSelectionStep"
    Friend Const LocationStepName As String = "PageCreationLocationStep"
    Friend Const OptionsStepName As String = "PageCreationOptionsStep"
    Friend Const FinishStepName As String = "PageCreationFinishStep"

    Friend IntroductionStep As PanelWizardStep2
    Friend SelectionStep As PageCreationForm
    Friend LocationStep As PageFolderSettingsControl
    Friend OptionsStep As PropertyPageEditor
    Friend FinishStep As PageFinishStep

    Friend Const SelectFilePrompt As String = "Select the file"

#Region "Member Variables"

    Friend ProjectName As String = ""
    Friend SourcePath As String = ""
    Friend TargetPath As String = ""
    Friend SourcePage As PageDefinition
    Friend Properties As PropertyTable
    Friend PageName As String = ""
    Friend PagePrefix As String = ""
    Friend PageSuffix As String = ""
    Friend IsNewPage As Boolean = True
    Friend IsValid As Boolean = True
    ''' <summary>
    ''' These two are Shared, so they keep their values across every wizard instance in the process,
    ''' unlike the fields above, which start fresh for each wizard.
    ''' </summary>
    Friend Shared PageCounter As Integer = 0
    Friend Shared LastPageName As String = ""

#End Region

    Friend Sub New()
      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call
      InitializeSteps()

    End Sub

#Region "Page Wizard properties which can be accessed from the Steps "

    ''' <summary>
    ''' These properties only wrap the fields above with no checks, so a step may use either the
    ''' property or the field.
    ''' </summary>
    Friend Property CurrentProjectName() As String
      Get
        Return ProjectName
      End Get
      Set(ByVal Value As String)
        ProjectName = Value
      End Set
    End Property

    Friend Property CurrentSourcePath() As String
      Get
        Return SourcePath
      End Get
      Set(ByVal Value As String)
        SourcePath = Value
      End Set
    End Property

    Friend Property CurrentTargetPath() As String
      Get
        Return TargetPath
      End Get
      Set(ByVal Value As String)
        TargetPath = Value
      End Set
    End Property

    Friend Property CurrentSourcePage() As PageDefinition
      Get
        Return SourcePage
      End Get
      Set(ByVal Value As PageDefinition)
        SourcePage = Value
      End Set
    End Property

    Friend Property CurrentProperties() As PropertyTable
      Get
        Return Properties
      End Get
      Set(ByVal Value As PropertyTable)
        Properties = Value
      End Set
    End Property

    Friend Property CurrentPageName() As String
      Get
        Return PageName
      End Get
      Set(ByVal Value As String)
        PageName = Value
      End Set
    End Property

    Friend Property CurrentPagePrefix() As String
      Get
        Return PagePrefix
      End Get
      Set(ByVal Value As String)
        PagePrefix = Value
      End Set
    End Property

    Friend Property CurrentPageSuffix() As String
      Get
        Return PageSuffix
      End Get
      Set(ByVal Value As String)
        PageSuffix = Value
      End Set
    End Property

    Friend Property CreatesNewPage() As Boolean
      Get
        Return IsNewPage
      End Get
      Set(ByVal Value As Boolean)
        IsNewPage = Value
      End Set
    End Property

    Friend Property StepsValid() As Boolean
      Get
        Return IsValid
      End Get
      Set(ByVal Value As Boolean)
        IsValid = Value
      End Set
    End Property

#End Region

#Region "UI History related variables"

    Friend ReadOnly Property mapping_OptionsStepDescription() As Hashtable
      Get
        Return BreadCrumbs
      End Get

    End Property

#End Region

#Region "General Utility Functions"

    Private Shared Function GetInitialDirectoryForSaveFileDialog(ByVal initialDirectory As String) As String

      If IO.Directory.Exists(initialDirectory) Then

        ' if we have a directory, find a subdirectory which is neither a standard nor a reserved folder :
        Dim subDir As String
        ' The first subdirectory that is neither standard nor reserved wins. The order is whatever
        ' Directory.GetDirectories returns, so when there are several candidates the pick is not
        ' made by name.
        For Each subDir In IO.Directory.GetDirectories(initialDirectory)
          If DesignerContext.IsStandardFolder(subDir, True) = False AndAlso DesignerContext.IsReservedFolder(subDir, True) = False Then
            Return subDir
          End If
        Next

      End If

      ' otherwise, return the app\pages directory :
      Return SharedUtils.GetApplicationDirectory() & "\Pages"

    End Function

#End Region

#Region "Validate, Initialize and Update DataBindings"

    Private Sub ValidateSteps(ByRef e As System.ComponentModel.CancelEventArgs)

      Dim wizardStep As PageCreationBaseStep

      Dim wizardSteps() As PageCreationBaseStep = {IntroductionStep, SelectionStep, LocationStep, OptionsStep, FinishStep}


      For Each wizardStep In wizardSteps

        wizardStep.OnValidateStep(e)
        ' All five steps share one CancelEventArgs. Once a step sets Cancel, that step is shown
        ' and the remaining steps are left unchecked.
        If e.Cancel Then
          JumpToStep(wizardStep)
          Exit For
        End If

      Next

    End Sub

#End Region

    ''' <summary>
    ''' Adds the five steps in wizard order, each pointing back at the one before it and the one
    ''' before pointing on to it.
    ''' </summary>
    Private Sub InitializeSteps()
      IntroductionStep = New PanelWizardStep2()
      SelectionStep = New PageCreationForm()
      LocationStep = New PageFolderSettingsControl()
      OptionsStep = New PropertyPageEditor()
      FinishStep = New PageFinishStep()

      ' The three arrays are parallel and must keep the same length and order, since index i picks
      ' a step, its key and its breadcrumb label together.
      Dim names() As String = {IntroductionStepName, SelectionStepName, LocationStepName, OptionsStepName, FinishStepName}
      Dim labels() As String = {"Introduction", "Page", "Location", "Options", "Finish"}
      Dim wizardSteps() As PageCreationBaseStep = {IntroductionStep, SelectionStep, LocationStep, OptionsStep, FinishStep}

      For i As Integer = 0 To wizardSteps.Length - 1
        AddStep(names(i), wizardSteps(i), Nothing, Nothing, labels(i), True)
        ' For example, at i = 1 SelectionStep gets IntroductionStepName as its previous step and
        ' IntroductionStep gets SelectionStepName as its next. The first step's PreviousStep and
        ' the last step's NextStep are never set here.
        If i > 0 Then
          wizardSteps(i).PreviousStep = names(i - 1)
          wizardSteps(i - 1).NextStep = names(i)
        End If
      Next
    End Sub

#Region "Control Events"

    Private Sub cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpButtonControl.Click

      ' Every step opens the same NEWPAGE topic, and CurrentStep is passed along with it.
      HelpLauncher.ShowHelpTopic(CurrentStep, "NEWPAGE")

    End Sub

#End Region

  End Class
End Namespace
