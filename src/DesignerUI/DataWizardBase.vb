' Shared base for the data wizards. It names each step by a string key, keeps typed references to
' the step pages, and offers hooks that derived wizards fill in. RequestJump stores a step name in
' PendingStep and then calls the overridable ApplyPendingJump, so the derived class decides which
' page that name maps to. Breadcrumbs are looked up by the same keys, both to switch them all on
' or off and to gather a chosen subset in a chosen order. Validation and query-crumb collection do
' nothing here until overridden.
Imports GalvaVik.Designer.Schema

Namespace DesignerUI

  Partial Friend Class DataWizardBase

    Friend Const OptionalText As String = "(Optional)"

#Region "Friendly Name to Step Keys"

    ''' <summary>
    ''' Keys for the Steps and BreadCrumbs tables. default_ConnectionParams, CollectCrumb and
    ''' derived ApplyPendingJump overrides all look steps up by these exact strings.
    ''' </summary>
    Friend Const DatabaseServerStepName As String = "DatabaseServerStep"

    Friend Const TablesStepName As String = "TablesStep"

    Friend Const FieldAndPanelStepName As String = "FieldAndPanelStep"

    Friend Const ButtonStepName As String = "ButtonStep"

    Friend Const QueryStepName As String = "QueryStep"

    Friend Const SearchStepName As String = "SearchStep"

    Friend Const FilterStepName As String = "FilterStep"

    Friend Const OrderByStepName As String = "OrderByStep"

    Friend Const TotalsStepName As String = "TotalsStep"

#End Region

    Friend DatabaseServerPage As DatabaseServerDialog
    Friend TablesPage As TableAliasStep
    Friend FieldAndPanelPage As PanelSelectionEditor
    Friend ButtonPage As TableOptionsPanel
    Friend QueryPage As WhereClauseStep
    Friend SearchPage As FieldFilterPanel
    Friend FilterPage As FilterOptionsPanel
    Friend OrderByPage As SortOrderPanel
    Friend TotalsPage As TotalsStep
    Friend PendingStep As String

    Friend EditMode As Boolean

    Friend Sub New()

      MyBase.New()

      'This call is required by the Windows Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Assigning help to HelpButtonControl attaches cancel_Click through its Handles clause. Giving
    ''' finish an OK DialogResult makes a click on it set the containing form's result to OK.
    ''' </summary>
    Friend Sub New(ByVal inEditMode As Boolean, Optional ByVal initialStep As String = Nothing)

      Me.New()

      EditMode = inEditMode

      HelpButtonControl = help

      finish.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Friend ReadOnly Property default_ConnectionParams() As BaseClasses.Configuration.DatabaseConnection()
      Get
        ' CType fails if the step registered under DatabaseServerStepName is not a
        ' PageBuilderDatabaseServerStep.
        Dim s As PageBuilderDatabaseServerStep = CType(Steps(DatabaseServerStepName), PageBuilderDatabaseServerStep)
        Return s.DefaultConnections(True)
      End Get
    End Property

    Friend ReadOnly Property lBasicCustomizationMode() As Boolean
      Get
        Return EditMode
      End Get
    End Property

    Friend ReadOnly Property FinishButton() As Button
      Get
        Return finish
      End Get
    End Property

    ''' <summary>
    ''' Sets rather than reports: every breadcrumb is enabled or disabled together, according to
    ''' enable.
    ''' </summary>
    Protected Sub IsEditMode(ByVal enable As Boolean)

      Dim bc As TSWizards.BreadCrumb
      For Each bc In BreadCrumbs.Values
        bc.SetEnabled(enable)
      Next

    End Sub

    Friend Overridable Sub ApplyPendingJump()
      'empty method 
      'expect to be overridden in derived classes
    End Sub

    ''' <summary>
    ''' In this class ApplyPendingJump does nothing, so the name is only recorded until a derived
    ''' class maps it to a page.
    ''' </summary>
    Friend Sub RequestJump(ByVal [step] As String)
      PendingStep = [step]
      'After this, the ApplyPendingJump method defined in derived class will be called.

      ApplyPendingJump()
    End Sub

    Protected Overridable Sub OnStepsLoaded(ByVal stepList As ArrayList, ByVal tableDefinition As TableDefinition2)
    End Sub

#Region "Control Events"

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
      Dim saved As System.Windows.Forms.Cursor = System.Windows.Forms.Cursor.Current

      ' The wait cursor covers the base load, and Finally restores the previous cursor even if
      ' loading throws.
      Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        MyBase.OnLoad(e)

      Finally
        System.Windows.Forms.Cursor.Current = saved
      End Try
    End Sub

#End Region

#Region "Validation methods"

    Protected Overridable Sub ValidateSteps(ByRef e As System.ComponentModel.CancelEventArgs)
    End Sub

#End Region

#Region "Utility"

    Private Function GetState(ByVal key As String, ByVal allUISettings As ColumnInfo()) As ColumnInfo

      Dim state As ColumnInfo
      ' The first entry whose Name equals key wins, and with no match the result is Nothing.
      For Each state In allUISettings
        If state.Name = key Then
          Return state
        End If
      Next
      Return Nothing

    End Function

    Friend Overridable Function GetQueryCrumbs() As ArrayList
      'stub to be implemented in derived class
      Return Nothing
    End Function

#End Region

#Region "Methods for UI history"

    Protected Sub CollectCrumb(ByVal stepName As String, ByRef uiStates As ArrayList)

      ' A step name with no breadcrumb is skipped, so the list can end up with fewer entries than
      ' calls.
      If BreadCrumbs.ContainsKey(stepName) Then
        uiStates.Add(BreadCrumbs(stepName))
      End If

    End Sub

#End Region

#Region "Control Events"

    Private Sub cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpButtonControl.Click

      HelpLauncher.ShowHelpTopic(CurrentStep, BaseClasses.Utils.StringUtils.InvariantUCase(CurrentStep.Name))

    End Sub

#End Region

  End Class

End Namespace
