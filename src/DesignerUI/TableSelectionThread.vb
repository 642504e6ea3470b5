Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement

Namespace DesignerUI
    ''' <summary>
    ''' Worker of the Tables step: reads each chosen table from its database and links its
    ''' definition into the application's schema, then hands the outcome to the step's
    ''' ProcessingDone.
    ''' </summary>
    Public Class TableSelectionThread
        Inherits BaseAppWizardThread

        Private _tablesToProcess As ArrayList

        Public Sub New(ByVal appWizard As AppWizard, ByVal wizardStep As TableSelectionStep, ByVal tablesToProcess As ArrayList)
            _AppWizard = appWizard
            _WizardStep = wizardStep
            _tablesToProcess = tablesToProcess
        End Sub

        Protected Overrides Sub Process()
            Dim errors As New ArrayList()
            Dim schemaMgr As SchemaManager = _AppWizard.SchemaMgr
            For Each table As TableToManage In _tablesToProcess
                Try
                    Dim scanned As TableSchemaManager = schemaMgr.ScanTable(table.TableName, table.Connection)
                    If scanned Is Nothing Then
                        errors.Add("The table " & table.TableName & " was not found in " & table.Connection.DatabaseName & ".")
                    Else
                        schemaMgr.Link(scanned.TableDefintionAccordingToSchema)
                    End If
                Catch ex As Exception
                    errors.Add("Unable to read the table " & table.TableName & ": " & ex.Message)
                End Try
            Next
            _Status = (errors.Count = 0)
            ReportProcessingDone(errors)
        End Sub
    End Class
End Namespace
