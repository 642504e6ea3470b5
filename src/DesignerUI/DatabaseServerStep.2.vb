' Supplies the wizard step where the user chooses database servers and connections, delegating the
' actual selection to an embedded selection control. Showing the step initializes the control only
' on the first visit or after a forced reinitialization. Leaving the step validates the selection
' only while ShouldValidate is set. Events from the control toggle the wait cursor, mark the step
' for revalidation, and pass connection changes to the other steps through RaiseEntityChangeEvent.
' In return, the step reinitializes itself when another step reports a change to a server,
' connection, table or all entities.
#Region " Imports "
Imports GalvaVik.Designer
Imports GalvaVik.Designer.Logging
#End Region

Namespace DesignerUI

    Partial Public Class DatabaseServerStep
        Inherits BaseAppWizardStep

        Public Sub New(ByVal isEditMode As Boolean)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Stored through the base property, which OnNext reads to decide whether the
            ' application directory must exist.
            Me.IsEditMode = isEditMode

            ' Fixed step names that this step moves to on Next and Back.
            NextStep = "Step4"
            PreviousStep = "Step2"
            InitializeUI()
        End Sub

        Private Sub InitializeUI()
            Dim description As String
            ' The text uses HTML line breaks, so the tip control is expected to render markup.
            description = "The user name and password information is used by:<br>" & _
            "<br>*    GalvaVik Designer to retrieve the database schema to help you<br>" & _
            "      create web pages containing database information. No changes<br>" & _
            "      to the database are made during this retrieval process.<br>" & _
            "*    GalvaVik Designer to create a set of stored procedures when<br>" & _
            "      generating your application. <br>" & _
            "*    Your application to display and edit data."
            Me.userDescriptionTip.InfoText = description
        End Sub

        Public Overloads Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
            Try
                MyBase.OnShowStep(e)
                Me.SuspendLayout()

                Initialize()
                ' Finish is turned off only when the wizard is creating a new application;
                ' otherwise it stays enabled.
                Me.Wizard.FinishEnabled = True
                If CType(Me.Wizard, AppWizard).Mode = AppWizard.EditMode.NewApplication Then
                    Me.Wizard.FinishEnabled = False
                End If
                CType(Me.Wizard, AppWizard).lblNextDescription.Text = "Click Next to use the above database server(s) in your application."
                Me.ResumeLayout(True)
            Catch ex As Exception
                ' Errors while showing the step appear as a message box instead of propagating to
                ' the wizard.
                DesignerUtilities2.ShowMessage(Me.Wizard.Parent, "Application Wizard", ex.Message)
            End Try
        End Sub
        Private Sub Initialize()

            Try
                Me.Wizard.Cursor = Cursors.WaitCursor
                ' Initialization happens on the first show, or when HandleEntityChange has set
                ' ForceInitialize after an outside change.
                If (Not Me.IsVisibleOnce) _
                            OrElse ForceInitialize Then
                    Me.IsVisibleOnce = True
                    Me.ForceInitialize = False
                    userDatabaseServerSelection1.Initialize(True)
                    ' A freshly initialized control must be validated again before the user can
                    ' leave the step.
                    Me.ShouldValidate = True
                End If
            Catch ex As Exception
                'do nothing 
            Finally
                ' The cursor is reset even when initialization throws, and that exception is
                ' swallowed.
                Me.Wizard.Cursor = Cursors.Default
            End Try

        End Sub
        Public Overloads Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)

            ' Assumed valid unless the check below fails; when ShouldValidate is False the step
            ' counts as validated without any check.
            Me.IsValidated = True
            Try
                Me.Wizard.Cursor = Cursors.WaitCursor

                If Me.ShouldValidate Then
                    If Not Me.IsVisibleOnce Then
                        ' Validation can be reached before the step was ever displayed, so the
                        ' control is initialized first.
                        OnShowStep(Nothing)
                    End If
                    If Not userDatabaseServerSelection1.ValidateSelection() Then
                        Me.IsValidated = False
                        e.Cancel = True
                        Dim currentWizard As AppWizard = CType(Me.Wizard, AppWizard)
                        ' Re-enables the wizard that OnNext disabled and brings this step back
                        ' into view so the user can correct the selection.
                        currentWizard.Enabled = True
                        If Not currentWizard.CurrentStep Is Me Then
                            currentWizard.JumpToStep(Me)
                        End If
                        ' Exiting early still runs the Finally block, which restores the cursor.
                        Exit Sub
                    End If
                    ' Later validations are skipped until a connection change sets ShouldValidate
                    ' again.
                    Me.ShouldValidate = False

                    LogCurrentConnection()
                End If
            Finally
                Me.Wizard.Cursor = Cursors.Default
            End Try
        End Sub
        Private Sub LogCurrentConnection()
            ' Do not log the DB password 
            Dim strCurrentConn As String = userDatabaseServerSelection1.CurrentConnection.TypeOfServer.ToString() + "," + userDatabaseServerSelection1.CurrentConnection.DatabaseServer
            TracingUtils.LogTracingMessage("Application Wizard" + ":" + Me.Name + ":" + strCurrentConn, False)
        End Sub

        Protected Overrides Sub SuccessfulProcessingCleanup()
        End Sub

        Protected Overrides Function ShouldEntityChangeForceReinitalize(ByVal sender As Object, ByVal e As EntityChangeEventArgs) As Boolean
            ' Changes raised by this step are ignored. For example, a Table change from another
            ' step returns True, which sets ForceInitialize.
            If Not sender Is Me Then
                Select Case e.Type
                    Case EntityChangeEventArgs.EntityType.DBServer, _
                            EntityChangeEventArgs.EntityType.DBConnection, _
                            EntityChangeEventArgs.EntityType.Table, _
                            EntityChangeEventArgs.EntityType.All
                        Return True
                End Select
            End If
            Return False
        End Function
#Region " UserDatabaseServerSelection Event Handlers "

        '------------------------------------------------
        ' Start Processing Event 
        '------------------------------------------------
        Public Sub StartProcessing(ByVal sender As Object, ByVal e As System.EventArgs) Handles userDatabaseServerSelection1.StartProcessing
            Me.Wizard.Cursor = Cursors.WaitCursor
        End Sub
        '------------------------------------------------
        ' End Processing Event 
        '------------------------------------------------
        Public Sub EndProcessing(ByVal sender As Object, ByVal e As System.EventArgs) Handles userDatabaseServerSelection1.EndProcessing
            Me.Wizard.Cursor = Cursors.Default
        End Sub
        '------------------------------------------------
        ' Changing Database In Existin Connection Event 
        '------------------------------------------------
        Public Sub DatabaseChangingInConnection(ByVal sender As Object, ByVal e As System.EventArgs) Handles userDatabaseServerSelection1.ChangingDatabaseInConnection
            ' Marks the whole wizard for reinitialization, not just this step.
            CType(Me.Wizard, AppWizard).ShouldReinitialize = True
        End Sub
        '------------------------------------------------
        ' Connection Information changed
        '------------------------------------------------
        Public Sub ConnectionInformationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles userDatabaseServerSelection1.ConnectionChanged
            ' Any connection edit forces validation again on the next Next.
            Me.ShouldValidate = True
            If Not e Is Nothing AndAlso TypeOf (e) Is EntityChangeEventArgs Then
                Dim event_args As EntityChangeEventArgs = CType(e, EntityChangeEventArgs)
                ' Only event arguments carrying entity details are passed on; a plain EventArgs
                ' only triggers revalidation.
                Me.RaiseEntityChangeEvent(event_args.Type, event_args.Action, event_args.Name, event_args.Defer)
            End If
        End Sub
        '------------------------------------------------
        ' a database connectio validation failed
        '------------------------------------------------
        Public Sub ConnectionValidationFailed(ByVal sender As Object, ByVal e As System.EventArgs) Handles userDatabaseServerSelection1.ConnectionValidationFailed
            Dim currentWizard As AppWizard = CType(Me.Wizard, AppWizard)
            If Not currentWizard.CurrentStep Is Me Then
                ' Brings the user back to this step when validation fails while another step is
                ' current.
                currentWizard.JumpToStep(Me)
            End If
        End Sub
#End Region

#Region " Public Methods "
        Public Sub MenuHandler(ByVal createNewConnection As Boolean)
            userDatabaseServerSelection1.MenuHandler(createNewConnection)
        End Sub
#End Region

#Region " New API exposed by this step "
        Public ReadOnly Property DefaultConnections(Optional ByVal showList As Boolean = True) As BaseClasses.Configuration.DatabaseConnection()
            Get
                ' Passes the optional list flag through unchanged to the selection control.
                Return userDatabaseServerSelection1.DefaultConnections(showList)
            End Get
        End Property
#End Region
    End Class
End Namespace
