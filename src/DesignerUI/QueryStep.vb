' Hosts the query panel step of the page builder wizard. OnShowStep initializes the embedded query
' panel under a wait cursor and enables Finish. UpdateQueryDef copies the dialog's QueryDef onto
' the record and asks the dialog to link its tables, but only for single-table wizards with no
' named query that are not custom-query wizards. OnValidateStep adds foreign-key clauses when
' several tables are used without a query definition, then blocks leaving the step if those tables
' still have no WHERE clause.
Imports GalvaVik.Designer.ComponentDefinitions
Imports GalvaVik.Designer
Imports System.ComponentModel
Imports TSWizards

Namespace DesignerUI

Partial Public Class QueryStep
    Inherits PageBuilderBaseWizardStep

    ' Constants used to determin the Y location of the Query Panel
    Private Const QP_TOP_VPKPROMPT As Integer = 82
    Private Const QP_TOP_NO_VPKPROMPT As Integer = 21

    Public Property StepDescriptionText() As String
        Get
            Return lblStepDescription.Text
        End Get
        Set(ByVal Value As String)
            lblStepDescription.Text = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        Try

            MyBase.OnShowStep(e)

            ' The Finally below restores the default cursor even if initialization throws.
            CurrentWizard.Cursor = System.Windows.Forms.Cursors.WaitCursor

            SuspendLayout()

            ' InitializeUI catches its own errors and resets the cursor in its own Finally, so the
            ' wait cursor is already cleared before ResumeLayout runs.
            Me.InitializeUI()
            ' Finish is enabled even when the query panel failed to initialize, because
            ' InitializeUI swallows that exception.
            CurrentWizard.FinishEnabled = True

            ResumeLayout(True)

        Catch ex As Exception
            DesignerUtilities2.ShowMessage(Me, "Application Wizard", ex.Message)
        Finally
            CurrentWizard.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Public Sub InitializeUI()

        Try
            Me.PageBuilderQueryPanel1.Initialize()


        Catch ex As Exception
            DesignerUtilities2.ShowMessage(Me, "Application Wizard", ex.Message)

        Finally
            CurrentWizard.Cursor = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    Public Sub UpdateQueryDef()

        Dim [alias] As String
        Dim tableName As String
        Dim qDef As ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
        Dim tableNames As ArrayList


        If Not PageBuilderWizardDialog.Instance.MultipleTablesUsed() AndAlso _
            PageBuilderWizardDialog.Instance.QueryName = "" AndAlso _
            PageBuilderWizardDialog.Instance.CurrentWizardType <> PageBuilderWizardDialog.WizardType.CustomQuery Then

            PageBuilderWizardDialog.Instance.record.QueryDef = PageBuilderWizardDialog.Instance.QueryDef
            qDef = PageBuilderWizardDialog.Instance.record.QueryDef

            tableNames = New ArrayList()
            If Not qDef Is Nothing Then
                ' Keys of the alias table are table names and values are aliases; the aliases, not
                ' the table names, are passed on. A null qDef skips linking entirely.
                For Each tableName In qDef.GetAllTableAliases().Keys
                    [alias] = CType(qDef.GetAllTableAliases()(tableName), String)
                    tableNames.Add([alias])
                Next
                PageBuilderWizardDialog.Instance.EnsureAllTablesAreLinked(tableNames)
            End If

        End If

    End Sub

    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Foreign-key clauses are added only when no query definition exists yet.
        If Me.CurrentWizardDialog.QueryDef Is Nothing AndAlso _
                PageBuilderWizardDialog.Instance.MultipleTablesUsed() Then
            PageBuilderQueryPanel1.AddFKClauses()
        End If

        ' QueryDef is read again here, so clauses just added by AddFKClauses can let the step
        ' pass. Example: two tables with zero WHERE clauses returns the user to this step, shows
        ' the warning and cancels.
        If Me.CurrentWizardDialog.MultipleTablesUsed() AndAlso _
            (Me.CurrentWizardDialog.QueryDef Is Nothing OrElse _
             Me.CurrentWizardDialog.QueryDef.whereClauses.Count = 0) Then
            ' Jumping back first keeps this step on screen while the warning is shown; e.Cancel
            ' stops the wizard from moving on.
            CurrentWizard.JumpToStep(Me)
            MessageBox.Show(Me, "This panel includes multiple database tables but has no ""join criteria"" linking them, so no data is likely to be returned." & ControlChars.Cr & ControlChars.Lf & "Please add a ""WHERE clause"" that relates the two tables.", "Missing ""join"" criteria", MessageBoxButtons.OK)
            e.Cancel = True
        End If

    End Sub 'OnValidateStep

End Class

End Namespace
