' Runs the add-panel wizard as three chained steps: introduction, panel selection and finish. The
' constructor stores the project tree, component definition, selected panel and insert position,
' then registers and links the steps before opening the introduction step. The read-only
' properties hand those stored values back out, and ValidateInternal checks the steps in wizard
' order, stopping at the first that cancels. BreadCrumbTable is created with the wizard and can be
' replaced through BreadCrumbHash.
Option Strict Off
Option Explicit On
Imports GalvaVik.DesignerUI.Main
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer
Imports System.Collections
Imports System.IO

Namespace DesignerUI

Partial Friend Class AddPanelWizard
    Inherits TSWizards.BaseWizard

#Region " Windows Form Designer generated code "
    Friend Sub New(ByVal curTreeView As ProjectTreeView, ByVal CompDef As ComponentDefinition, ByVal selectedpnl As String, ByVal insertPanel As AddPanelWizardDialog.InsertPanelPosition)
        MyBase.New()

        PanelTreeView = curTreeView
        ComponentDef = CompDef
        Me.SelectedPanel = selectedpnl
        Me.InsertPositionValue = insertPanel
        ' With no selected panel there is nothing to insert above or below, so the position
        ' becomes None whatever was passed in.
        If SelectedPanel Is Nothing Then
            InsertPositionValue = AddPanelWizardDialog.InsertPanelPosition.None
        End If

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        InitializeSteps()

        ' The introduction step only exists once InitializeSteps has registered it, so this jump
        ' must come after that call.
        JumpToStep(IntroductionStepName)
    End Sub

#End Region

#Region "Controller Members:"
    Friend Const IntroductionStepName As String = "AddPanelIntroductionStep"
    Friend Const SelectionStepName As String = "AddPanelSelectionStep"
    Friend Const FinishStepName As String = "AddPanelFinishStep"

    Friend IntroductionStep As AddPanelIntroductionStep
    Friend SelectionStep As AddPanelSelectionStep
    Friend FinishStep As AddPanelFinishStep

    Friend Const SelectFilePrompt As String = "Select the file"
    Friend Const ShowTableCaption As String = "Show Table"

    Friend ComponentDef As ComponentDefinition = Nothing
    Friend PanelTreeView As ProjectTreeView = Nothing
    Friend SelectedPanel As String
    Friend InsertPositionValue As AddPanelWizardDialog.InsertPanelPosition
    ''' <summary>
    ''' Created with the wizard, so BreadCrumbHash returns a table even if it is never set.
    ''' </summary>
    Friend BreadCrumbTable As Hashtable = New Hashtable()

    Private ReadOnly Property CurrentTreeView() As ProjectTreeView
        Get
            Return PanelTreeView
        End Get
    End Property

    Friend Property BreadCrumbHash() As Hashtable
        Get
            Return BreadCrumbTable
        End Get
        Set(ByVal value As Hashtable)
            BreadCrumbTable = value
        End Set
    End Property

    Friend ReadOnly Property SelectedPanelName() As String
        Get
            Return SelectedPanel
        End Get
    End Property

    Friend ReadOnly Property InsertPosition() As AddPanelWizardDialog.InsertPanelPosition
        Get
            Return InsertPositionValue
        End Get
    End Property

    ''' <summary>
    ''' Reads the base wizard's BreadCrumbs, not BreadCrumbTable.
    ''' </summary>
    Friend ReadOnly Property WizardBreadCrumbs() As Hashtable
        Get
            Return Me.BreadCrumbs
        End Get
    End Property

    ''' <summary>
    ''' Returns the first subfolder that is neither standard nor reserved, in the order
    ''' Directory.GetDirectories lists them. For example, if the folder holds "X" (standard) and "Y"
    ''' (neither), the result is the path to "Y". A missing folder, or one with no such subfolder,
    ''' falls back to the Pages folder under the application directory.
    ''' </summary>
    Private Shared Function GetSampleTemplatesDirectory(ByVal databaseDirectory As String) As String
        ' Returns directory that contains the list of sample templates,
        ' among which user can select the one that is relevant for their
        ' database.
        If Directory.Exists(databaseDirectory) Then
            Dim subDirectoryPath As String
            Dim directoryList() As String
            directoryList = Directory.GetDirectories(databaseDirectory)
            For Each subDirectoryPath In directoryList
                If Not DesignerContext.IsStandardFolder(subDirectoryPath, True) AndAlso Not DesignerContext.IsReservedFolder(subDirectoryPath, True) Then
                    Return subDirectoryPath
                End If
            Next
        End If

        Return (SharedUtils.GetApplicationDirectory() & "\Pages")
    End Function

    ''' <summary>
    ''' The same CancelEventArgs goes to every step, so the first step that sets Cancel is shown and
    ''' the steps after it are not validated.
    ''' </summary>
    Private Sub ValidateInternal(ByRef e As System.ComponentModel.CancelEventArgs)
        Dim curStep As AddPanelBaseStep
        ' HACK: We need to validate all the sub steps under the new page type pane
        For Each curStep In New AddPanelBaseStep() {Me.IntroductionStep, Me.SelectionStep, Me.FinishStep}
            curStep.OnValidateStep(e)
            If e.Cancel Then
                Me.JumpToStep(CType(curStep, TSWizards.BaseStep))
                ' Breaking here so that we do not scroll all the way up the list
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the three steps in wizard order, each pointing on to the next and back to the one
    ''' before.
    ''' </summary>
    Private Sub InitializeSteps()
        IntroductionStep = New AddPanelIntroductionStep()
        SelectionStep = New AddPanelSelectionStep()
        FinishStep = New AddPanelFinishStep()

        Dim names() As String = {IntroductionStepName, SelectionStepName, FinishStepName}
        Dim labels() As String = {"Introduction", "Panel", "Finish"}
        Dim wizardSteps() As AddPanelBaseStep = {IntroductionStep, SelectionStep, FinishStep}

        ' For i = 1 this links Selection back to Introduction and Introduction on to Selection;
        ' for i = 2 it links Finish and Selection the same way. Introduction gets no previous step
        ' and Finish gets no next step.
        For i As Integer = 0 To wizardSteps.Length - 1
            AddStep(names(i), wizardSteps(i), Nothing, Nothing, labels(i), True)
            If i > 0 Then
                wizardSteps(i).PreviousStep = names(i - 1)
                wizardSteps(i - 1).NextStep = names(i)
            End If
        Next
    End Sub

    Private Sub helpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpButtonControl.Click
        ' The help topic is opened with the step currently on screen.
        HelpLauncher.ShowHelpTopic(Me.CurrentStep, "NEWPAGE")
    End Sub

#End Region

    ''' <summary>
    ''' Builds "key,value;" for each entry; for example {A: 1} gives "A,1;". The order follows the
    ''' Hashtable's key enumeration, not insertion order, and a Nothing table gives an empty string.
    ''' </summary>
    Private Function GetHashTableText(ByVal hash As Hashtable) As String
        Dim attHashText As String = ""
        If hash Is Nothing Then
            Return attHashText
        End If
        Dim key As Object
        For Each key In hash.Keys
            attHashText = attHashText & key.ToString() & "," & hash.Item(key).ToString() & ";"
        Next
        Return attHashText
    End Function

End Class


End Namespace
