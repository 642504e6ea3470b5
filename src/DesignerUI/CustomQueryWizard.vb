' Implements a four-step wizard for building or editing a custom query, with steps for the
' database server, the tables, the fields and a where clause. The constructor subscribes
' OnLoadSteps to LoadSteps and records the requested starting step and the query name in the
' shared PageBuilderWizardDialog.Instance. OnLoadSteps creates each missing step and links the new
' steps into a chain by name, marking the last one as the finish step. When Finish is clicked, the
' steps are validated in chain order. If all pass, the definitions, connection and query are saved
' in a fixed sequence. JumpToSelectedStep uses the stored starting name to open the wizard on the
' step the caller asked for.
#Region "Imports statements"

Option Strict On

Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports BaseClasses
Imports BaseClasses.Utils

Imports GalvaVik.DesignerUI.Main
Imports Microsoft.ApplicationBlocks.ExceptionManagement

#End Region

Namespace DesignerUI

    Partial Public Class CustomQueryWizard
        Inherits PageBuilderBaseWizard

#Region "Constructor"

        ''' <summary>
        ''' InitializeComponent has to run before the finish-caption check and HideVideoButton,
        ''' because both touch controls that the designer code creates.
        ''' </summary>
        Public Sub New(ByVal isEditMode As Boolean, ByVal startingStepName As String, ByVal qryName As String)
            ' This call is required by the Windows Form Designer.
            MyBase.New(isEditMode, Nothing)
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call
            Me.FirstStepName = Me.DatabaseServerStepName

            ' No steps are built here; they are created only when the base raises LoadSteps.
            AddHandler LoadSteps, AddressOf Me.OnLoadSteps

            ' JumpToSelectedStep reads this value, so the wizard opens on the step the caller asked for.
            _startingStepName = startingStepName

            'We save current object to help when user jump to fields step.
            PageBuilderWizardDialog.Instance.QueryName = qryName

            ' The accelerator is added only when the caption is exactly "Finish", so any other
            ' caption, including one that already has a mnemonic, is left unchanged.
            If finish.Text = "Finish" Then
                finish.Text = "&Finish"
            End If

            HideVideoButton()

        End Sub

        ''' <summary>
        ''' Hides the video button and shifts each remaining button one slot toward it, closing the
        ''' gap. Help takes video's spot, cancel takes help's, finish takes cancel's, next takes
        ''' finish's, and back takes next's.
        ''' </summary>
        Private Sub HideVideoButton()
            video.Visible = False
            Dim videoPt As Point = video.Location
            Dim helpPt As Point = help.Location
            Dim cancelPt As Point = cancel.Location
            Dim finishPt As Point = finish.Location
            Dim nextPt As Point = [next].Location
            Dim backPt As Point = back.Location

            ' All locations are read before any move, so each button gets its neighbour's original
            ' position rather than one that has already been shifted.
            help.Location = video.Location
            cancel.Location = helpPt
            finish.Location = cancelPt
            [next].Location = finishPt
            back.Location = nextPt

        End Sub

#End Region

#Region "Steps, Wizard Load, Complete Handlers"
        ''' <summary>
        ''' A step is built only while its field is Nothing, so a repeated LoadSteps adds no
        ''' duplicates. lastStep and lastStepTitle carry the link from one new step to the next:
        ''' each new step's PreviousStep is the prior step's name, and the prior step's NextStep
        ''' becomes the new step's name. With all four fields Nothing, the chain is DatabaseServer,
        ''' Tables, Fields, Query, and Query ends up with NextStep "" and IsFinish True.
        ''' </summary>
        Public Sub OnLoadSteps(ByVal sender As Object, ByVal e As EventArgs)
            Dim themeSelectionIcon As Image = MainForm.LoadImageResource("ThemeSelection.gif")
            Dim themeSelectionDisabledIcon As Image = MainForm.LoadImageResource("ThemeSelectionDisabled.gif")

            Dim databaseSelectionIcon As Image = MainForm.LoadImageResource("DatabaseSelection.gif")
            Dim databaseSelectionDisabledIcon As Image = MainForm.LoadImageResource("DatabaseSelectionDisabled.gif")

            Dim tableSelectionIcon As Image = MainForm.LoadImageResource("TableSelection.gif")
            Dim tableSelectionDisabledIcon As Image = MainForm.LoadImageResource("TableSelectionDisabled.gif")

            Dim fieldsIcon As Image = MainForm.LoadImageResource("fields.gif")
            Dim fieldsDisabledIcon As Image = MainForm.LoadImageResource("fieldsDisabled.gif")

            Dim queryIcon As Image = MainForm.LoadImageResource("panelwizard_query.png")
            Dim queryDisabledIcon As Image = MainForm.LoadImageResource("panelwizard_queryDisabled.jpg")

            ' The edit-mode flag is passed as the last AddStep argument to every step, and it also
            ' decides whether EnableAllSteps runs at the end.
            Dim allowUserSelection As Boolean = Me.IsEditMode

            ' On the shared dialog, Enter now acts as Next and Escape acts as Cancel.
            PageBuilderWizardDialog.Instance.AcceptButton = CType([next], IButtonControl)
            PageBuilderWizardDialog.Instance.CancelButton = CType(cancel, IButtonControl)

            Dim lastStepTitle As String = ""
            Dim lastStep As PageBuilderBaseWizardStep = Nothing

            If _databaseServerStep Is Nothing Then
                _databaseServerStep = New PageBuilderDatabaseServerStep()
                Me.AddStep(DatabaseServerStepName, _databaseServerStep, databaseSelectionIcon, databaseSelectionDisabledIcon, "Database Server", allowUserSelection)

                If Not IsNothing(lastStep) Then lastStep.NextStep = DatabaseServerStepName
                _databaseServerStep.PreviousStep = lastStepTitle

                lastStepTitle = DatabaseServerStepName
                lastStep = _databaseServerStep
            End If

            If _tableStep Is Nothing Then
                _tableStep = New TablesStep()
                _tableStep.StepDescriptionText = "Select the database tables to be included in this query."
                Me.AddStep(TablesStepName, _tableStep, tableSelectionIcon, tableSelectionDisabledIcon, "Tables", allowUserSelection)

                If Not IsNothing(lastStep) Then lastStep.NextStep = TablesStepName

                _tableStep.PreviousStep = lastStepTitle
                lastStepTitle = TablesStepName

                lastStep = _tableStep
            End If

            If _fieldsStep Is Nothing Then
                _fieldsStep = New FieldsStep()
                _fieldsStep.StepDescriptionText = "Select the fields in the query."
                Me.AddStep(FieldsStepName, _fieldsStep, fieldsIcon, fieldsDisabledIcon, "Fields", allowUserSelection)

                If Not IsNothing(lastStep) Then lastStep.NextStep = FieldsStepName

                _fieldsStep.PreviousStep = lastStepTitle
                lastStepTitle = FieldsStepName

                lastStep = _fieldsStep
            End If

            If _queryStep Is Nothing Then
                _queryStep = New QueryStep()
                _queryStep.StepDescriptionText = "       Add where clause of the query."
                Me.AddStep(QueryStepName, _queryStep, queryIcon, queryDisabledIcon, "Query", allowUserSelection)

                If Not IsNothing(lastStep) Then lastStep.NextStep = QueryStepName

                _queryStep.PreviousStep = lastStepTitle
                lastStepTitle = QueryStepName

                lastStep = _queryStep
            End If

            ' Only steps created in this call are linked, so the finish flag goes to the last step
            ' built here.
            If Not IsNothing(lastStep) Then
                lastStep.NextStep = ""
                lastStep.IsFinish = True
            End If

            If Me.IsEditMode Then
                Me.EnableAllSteps()
            End If
        End Sub

        ''' <summary>
        ''' Needs all four step fields set by OnLoadSteps. The CancelEventArgs instance is shared,
        ''' so the first step that sets Cancel stops the loop, later steps are not validated, and
        ''' the wizard jumps to the failing step.
        ''' </summary>
        Protected Overrides Sub ValidateWizardSteps(ByRef e As System.ComponentModel.CancelEventArgs)
            Dim wizardSteps As PageBuilderBaseWizardStep() = New PageBuilderBaseWizardStep() {_databaseServerStep, _tableStep, _fieldsStep, _queryStep}
            For Each step1 As PageBuilderBaseWizardStep In wizardSteps
                step1.OnValidateStep(e)

                If e.Cancel Then
                    Me.JumpToStep(CType(step1, TSWizards.BaseStep))
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Records the step the user was on, then validates all steps. An exception thrown during
        ''' validation is reported and treated as a failed validation. The Finally block restores
        ''' the cursor on every path, including the early return.
        ''' </summary>
        Protected Overrides Sub OnFinishClicked(ByVal e As System.EventArgs)
            Try
                Me.Cursor = Cursors.WaitCursor

                PageBuilderWizardDialog.Instance.LastWizardStepNameShownToUser = GetCurrentStep().Name

                ' Validate the wizard steps
                Dim validationArguments As New CancelEventArgs()
                Try
                    ValidateWizardSteps(validationArguments)
                Catch exp As Exception
                    PagePropertiesPageUtils.HandleException(exp)
                    validationArguments.Cancel = True
                End Try

                If validationArguments.Cancel Then
                    ' Setting DialogResult to None keeps the dialog open, so the user can correct
                    ' the step the wizard jumped to.
                    PageBuilderWizardDialog.Instance.DialogResult = DialogResult.None
                    Return
                End If

                'Set the new table definition and schema manager in the page builder wizard dialog
                SetTableDefinitionAndSchemaManager()

                ' In case we created a new conn, save all its properties
                PageBuilderWizardDialog.Instance.SaveNewDatabaseConnection(PageBuilderWizardDialog.Instance.CurrentDBConnection)

                'Create or Update Query.
                CreateOrUpdateQuery()
                ' Runs after CreateOrUpdateQuery and before the size and location are saved.
                _queryStep.UpdateQueryDef()

                SaveSizeAndLocation()

            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Deletes from nq each column that has no matching entry in aliasColumnList. The alias
        ''' name is compared without regard to case, but the display name must match exactly. For
        ''' example, an entry "orders"/"Total" keeps a column with alias "ORDERS" and display name
        ''' "Total", while a column "Orders"/"total" is deleted. An empty list deletes every column.
        ''' </summary>
        Protected Overrides Sub RemoveColumnsFromQuery(ByVal aliasColumnList As ArrayList, ByVal nq As Designer.SchemaManagement.XmlTableDefinition)
            Dim columns As Array = nq.GetColumns()
            For Each column As Designer.SchemaManagement.ColumnDefinition In columns
                Dim columnFound As Boolean = False
                For Each acd As Designer.AliasColumnDefinition In aliasColumnList
                    If StringUtils.InvariantUCase(acd.AliasName) = StringUtils.InvariantUCase(column.TableAliasName) AndAlso _
                        acd.DisplayName = column.DisplayName Then
                        columnFound = True
                        Exit For
                    End If
                Next
                If columnFound = False Then
                    nq.DeleteColumn(column)
                End If
            Next
        End Sub
#End Region

#Region "GetOptionalStepBreadcrumbs"
        ''' <summary>
        ''' The query step is the only step offered as an optional breadcrumb, and it is added
        ''' through AddBreadCrumbIfExisting.
        ''' </summary>
        Public Overrides Function GetOptionalStepBreadcrumbs() As ArrayList
            Dim steps As ArrayList = New ArrayList
            AddBreadCrumbIfExisting(QueryStepName, steps)
            Return steps
        End Function
#End Region

#Region "Jump to selected step"
        ''' <summary>
        ''' An empty starting name leaves the wizard where the base put it. A name that matches none
        ''' of the four step names is also ignored.
        ''' </summary>
        Public Overrides Sub JumpToSelectedStep()
            If _startingStepName <> "" Then

                Select Case _startingStepName

                    Case DatabaseServerStepName
                        JumpToStep(_databaseServerStep)
                    Case TablesStepName
                        JumpToStep(_tableStep)
                    Case FieldsStepName
                        JumpToStep(_fieldsStep)
                    Case QueryStepName
                        JumpToStep(_queryStep)
                End Select
            End If

        End Sub
#End Region

    End Class

End Namespace
