' Builds a step-by-step panel wizard whose pages are chosen by the dialog's page layout name and
' wizard type. When the base raises LoadSteps, OnLoadSteps creates all nine pages once through
' CreateSteps and CreateStep. It then asks GetStepNames for the active subset, enables only those
' crumbs and links the active pages in AllStepNames order. StepControl, StepImage, StepDisableImg,
' StepTitle, CreateStep and ApplyPendingJump all key on the same step name strings, so a new step
' needs a case in each. ActiveStepNames, once set, is reused on later loads and drives jumping,
' validation and crumbs.
Option Explicit On

Imports System.Drawing
Imports System.Collections
Imports TSWizards


Namespace DesignerUI
    Partial Friend Class PanelWizard

#Region "Step Graphics - A.K.A. Step Indicator"

        ''' <summary>
        ''' Each step has an enabled and a disabled image, loaded when the wizard instance is
        ''' constructed; StepImage and StepDisableImg hand them to AddStep.
        ''' </summary>
        Friend DatabaseSelectionImage As Image = Main.MainForm.LoadImageResource("DatabaseSelection.gif")
        Friend DatabaseSelectionDisabledImage As Image = Main.MainForm.LoadImageResource("DatabaseSelectionDisabled.gif")
        Friend TableSelectionImage As Image = Main.MainForm.LoadImageResource("TableSelection.gif")
        Friend TableSelectionDisabledImage As Image = Main.MainForm.LoadImageResource("TableSelectionDisabled.gif")
        Friend FieldsImage As Image = Main.MainForm.LoadImageResource("fields.gif")
        Friend FieldsDisabledImage As Image = Main.MainForm.LoadImageResource("fieldsDisabled.gif")
        Friend QueryImage As Image = Main.MainForm.LoadImageResource("panelwizard_query.png")
        Friend QueryDisabledImage As Image = Main.MainForm.LoadImageResource("panelwizard_queryDisabled.jpg")
        Friend ButtonImage As Image = Main.MainForm.LoadImageResource("panelwizard_button.png")
        Friend ButtonDisabledImage As Image = Main.MainForm.LoadImageResource("panelwizard_buttonDisabled.jpg")
        Friend SearchImage As Image = Main.MainForm.LoadImageResource("find.png")
        Friend SearchDisabledImage As Image = Main.MainForm.LoadImageResource("findDisabled.jpg")
        Friend FilterImage As Image = Main.MainForm.LoadImageResource("funnel.png")
        Friend FilterDisabledImage As Image = Main.MainForm.LoadImageResource("funnelDisabled.jpg")
        Friend SortDescendingImage As Image = Main.MainForm.LoadImageResource("sort_descending.png")
        Friend SortDescendingDisabledImage As Image = Main.MainForm.LoadImageResource("sort_descendingDisabled.jpg")
        Friend TotalsImage As Image = Main.MainForm.LoadImageResource("tablewizard_totals.png")
        Friend TotalsDisabledImage As Image = Main.MainForm.LoadImageResource("tablewizard_totalsDisabled.jpg")
        Friend MasterDetailImage As Image = Main.MainForm.LoadImageResource("recordwizard_masterdetail.png")
        Friend MasterDetailDisabledImage As Image = Main.MainForm.LoadImageResource("recordwizard_masterdetailDisabled.jpg")

#End Region

        ''' <summary>
        ''' AllStepNames holds every step in display order and is filled once by CreateSteps.
        ''' ActiveStepNames holds the subset for the current layout and stays Nothing until
        ''' OnLoadSteps runs, which GetQueryCrumbs checks for.
        ''' </summary>
        Friend AllStepNames As ArrayList = Nothing
        Friend ActiveStepNames As ArrayList = Nothing

        Friend Sub New(ByVal editMode As Boolean, ByVal startingStepName As String)
            MyBase.New(editMode, Nothing)
            InitializeComponent()

            ' The starting step is only stored here; it is applied after the pages exist, at the
            ' end of OnLoadSteps.
            Me.PendingStep = startingStepName

            ' The ampersand makes F the keyboard accelerator for the Finish button; any other
            ' caption is left untouched.
            If Me.finish.Text = "Finish" Then
                Me.finish.Text = "&Finish"
            End If

            ' Pages are created when the base raises LoadSteps rather than in the constructor.
            AddHandler Me.LoadSteps, AddressOf OnLoadSteps
        End Sub

        ''' <summary>
        ''' Reports whether a step may be jumped to, by membership in the active list.
        ''' ActiveStepNames is filled by OnLoadSteps, so this needs the steps to have loaded.
        ''' </summary>
        Friend Function RequestJump(ByVal stepName As String) As Boolean
            Return (ActiveStepNames.Contains(stepName))
        End Function

        Private Sub CreateSteps()
            ' The guard keeps a repeated LoadSteps from creating and adding a second set of pages.
            If Not IsNothing(AllStepNames) Then
                Exit Sub ' already created.
            End If

            ' This order sets the order in which pages are added and the order in which
            ' OnLoadSteps chains the active ones.
            AllStepNames = New ArrayList
            AllStepNames.Add("DatabaseServerStep")
            AllStepNames.Add("TablesStep")
            AllStepNames.Add("FieldAndPanelStep")

            AllStepNames.Add("QueryStep")
            AllStepNames.Add("ButtonStep")
            AllStepNames.Add("SearchStep")
            AllStepNames.Add("FilterStep")
            AllStepNames.Add("OrderByStep")
            AllStepNames.Add("TotalsStep")

            ' Loop through the list to create all our steps and add them at once.
            '
            Dim stepName As String
            For Each stepName In AllStepNames
                CreateStep(stepName)
            Next
        End Sub

        Friend Overrides Sub ApplyPendingJump()
            ' An empty PendingStep means no jump. A name with no case below is ignored, and the
            ' wizard stays on the step OnLoadSteps chose.
            If Me.PendingStep <> "" Then ' check if they want to jump to a certain step
                Select Case Me.PendingStep
                    Case "DatabaseServerStep" : JumpToStep(DatabaseServerPage)
                    Case "TablesStep" : JumpToStep(TablesPage)
                    Case "FieldAndPanelStep" : JumpToStep(FieldAndPanelPage)
                    Case "ButtonStep" : JumpToStep(ButtonPage)
                    Case "QueryStep" : JumpToStep(QueryPage)
                    Case "SearchStep" : JumpToStep(SearchPage)
                    Case "FilterStep" : JumpToStep(FilterPage)
                    Case "OrderByStep" : JumpToStep(OrderByPage)
                    Case "TotalsStep" : JumpToStep(TotalsPage)
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Before OnLoadSteps has set ActiveStepNames, only the Query and Options crumbs are
        ''' collected; afterwards one crumb is collected per active step, in active order.
        ''' </summary>
        Friend Overrides Function GetQueryCrumbs() As ArrayList
            Dim ret As New ArrayList

            Dim stepName As String
            If IsNothing(Me.ActiveStepNames) Then
                Me.CollectCrumb("QueryStep", ret)
                Me.CollectCrumb("ButtonStep", ret)
            Else
                For Each stepName In Me.ActiveStepNames
                    Me.CollectCrumb(stepName, ret)
                Next
            End If
            Return ret
        End Function

        Protected Overrides Sub ValidateSteps(ByRef e As System.ComponentModel.CancelEventArgs)

            ' Steps are validated in this fixed order, where ButtonPage comes before
            ' FieldAndPanelPage, unlike the display order.
            Dim stepList As BaseStep() = {DatabaseServerPage, TablesPage, ButtonPage, FieldAndPanelPage, QueryPage, SearchPage, FilterPage, OrderByPage, TotalsPage}

            Dim batchStep As BaseStep
            For Each batchStep In stepList
                ' Pages not created or not active are skipped. The first step that sets e.Cancel
                ' becomes current and the loop stops, so later steps go unvalidated and the cancel
                ' reaches the caller through e.
                If Not IsNothing(batchStep) AndAlso ActiveStepNames.Contains(batchStep.Name) Then
                    batchStep.OnValidateStep(e)
                    If e.Cancel Then
                        Me.JumpToStep(batchStep)
                        Exit For
                    End If
                End If
            Next
        End Sub

        Protected Overrides Sub OnVideoClicked(ByVal e As EventArgs)
            HelpLauncher.OpenVideos("Video:MultiTableJoin")
        End Sub

        ''' <summary>
        ''' A non-null existingSteps is returned unchanged, which is how OnLoadSteps keeps the first
        ''' computed list on later loads.
        ''' </summary>
        Friend Shared Function GetStepNames(ByVal stepListString As String, ByVal type As PanelWizardDialog.WizardType, ByVal subType As GalvaVik.Designer.PanelControl, Optional ByVal existingSteps As ArrayList = Nothing) As ArrayList
            If Not IsNothing(existingSteps) Then
                Return existingSteps
            End If

            Dim arr As New ArrayList()

            ' Spaces are removed before matching, so the layout name "Search and Show Record -
            ' detail table below" matches the first case. stepListString must not be Nothing,
            ' which is why OnLoadSteps passes an empty string in its place.
            Select Case stepListString.Replace(" ", "")
                Case "SearchandEditRecord-editabledetailtablebelow", _
                    "SearchandShowRecord-detailtablebelow", _
                    "SelectandEditRecord-editabledetailtablebelow", _
                    "SelectandShowRecord-detailtablebelow", _
                    "SearchandShowRecord-detailrecordonside", _
                    "SelectandShowRecord-editabledetailrecordonside"
                    ' The six master-detail layouts get eight steps: every step except TotalsStep.
                    arr.Add("DatabaseServerStep")
                    arr.Add("TablesStep")
                    arr.Add("FieldAndPanelStep")
                    arr.Add("QueryStep")
                    arr.Add("ButtonStep") ' options
                    arr.Add("SearchStep")
                    arr.Add("FilterStep")
                    arr.Add("OrderByStep")

                Case Else
                    ' Other layouts fall back to the wizard type: Record gets the first five
                    ' steps, Table gets all nine, and any other type gets an empty list.
                    Select Case type
                        Case PanelWizardDialog.WizardType.Record
                            arr.Add("DatabaseServerStep")
                            arr.Add("TablesStep")
                            arr.Add("FieldAndPanelStep")
                            arr.Add("QueryStep")
                            arr.Add("ButtonStep") ' options

                        Case PanelWizardDialog.WizardType.Table
                            arr.Add("DatabaseServerStep")
                            arr.Add("TablesStep")
                            arr.Add("FieldAndPanelStep")
                            arr.Add("QueryStep")
                            arr.Add("ButtonStep") ' options
                            arr.Add("SearchStep")
                            arr.Add("FilterStep")
                            arr.Add("OrderByStep")
                            arr.Add("TotalsStep")

                    End Select
            End Select

            Return arr
        End Function

        ''' <summary>
        ''' Creates every step once, then keeps the steps the dialog's page layout and wizard type
        ''' call for: their crumbs are enabled and they are chained in that order. A pending jump
        ''' is applied last.
        ''' </summary>
        Private Sub OnLoadSteps(ByVal sender As Object, ByVal e As EventArgs)
            CreateSteps()

            ' With no dialog instance, the defaults (an empty layout name and the Table type)
            ' select all nine steps.
            Dim dialog As PanelWizardDialog = PanelWizardDialog.Instance
            Dim layoutName As String = ""
            Dim wizardKind As PanelWizardDialog.WizardType = PanelWizardDialog.WizardType.Table
            Dim mainPanel As GalvaVik.Designer.PanelControl = Nothing
            If dialog IsNot Nothing Then
                If dialog.PageName IsNot Nothing Then layoutName = dialog.PageName
                wizardKind = dialog.CurrentWizardType
                mainPanel = dialog.MainPanel
            End If
            ActiveStepNames = GetStepNames(layoutName, wizardKind, mainPanel, ActiveStepNames)

            ' Walking AllStepNames rather than ActiveStepNames keeps the chain in display order
            ' and lets inactive crumbs be disabled. For the Record type the chain is Database
            ' Server, Tables, Fields, Query, Options. The first active step gets an empty
            ' PreviousStep, and the last one's NextStep is not set here.
            Dim previousName As String = ""
            For Each stepName As String In AllStepNames
                Dim isActive As Boolean = ActiveStepNames.Contains(stepName)
                CType(BreadCrumbs(stepName), BreadCrumb).SetEnabled(isActive)
                If isActive Then
                    StepControl(stepName).PreviousStep = previousName
                    If previousName <> "" Then StepControl(previousName).NextStep = stepName
                    previousName = stepName
                End If
            Next

            ' The first active step is shown by default, then ApplyPendingJump may move to the
            ' requested starting step. An empty active list leaves the current step as it is.
            If ActiveStepNames.Count > 0 Then JumpToStep(CStr(ActiveStepNames(0)))
            ApplyPendingJump()
        End Sub

#Region "Steps"

        ''' <summary>
        ''' Maps a step name to its page field; an unknown name gives Nothing.
        ''' </summary>
        Private ReadOnly Property StepControl(ByVal stepName As String) As BaseStep
            Get
                Select Case stepName
                    Case "DatabaseServerStep" : Return DatabaseServerPage
                    Case "TablesStep" : Return TablesPage
                    Case "FieldAndPanelStep" : Return FieldAndPanelPage
                    Case "QueryStep" : Return QueryPage
                    Case "ButtonStep" : Return ButtonPage
                    Case "SearchStep" : Return SearchPage
                    Case "FilterStep" : Return FilterPage
                    Case "OrderByStep" : Return OrderByPage
                    Case "TotalsStep" : Return TotalsPage
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Constructs the page for the name, then registers it with its images and title through
        ''' AddStep. StepControl is read after the assignment, so AddStep receives the newly created
        ''' page.
        ''' </summary>
        Private Sub CreateStep(ByVal stepName As String)

            Select Case stepName
                Case "DatabaseServerStep" : DatabaseServerPage = New DatabaseServerDialog
                Case "TablesStep" : TablesPage = New TableAliasStep
                Case "FieldAndPanelStep" : FieldAndPanelPage = New PanelSelectionEditor
                Case "QueryStep" : QueryPage = New WhereClauseStep
                Case "ButtonStep" : ButtonPage = New TableOptionsPanel
                Case "SearchStep" : SearchPage = New FieldFilterPanel
                Case "FilterStep" : FilterPage = New FilterOptionsPanel
                Case "OrderByStep" : OrderByPage = New SortOrderPanel
                Case "TotalsStep" : TotalsPage = New TotalsStep
            End Select

            AddStep(stepName, Me.StepControl(stepName), Me.StepImage(stepName), Me.StepDisableImg(stepName), Me.StepTitle(stepName), False)
        End Sub


        ''' <summary>
        ''' Enabled crumb image per step name; Nothing for an unknown name.
        ''' </summary>
        Private ReadOnly Property StepImage(ByVal stepName As String) As Image
            Get
                Select Case stepName
                    Case "DatabaseServerStep" : Return Me.DatabaseSelectionImage
                    Case "TablesStep" : Return Me.TableSelectionImage
                    Case "FieldAndPanelStep" : Return Me.FieldsImage
                    Case "QueryStep" : Return Me.QueryImage
                    Case "ButtonStep" : Return Me.ButtonImage
                    Case "SearchStep" : Return Me.SearchImage
                    Case "FilterStep" : Return Me.FilterImage
                    Case "OrderByStep" : Return Me.SortDescendingImage
                    Case "TotalsStep" : Return Me.TotalsImage
                    Case Else
                        Return Nothing
                End Select

            End Get
        End Property

        ''' <summary>
        ''' Disabled crumb image per step name, shown when OnLoadSteps turns a crumb off; Nothing
        ''' for an unknown name.
        ''' </summary>
        Private ReadOnly Property StepDisableImg(ByVal stepName As String) As Image
            Get
                Select Case stepName
                    Case "DatabaseServerStep" : Return Me.DatabaseSelectionDisabledImage
                    Case "TablesStep" : Return Me.TableSelectionDisabledImage
                    Case "FieldAndPanelStep" : Return Me.FieldsDisabledImage
                    Case "QueryStep" : Return Me.QueryDisabledImage
                    Case "ButtonStep" : Return Me.ButtonDisabledImage
                    Case "SearchStep" : Return Me.SearchDisabledImage
                    Case "FilterStep" : Return Me.FilterDisabledImage
                    Case "OrderByStep" : Return Me.SortDescendingDisabledImage
                    Case "TotalsStep" : Return Me.TotalsDisabledImage
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Crumb title per step name; ButtonStep is shown as Options.
        ''' </summary>
        Private ReadOnly Property StepTitle(ByVal stepName As String) As String
            Get
                Select Case stepName
                    Case "DatabaseServerStep" : Return "Database Server"
                    Case "TablesStep" : Return "Tables"
                    Case "FieldAndPanelStep" : Return "Fields"
                    Case "QueryStep" : Return "Query"
                    Case "ButtonStep" : Return "Options"
                    Case "SearchStep" : Return "Search"
                    Case "FilterStep" : Return "Filters"
                    Case "OrderByStep" : Return "Order By"
                    Case "TotalsStep" : Return "Totals"

                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

#End Region

    End Class
End Namespace
