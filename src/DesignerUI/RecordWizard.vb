' Builds the record page wizard's steps when LoadSteps is raised and links them in this order:
' database server, tables, fields, query, buttons and master-detail. Fields, buttons and
' master-detail are left out when the record's template does not support them. Each added step is
' linked through NextStep and PreviousStep to the last step actually added before it, and the
' final one becomes the finish step. The constructor keeps the requested starting step name, and
' JumpToSelectedStep can resolve it only after OnLoadSteps has filled the step fields.
' ValidateWizardSteps walks those fields in the same order.
Imports TSWizards
Imports System
Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI

Partial Public Class RecordWizard

	''' <summary>
	''' Key under which the master-detail step is registered with AddStep and matched by
	''' JumpToSelectedStep.
	''' </summary>
	Public Const MasterDetailStepName As String = "MasterDetailStep"

	''' <summary>
	''' Stays Nothing until OnLoadSteps runs. After that it always holds a step object, even when
	''' the template lacks child-table support and the step is never added.
	''' </summary>
	Public _masterDetailStep As MasterDetailStep
	
#Region "Constructors"

	''' <summary>
	''' Constructor
	''' </summary>
	''' <remarks>
	''' </remarks>
	Public Sub New(ByVal isEditMode As Boolean, ByVal startingStepName As String)
		' No steps are created here; OnLoadSteps builds them when LoadSteps is raised.
		MyBase.New(isEditMode, Nothing)
		'
		' This call is required by the Windows Form Designer.
		'
		InitializeComponent()
		
		AddHandler LoadSteps, AddressOf OnLoadSteps
		_startingStepName = startingStepName

		'hack to workaround the det designer change resource id so it won't replace the finish text
		If finish.Text = "Finish" Then
			' The ampersand makes F the access key of the Finish button, so Alt+F presses it. Only
			' the exact text Finish is rewritten, so any other text is left as it is.
			finish.Text = ("&" & "Finish")
		End If
	End Sub

#End Region

#Region "Handlers"

	''' <summary>
	''' Handles the LoadSteps event
	''' </summary>
	''' <remarks>
	''' </remarks>
	Sub OnLoadSteps(ByVal sender As Object, ByVal e As EventArgs)
		Dim sThemeImage As Image = MainForm.LoadImageResource("ThemeSelection.gif")
		Dim sThemeDisabledImage As Image = MainForm.LoadImageResource("ThemeSelectionDisabled.gif")

		Dim sDatabaseServerImage As Image = MainForm.LoadImageResource("DatabaseSelection.gif")
		Dim sDatabaseServerDisabledImage As Image = MainForm.LoadImageResource("DatabaseSelectionDisabled.gif")

		Dim sTableImage As Image = MainForm.LoadImageResource("TableSelection.gif")
		Dim sTableDisabledImage As Image = MainForm.LoadImageResource("TableSelectionDisabled.gif")

		Dim sFieldsImage As Image = MainForm.LoadImageResource("fields.gif")
		Dim sFieldsDisabledImage As Image = MainForm.LoadImageResource("fieldsDisabled.gif")

		Dim sQueryImage As Image = MainForm.LoadImageResource("panelwizard_query.png")
		Dim sQueryDisabledImage As Image = MainForm.LoadImageResource("panelwizard_queryDisabled.jpg")

		Dim sButtonImage As Image = MainForm.LoadImageResource("panelwizard_button.png")
		Dim sButtonDisabledImage As Image = MainForm.LoadImageResource("panelwizard_buttonDisabled.jpg")

		Dim masterDetailImage As Image = MainForm.LoadImageResource("recordwizard_masterdetail.png")
		Dim masterDetailDisabledImage As Image = MainForm.LoadImageResource("recordwizard_masterdetailDisabled.jpg")

		Dim isFinish As Boolean = False

		' Enter in the dialog presses Next and Escape presses Cancel.
		PageBuilderWizardDialog.Instance.AcceptButton = Me.next
		PageBuilderWizardDialog.Instance.CancelButton = Me.cancel
		' These two always describe the last step actually added, so skipped steps are bridged.
		' With fields unsupported, Tables' NextStep becomes Query and Query's PreviousStep becomes
		' Tables. The first added step gets an empty PreviousStep.
		Dim previousStepName As String = ""
		Dim previousStep As PageBuilderBaseWizardStep = Nothing

		' Each block runs only while its field is Nothing, so raising LoadSteps again adds no
		' duplicate steps and leaves previousStep Nothing.
		If _databaseServerStep Is Nothing Then
			_databaseServerStep = New PageBuilderDatabaseServerStep
			AddStep(DatabaseServerStepName, _databaseServerStep, _
			sDatabaseServerImage, sDatabaseServerDisabledImage, "Database Server", isFinish)
			If Not IsNothing(previousStep) Then
				previousStep.NextStep = DatabaseServerStepName
			End If
			_databaseServerStep.PreviousStep = previousStepName
			previousStepName = DatabaseServerStepName
			previousStep = _databaseServerStep
		End If

		If _tableStep Is Nothing Then
			_tableStep = New TablesStep
			AddStep(TablesStepName, _tableStep, sTableImage, sTableDisabledImage, "Tables", isFinish)
			If Not IsNothing(previousStep) Then
				previousStep.NextStep = TablesStepName
			End If
			_tableStep.PreviousStep = previousStepName
			previousStepName = TablesStepName
			previousStep = _tableStep
		End If

		If _fieldsStep Is Nothing Then
			' The object is created before the template check, so the field is set even when
			' Fields is not added. ValidateWizardSteps still calls OnValidateStep on it.
			_fieldsStep = New FieldsStep
			If PageBuilderWizardDialog.Instance.Record.Template.AreFieldsSupported Then
				AddStep(FieldsStepName, _fieldsStep, sFieldsImage, sFieldsDisabledImage, "Fields", isFinish)
				If Not IsNothing(previousStep) Then
					previousStep.NextStep = FieldsStepName
				End If
				_fieldsStep.PreviousStep = previousStepName
				previousStepName = FieldsStepName
				previousStep = _fieldsStep
			End If

		End If

		' Query has no template check, so once built it is always added, and the finish step can
		' only be Query, Buttons or Master-Detail.
		If _queryStep Is Nothing Then
			_queryStep = New QueryStep
			AddStep(QueryStepName, _queryStep, sQueryImage, sQueryDisabledImage, "Query", isFinish)
			If Not IsNothing(previousStep) Then
				previousStep.NextStep = QueryStepName
			End If
			_queryStep.PreviousStep = previousStepName
			previousStepName = QueryStepName
			previousStep = _queryStep
		End If

		If _buttonStep Is Nothing Then
			_buttonStep = New ButtonStep
			If PageBuilderWizardDialog.Instance.Record.Template.AreAnyButtonsSupported(True) Then
				AddStep(ButtonStepName, _buttonStep, sButtonImage, sButtonDisabledImage, "Buttons", isFinish)
				If Not IsNothing(previousStep) Then
					previousStep.NextStep = ButtonStepName
				End If
				_buttonStep.PreviousStep = previousStepName
				previousStepName = ButtonStepName
				previousStep = _buttonStep
			End If
		End If

		If _masterDetailStep Is Nothing Then
			_masterDetailStep = New MasterDetailStep
			If PageBuilderWizardDialog.Instance.Record.Template.AreChildTablesSupported Then
				AddStep(MasterDetailStepName, _masterDetailStep, masterDetailImage, masterDetailDisabledImage, "Master-Detail", isFinish)
				If Not IsNothing(previousStep) Then
					previousStep.NextStep = MasterDetailStepName
				End If
				_masterDetailStep.PreviousStep = previousStepName
				previousStepName = MasterDetailStepName
				previousStep = _masterDetailStep
			End If
		End If

		' The last added step closes the chain: its NextStep is cleared and it becomes the finish
		' step, while every AddStep call above passed isFinish as False.
		If Not IsNothing(previousStep) Then
			previousStep.NextStep = ""
			previousStep.IsFinish = True
		End If

		' Runs after the whole chain is built, so every added step is enabled together.
		If IsEditMode = True Then
			'enable all the steps
			EnableAllSteps()
		End If
	End Sub

#End Region

	''' <summary>
	''' Maps the name given to the constructor onto its step field. An empty or unrecognised name
	''' does nothing.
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
				Case ButtonStepName
					JumpToStep(_buttonStep)
				Case QueryStepName
					JumpToStep(_queryStep)
				Case MasterDetailStepName
					JumpToStep(_masterDetailStep)
			End Select
		End If
	End Sub

	''' <summary>
	''' Breadcrumbs are offered in call order: Query, Buttons, then Master-Detail.
	''' </summary>
	Public Overrides Function GetOptionalStepBreadcrumbs() As ArrayList
		Dim breadCrumbsArray As New ArrayList

		' make optional breadcrumbs here, only if they exist as per the template
		AddBreadCrumbIfExisting(QueryStepName, breadCrumbsArray)
		AddBreadCrumbIfExisting(ButtonStepName, breadCrumbsArray)
		AddBreadCrumbIfExisting(MasterDetailStepName, breadCrumbsArray)

		Return breadCrumbsArray
	End Function

	''' <summary>
	''' Steps are checked in wizard order. The first one that sets e.Cancel is shown through
	''' JumpToStep, and the rest are not validated. Steps that were built but not added, such as
	''' Fields on a template without field support, are validated too.
	''' </summary>
	Protected Overrides Sub ValidateWizardSteps(ByRef e As System.ComponentModel.CancelEventArgs)
		Dim wizardSteps() As PageBuilderBaseWizardStep = New PageBuilderBaseWizardStep() _
			{_databaseServerStep, _
				_tableStep, _
					_fieldsStep, _
						_queryStep, _
							_buttonStep, _
								_masterDetailStep}

		For Each wizardStep As PageBuilderBaseWizardStep In wizardSteps
			wizardStep.OnValidateStep(e)
			If e.Cancel Then
				JumpToStep(wizardStep)
				Exit For
			End If
		Next

		Return
	End Sub ' ValidateWizardSteps

	Protected Overrides Sub OnVideoClicked(ByVal e As EventArgs)
		' Opens the help videos under the same key the table wizard uses.
		HelpLauncher.OpenVideos("Video:MultiTableJoin")
	End Sub


End Class

End Namespace
