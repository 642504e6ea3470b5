Namespace DesignerUI


    ''' <summary>
    ''' Base for the page builder steps. It reaches the wizard through the shared dialog and holds
    ''' the shared helpers that build and parse database, table and field identifiers.
    ''' </summary>
    Partial Public Class PageBuilderBaseWizardStep
        Inherits TSWizards.BaseStep

#Region "Protected members"
        ' Place any public/protected functions or methods after this region. To access them,
        ' just call the function directly. Do not use the .Wizard property.

        Public ReadOnly Property CurrentWizardDialog() As PageBuilderWizardDialog
            Get
                ' Every step reads the same shared dialog, so this is Nothing until that dialog
                ' exists.
                Return PageBuilderWizardDialog.Instance
            End Get
        End Property

        Public ReadOnly Property CurrentWizard() As PageBuilderBaseWizard
            Get
                ' This assumes the wizard is the dialog's first child control; any other control
                ' there makes the cast fail.
                Return CType(CurrentWizardDialog.Controls(0), PageBuilderBaseWizard)
            End Get
        End Property

        Public ReadOnly Property IsEditMode() As Boolean
            Get
                Return Me.CurrentWizard.IsEditMode
            End Get
        End Property

        Protected Friend Property IsVisibleOnce() As Boolean = False

        '   IsVisibleOnce specifies whether or not the step has been visible to the user.  For 
        '   example, let's say there's a step between the Database step and Table step called
        '   Name.  On the Name step the user is asked to enter a default name for the table 
        '   names chosen in the Database/Table steps.  It would be nice if the Naming step only  
        '   appears when changes occur in the Table step.  If the user changes a table name, 
        '   then the default table name the user entered data in the Naming step is no longer
        '   valid and the Naming step should be displayed to allow the user to collect a new
        '   table name.  If the table select did not change on return, then the user's previous
        '   entry of the default table name is perfectly valid and the Naming step does not 
        '   need to appear.
        ' 
        '   To facilitate this logic, the following piece of code should be added to the 
        '   OnShowStep() for Naming step:
        ' 
        '       If Me.IsVisibleOnce = False Then
        '           Me.IsVisibleOnce = True
        '           Exit Sub
        '       End If
        ' 
        '   When the Tables step is shown, the code should be written to specify that it 
        '   changed as follows:
        ' 
        '       If Not Me.IsVisibleOnce Then
        '           Me.IsVisibleOnce = True
        '       Else
        '           'if something else changed, culminating in the Naming step getting hidden, 
        '                then set this to false
        ' 
        '               Me.IsVisibleOnce = False
        '       End If

        ' If the panel/wizard is simply being invoked to change a particular property
        ' and the entire wizard should not to be shown, then this variable is set to
        ' be True.
        Protected Friend Property ForceInitialize() As Boolean = False

        '   ShouldValidate specifies whether or not the current step will need to reset the data
        '   that belongs to downstream steps when the user selects Next.  For example, let's say
        '   the user selects a database on the DatabaseServer step, then selects tables this 
        '   sets the ShouldValidate for the Tables step to true.  Then, lets say the user selects
        '   Back and then changes the database.  At this point the ShouldValidate flag for both
        '   the Database and Tables step are set to true because the selected database/table were
        '   changed.

        Protected Friend Property ShouldValidate() As Boolean = True

        Protected Friend Property IsValidated() As Boolean = False

        Private _messageBoxErrorMsg As String
        Public Property MessageBoxErrorMsg() As String
            Get
                Return _messageBoxErrorMsg
            End Get
            Set(ByVal Value As String)
                _messageBoxErrorMsg = Value
            End Set
        End Property

        Private _messageBoxErrorCaption As String
        Public Property MessageBoxErrorCaption() As String
            Get
                Return _messageBoxErrorCaption
            End Get
            Set(ByVal Value As String)
                _messageBoxErrorCaption = Value
            End Set
        End Property

#End Region

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

        Protected Sub RaiseEntityChangeEvent(ByVal type As EntityChangeEventArgs.EntityType, ByVal action As EntityChangeEventArgs.EntityAction, ByVal name As String, Optional ByVal defer As Boolean = False)
            ' Steps that have never been shown raise no entity change events, and the event is
            ' dropped when no main form exists.
            If Not Me.IsVisibleOnce Then
                Exit Sub
            End If

            Dim newArgs As New EntityChangeEventArgs(type, action, name, defer)
            Dim m As GalvaVik.DesignerUI.Main.MainForm = GalvaVik.DesignerUI.Main.MainForm.Instance
            If (Not m Is Nothing) Then
                m.MainEntityChangeHandler.RaiseEntityChangeEvent(Me, newArgs)
            End If
        End Sub

        Public Shared Function GetLinkedOrUnlinkedTableDef(ByVal tableName As String, _
                                   ByVal connection As BaseClasses.Configuration.DatabaseConnection) _
                                        As GalvaVik.Designer.SchemaManagement.XmlTableDefinition
            Dim currentTabledef As GalvaVik.Designer.SchemaManagement.XmlTableDefinition
            currentTabledef = GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(tableName)
            If Not currentTabledef Is Nothing Then
                Return currentTabledef
            End If
            ' connection is dereferenced only on this fallback, when no linked definition exists
            ' for the table.
            currentTabledef = GalvaVik.Designer.SchemaManagement.SchemaManager.GetTableSchema( _
                                                            tableName, connection.ConnectionName, connection)
            Return currentTabledef
        End Function

        Public Shared Function GetSimpleTableNameFromCompoundTableName(ByVal compoundTablename As String) _
                                                                                            As String
            ' Any parse failure returns the argument as given, so a plain "Orders" comes back as
            ' "Orders".
            Try
                Dim simpleTablename As String
                Dim dbname As String
                ParseTableIdentifier(compoundTablename, dbname, simpleTablename)
                Return simpleTablename
            Catch ex As Exception
                Return compoundTablename
            End Try
        End Function
        Public Shared Function GetFieldNameFromTableAndFieldName(ByVal tableAndFieldName As String) _
                                                                                            As String
            Try
                Dim tablename, fieldName As String
                ' The first part goes to tablename and the second to fieldName. A three-part field
                ' identifier therefore yields the database and table names here.
                ParseTableIdentifier(tableAndFieldName, tablename, fieldName)
                Return fieldName
            Catch ex As Exception
                Return tableAndFieldName
            End Try
        End Function


        Public Shared Function GetTableNameFromTableAndFieldName(ByVal tableAndFieldName As String) _
                                                                                        As String
            Try
                Dim tablename, fieldName As String
                ParseTableIdentifier(tableAndFieldName, tablename, fieldName)
                Return tablename
            Catch ex As Exception
                Return tableAndFieldName
            End Try
        End Function

        ''' <summary>
        ''' Identifiers are the parts joined by this token. For example,
        ''' CreateFieldIdentifier("Sales", "Orders", "Id") gives
        ''' "Sales&lt;ISD_FIELD_SEP&gt;Orders&lt;ISD_FIELD_SEP&gt;Id". A name that itself contains
        ''' the token will not parse back to the same parts.
        ''' </summary>
        Private Const ITEM_PATH_SEPERATOR As String = "<ISD_FIELD_SEP>"

        Public Shared Function CreateFieldIdentifier(ByVal dbName As String, ByVal tableName As String, ByVal fieldName As String) As String

            Return String.Join(ITEM_PATH_SEPERATOR, New String() {dbName, tableName, fieldName})
        End Function

        Public Shared Function CreateFieldIdentifier(ByVal dbTable As GalvaVik.Designer.DatabaseTable, ByVal fieldName As String) As String
            ' A non-empty alias replaces the table name. Two aliases of one table therefore give
            ' different identifiers.
            Dim tableNameOrAlias As String = dbTable.TableName
            If Not dbTable.TableAlias Is Nothing AndAlso dbTable.TableAlias <> "" Then
                tableNameOrAlias = dbTable.TableAlias
            End If

            Return CreateFieldIdentifier(dbTable.DatabaseName, tableNameOrAlias, fieldName)
        End Function

        Public Shared Sub ParseFieldIdentifier(ByVal itemPath As String, ByRef dbName As String, ByRef tableName As String, ByRef fieldName As String)
            ' Split cuts on the whole separator string, not on single characters. Fewer than three
            ' parts makes items(2) throw, and any parts past the third are ignored.
            Dim items() As String = Split(itemPath, ITEM_PATH_SEPERATOR)
            dbName = items(0)
            tableName = items(1)
            fieldName = items(2)
        End Sub

        Public Shared Function CreateTableIdentifier(ByVal dbName As String, ByVal tableName As String) As String

            Return String.Join(ITEM_PATH_SEPERATOR, New String() {dbName, tableName})
        End Function

        Public Shared Function CreateTableIdentifier(ByVal dbTable As GalvaVik.Designer.DatabaseTable) As String
            ' Same alias rule as CreateFieldIdentifier, so table and field identifiers for an
            ' aliased table share their first two parts.
            Dim tableNameOrAlias As String = dbTable.TableName
            If Not dbTable.TableAlias Is Nothing AndAlso dbTable.TableAlias <> "" Then
                tableNameOrAlias = dbTable.TableAlias
            End If

            Return CreateTableIdentifier(dbTable.DatabaseName, tableNameOrAlias)
        End Function

        Public Shared Sub ParseTableIdentifier(ByVal itemPath As String, ByRef dbName As String, ByRef tableName As String)
            ' With no separator in itemPath, items(1) throws. The Get...From... helpers rely on
            ' that exception to return their input unchanged.
            Dim items() As String = Split(itemPath, ITEM_PATH_SEPERATOR)
            dbName = items(0)
            tableName = items(1)
        End Sub

        Protected Overridable Sub EnableOptionalBreadcrumbs(ByVal enableFlag As Boolean)
            ' The user probably requested changes that's taken us into a code path
            ' that doesn't involve breadcrumbs that the user viewed originally, so
            ' disable all breadcrumbs the user has not yet viewed.
            For Each breadCrumb As TSWizards.BreadCrumb In Me.CurrentWizard.GetOptionalStepBreadcrumbs()
                breadCrumb.SetEnabled((enableFlag))
            Next
        End Sub
    End Class


#Region "DatabaseServerSelection Wizard Step"

    ''' <summary>
    ''' Step that picks the database server and copies the chosen connection and credentials into
    ''' the shared dialog on validation.
    ''' </summary>
    Partial Public Class PageBuilderDatabaseServerStep
        Inherits PageBuilderBaseWizardStep

        Public Property ConnectionInformationChanged() As Boolean
            Get
                Return _ConnectionInformationChanged
            End Get
            Set(ByVal Value As Boolean)
                ' Any assignment, even False, marks the step for validation again.
                _ConnectionInformationChanged = Value
                Me.ShouldValidate = True
            End Set
        End Property

        Public ReadOnly Property CurrentServer() As String
            Get
                Return Me.DatabaseServerSelection1.CurrentServer
            End Get
        End Property

        Public Function CurrentConnection() As BaseClasses.Configuration.DatabaseConnection
            Return Me.DatabaseServerSelection1.CurrentConnection
        End Function

        Public Sub SuspendChangeNotification()
            ' Calls nest: notifications stay suspended until every Suspend has a matching Resume.
            Me._suspendChangeNotification += 1
        End Sub

        Public Sub ResumeChangeNotification()
            ' An unmatched Resume leaves the count at zero instead of going negative.
            If (Me._suspendChangeNotification > 0) Then
                Me._suspendChangeNotification -= 1
            End If
        End Sub

        Public Function IsChangeNotificationSuspended() As Boolean
            Return (Me._suspendChangeNotification > 0)
        End Function

#Region "Base Wizard Step Members"
        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.InitializeUI()
        End Sub

        Private Sub InitializeUI()
            Dim userDescription As String = _
               "The user name and password information is used by:<br><br>" & _
               "*    GalvaVik Designer to retrieve the database schema to help you<br>" & _
               "      create user interface pages containing database information. No<br>" & _
               "      changes to the database are made during this retrieval process.<br>" & _
               "*    GalvaVik Designer to create a set of stored procedures when<br>" & _
               "      generating the application.<br>" & _
               "*    The generated application to display and edit data."

            Me.userDescriptionTip.InfoText = userDescription
            Try
                Me.CurrentWizard.Cursor = Cursors.WaitCursor
                ' A full initialize happens on first display or when ForceInitialize is set.
                ' ForceInitialize is cleared here so it applies only once.
                If Not Me.IsVisibleOnce OrElse Me.ForceInitialize Then
                    Me.IsVisibleOnce = True
                    Me.ForceInitialize = False
                    Me.SuspendChangeNotification()
                    Me.DatabaseServerSelection1.Initialize(True)
                    ' The dialog's stored connection is reselected while notifications are
                    ' suspended.
                    Me.DatabaseServerSelection1.SelectSpecifiedServer(PageBuilderWizardDialog.Instance.CurrentDBConnection)
                    Me.ResumeChangeNotification()

                    ' After a full reinitialize, downstream steps must revalidate against the
                    ' reselected server.
                    Me.ShouldValidate = True

                Else
                    Me.SuspendChangeNotification()
                    ' Later visits keep the user's current selection and only refresh the control.
                    Me.DatabaseServerSelection1.Initialize(False)
                    Me.ResumeChangeNotification()
                End If

                'if the tables list not part of the current panel then allow modification of the database connection
                If PageBuilderWizardDialog.Instance.DBTables.Count > 0 Then
                    Me.DatabaseServerSelection1.Enabled = False
                Else
                    Me.DatabaseServerSelection1.Enabled = True
                End If
            Catch ex As Exception
            Finally
                Me.CurrentWizard.Cursor = Cursors.Default
            End Try

            Exit Sub
        End Sub

        Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
            Try
                MyBase.OnShowStep(e)
                Me.SuspendLayout()
                ' InitializeUI also runs from the constructor; IsVisibleOnce makes this repeat
                ' call the lighter path.
                InitializeUI()

                Dim stepWizard As PageBuilderBaseWizard = CType(Wizard, PageBuilderBaseWizard)

                If Me.IsEditMode OrElse Me.IsVisibleOnce Then
                    ' Finish needs at least one table already on the panel.
                    If Me.CurrentWizardDialog.DBTables.Count > 0 Then
                        Me.CurrentWizard.FinishEnabled = True
                    Else
                        Me.CurrentWizard.FinishEnabled = False
                    End If
                Else
                    Me.CurrentWizard.FinishEnabled = False
                End If
                'FinishEnabled for this step needs to be modified after the first step is shown
                Me.IsVisibleOnce = True

                Dim ts As TimeSpan
                PageBuilderWizardDialog.Instance.EndTime = Now
                ts = PageBuilderWizardDialog.Instance.EndTime.Subtract(PageBuilderWizardDialog.Instance.StartTime)


                Me.ResumeLayout(True)
            Catch ex As Exception
                GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "Panel Wizard", ex.Message)
            End Try
        End Sub

        Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
            ' This is set before the server check, so it is True even when the step is cancelled.
            Me.IsValidated = True
            Try
                Me.Wizard.Cursor = Cursors.WaitCursor

                ' Cancelling does not stop the method: the connection and credentials below are
                ' still stored.
                If Not DatabaseServerSelection1.ValidateCurrentServer Then
                    e.Cancel = True
                End If

                ' db1 is dereferenced below whenever a connection is already stored, so it must
                ' not be Nothing on that path.
                Dim db1 As BaseClasses.Configuration.DatabaseConnection = Me.DatabaseServerSelection1.GetCurrentConnectionWithCredentials()

                ' The stored connection is replaced only when the server name differs. Credentials
                ' are copied afterwards, so a replacement connection still receives the entered
                ' user name, password and integrated security setting.
                If Not PageBuilderWizardDialog.Instance.CurrentDBConnection Is Nothing AndAlso db1.DatabaseServer <> PageBuilderWizardDialog.Instance.CurrentDBConnection.DatabaseServer Then
                    'user may never have gotten a chance to store db values
                    'now we must to be sure that we are working with a valid database
                    PageBuilderWizardDialog.Instance.CurrentDBConnection = Me.DatabaseServerSelection1.CurrentConnection
                End If

                If Not PageBuilderWizardDialog.Instance.CurrentDBConnection Is Nothing Then
                    PageBuilderWizardDialog.Instance.CurrentDBConnection.UserName = db1.UserName
                    PageBuilderWizardDialog.Instance.CurrentDBConnection.Password = db1.Password
                    PageBuilderWizardDialog.Instance.CurrentDBConnection.IntegratedSecurity = db1.IntegratedSecurity

                Else
                    ' With nothing stored yet, the credentialed connection itself becomes the
                    ' dialog's connection.
                    PageBuilderWizardDialog.Instance.CurrentDBConnection = db1
                End If
            Finally
                Me.Wizard.Cursor = Cursors.Default
            End Try
        End Sub
#End Region

#Region " Public Functions and Properties "
        Public ReadOnly Property DefaultConnections(Optional ByVal showList As Boolean = True) As BaseClasses.Configuration.DatabaseConnection()
            Get
                ' showList is passed through unchanged to the selection control's default
                ' property.
                Return Me.DatabaseServerSelection1.DefaultConnections(showList)
            End Get
        End Property
#End Region

        Public Sub GenericEnterHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, userDescriptionTip.KeyDown
            If e.KeyCode = Keys.Enter Then
                ' Enter on the step or its info tip acts as Next, and Handled keeps the key from
                ' being processed further.
                OnNext()
                e.Handled = True
            End If
        End Sub
        Private _connectedServerselectIndexChanged As Boolean = False
        Private _suspendChangeNotification As Integer = 0
        Private _lstConnectedServersJustGotClick As Boolean = True
        Private _completelyIgnoreServerSelect As Boolean = False
        Private _ConnectionInformationChanged As Boolean = False
    End Class

#End Region

#Region "Wizard Finish Step"

    ''' <summary>
    ''' Last step: Finish is on and Next is off from construction.
    ''' </summary>
    Partial Public Class PageBuilderWizardFinishStep
        Inherits PageBuilderBaseWizardStep

        Public Sub New()
            MyBase.New()

            ' Cannot take this in InitializeUI() because that method gets called more
            ' than once thereby springing surprises on the developer.
            InitializeComponent()

            ' CurrentWizard is resolved in the constructor, so the dialog and its wizard must
            ' already exist when this step is created.
            Me.CurrentWizard.FinishEnabled = True
            Me.CurrentWizard.NextEnabled = False
        End Sub

    End Class

#End Region

End Namespace
