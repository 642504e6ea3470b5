' Builds the table page wizard's steps when LoadSteps is raised, in this order: database server,
' tables, fields, query, buttons, search, filters, order by and totals. Fields, buttons, search,
' filters and totals are left out when the record's template does not support them. Each added
' step is linked through NextStep and PreviousStep to the last step actually added, and the final
' one becomes the finish step. The constructor keeps the requested starting step name, and
' JumpToSelectedStep needs OnLoadSteps to have filled the step fields first. ValidateWizardSteps
' and the breadcrumb list walk those fields in the same order.
Imports TSWizards
Imports System
Imports GalvaVik.DesignerUI.Main

Namespace DesignerUI

Partial Public Class TableWizard

	''' <summary>
	''' Keys for the four table-only steps, used by AddStep and by the name matching in
	''' JumpToSelectedStep. Each must differ from the other step names, or the Select Case would
	''' only ever reach the first matching case.
	''' </summary>
	Public Const SearchStepName As String = "SearchStep"
	Public Const FilterStepName As String = "FilterStep"
	Public Const OrderByStepName As String = "OrderByStep"
	Public Const TotalsStepName As String = "TotalsStep"

	''' <summary>
	''' These fields stay Nothing until OnLoadSteps runs. After that they always hold a step object,
	''' even when the template skips that step.
	''' </summary>
	Public _searchStep As SearchStep
	Public _filterStep As FilterStep
	Public _orderByStep As OrderByStep
	Public _totalsStep As TotalsStep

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
			' the exact text Finish is rewritten.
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

		Dim sorterImage As Image = MainForm.LoadImageResource("sort_descending.png")
		Dim sorterDisabledImage As Image = MainForm.LoadImageResource("sort_descendingDisabled.jpg")

		Dim sSearchImage As Image = MainForm.LoadImageResource("find.png")
		Dim sSearchDisabledImage As Image = MainForm.LoadImageResource("findDisabled.jpg")

		Dim _filterImage As Image = MainForm.LoadImageResource("funnel.png")
		Dim _filterDisabledImage As Image = MainForm.LoadImageResource("funnelDisabled.jpg")

		Dim sTotalsImage As Image = MainForm.LoadImageResource("tablewizard_totals.png")
		Dim sTotalsDisabledImage As Image = MainForm.LoadImageResource("tablewizard_totalsDisabled.jpg")

		Dim isFinish As Boolean = False

		' Enter in the dialog presses Next and Escape presses Cancel.
		PageBuilderWizardDialog.Instance.AcceptButton = Me.next
		PageBuilderWizardDialog.Instance.CancelButton = Me.cancel
		' These two always describe the last step actually added. With buttons, search and filters
		' unsupported, Query's NextStep becomes OrderByStep and Order By's PreviousStep becomes
		' QueryStep. The first added step gets an empty PreviousStep.
		Dim previousStepName As String = ""
		Dim previousStep As PageBuilderBaseWizardStep = Nothing

		' Each block runs only while its field is Nothing, so raising LoadSteps again adds no
		' duplicate steps and leaves previousStep Nothing.
		If _databaseServerStep Is Nothing Then
			_databaseServerStep = New PageBuilderDatabaseServerStep
			AddStep(DatabaseServerStepName, _databaseServerStep, sDatabaseServerImage, sDatabaseServerDisabledImage, "Database Servers", isFinish)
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
			' Fields is not added, and ValidateWizardSteps still calls OnValidateStep on it.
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

		' Query has no template check and is always added once built.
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
			' If Buttons is added, this preset is overwritten, because a later step is always
			' added and sets the previous step's NextStep. If Buttons is skipped, the preset stays
			' on a step that is not in the chain.
			_buttonStep.NextStep = SearchStepName
			If PageBuilderWizardDialog.Instance.Record.Template.AreAnyButtonsSupported(False) Then
				AddStep(ButtonStepName, _buttonStep, sButtonImage, sButtonDisabledImage, "Buttons", isFinish)
				If Not IsNothing(previousStep) Then
					previousStep.NextStep = ButtonStepName
				End If
				_buttonStep.PreviousStep = previousStepName
				previousStepName = ButtonStepName
				previousStep = _buttonStep
			End If
		End If

		If _searchStep Is Nothing Then
			_searchStep = New SearchStep
			' Search is added only when the template reports search support; otherwise the chain
			' goes from the last added step straight on to Filters or Order By.
			If PageBuilderWizardDialog.Instance.Record.Template.IsSearchSupported Then
				AddStep(SearchStepName, _searchStep, sSearchImage, sSearchDisabledImage, "Search", isFinish)
				If Not IsNothing(previousStep) Then
					previousStep.NextStep = SearchStepName
				End If
				_searchStep.PreviousStep = previousStepName
				previousStepName = SearchStepName
				previousStep = _searchStep
			End If
		End If

		If _filterStep Is Nothing Then
			_filterStep = New FilterStep
			' Filters is added when above-table filters, above-column filters or both are
			' supported. When both are false, the step is skipped.
			If PageBuilderWizardDialog.Instance.Record.Template.AreAboveTableFiltersSupported OrElse _
					PageBuilderWizardDialog.Instance.Record.Template.AreAboveColumnFiltersSupported Then

				AddStep(FilterStepName, _filterStep, _filterImage, _filterDisabledImage, "Filters", isFinish)
				If Not IsNothing(previousStep) Then
					previousStep.NextStep = FilterStepName
				End If
				_filterStep.PreviousStep = previousStepName
				previousStepName = FilterStepName
				previousStep = _filterStep
			End If
		End If

		' Order By has no template check and is always added, so the finish step can only be Order
		' By or Totals.
		If _orderByStep Is Nothing Then
			_orderByStep = New OrderByStep
			AddStep(OrderByStepName, _orderByStep, sorterImage, sorterDisabledImage, "Order By", isFinish)
			If Not IsNothing(previousStep) Then
				previousStep.NextStep = OrderByStepName
			End If
			_orderByStep.PreviousStep = previousStepName
			previousStepName = OrderByStepName
			previousStep = _orderByStep
		End If

		If _totalsStep Is Nothing Then
			_totalsStep = New TotalsStep
			' Totals is added for page totals, grand totals or both.
			If PageBuilderWizardDialog.Instance.Record.Template.ArePageTotalsSupported OrElse _
					PageBuilderWizardDialog.Instance.Record.Template.AreGrandTotalsSupported Then

				AddStep(TotalsStepName, _totalsStep, sTotalsImage, sTotalsDisabledImage, "Totals", isFinish)
				If Not IsNothing(previousStep) Then
					previousStep.NextStep = TotalsStepName
				End If
				_totalsStep.PreviousStep = previousStepName
				previousStepName = TotalsStepName
				previousStep = _totalsStep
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
				Case SearchStepName
					JumpToStep(_searchStep)
				Case FilterStepName
					JumpToStep(_filterStep)
				Case OrderByStepName
					JumpToStep(_orderByStep)
				Case TotalsStepName
					JumpToStep(_totalsStep)
			End Select
		End If
	End Sub

	''' <summary>
	''' Breadcrumbs are offered in call order: Query, Buttons, Search, Filters, Order By, then
	''' Totals.
	''' </summary>
	Public Overrides Function GetOptionalStepBreadcrumbs() As ArrayList
		Dim breadCrumbsArray As New ArrayList

		' make optional breadcrumbs here, only if they exist as per the template
		AddBreadCrumbIfExisting(QueryStepName, breadCrumbsArray)
		AddBreadCrumbIfExisting(ButtonStepName, breadCrumbsArray)
		AddBreadCrumbIfExisting(SearchStepName, breadCrumbsArray)
		AddBreadCrumbIfExisting(FilterStepName, breadCrumbsArray)
		AddBreadCrumbIfExisting(OrderByStepName, breadCrumbsArray)
		AddBreadCrumbIfExisting(TotalsStepName, breadCrumbsArray)

		Return breadCrumbsArray
	End Function

	''' <summary>
	''' Steps are checked in wizard order. The first one that sets e.Cancel is shown through
	''' JumpToStep, and the rest are not validated. Steps that were built but not added, such as
	''' Search on a template without search support, are validated too.
	''' </summary>
	Protected Overrides Sub ValidateWizardSteps(ByRef e As System.ComponentModel.CancelEventArgs)
		Dim wizardSteps() As PageBuilderBaseWizardStep = New PageBuilderBaseWizardStep() _
			{_databaseServerStep, _
				_tableStep, _
					_fieldsStep, _
						_queryStep, _
							_buttonStep, _
								_searchStep, _
									_filterStep, _
									_orderByStep, _
										_totalsStep}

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
		' Opens the help videos under the same key the record wizard uses.
		HelpLauncher.OpenVideos("Video:MultiTableJoin")
	End Sub


End Class

End Namespace
