Imports System.IO
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement

Namespace DesignerUI
    ''' <summary>
    ''' Worker of the Tables step: reads each chosen table from its database and links its
    ''' definition into the application's schema and writes it where the application keeps its
    ''' tables (the table definition file in its data access folder), then generates the data
    ''' access and business classes and the pages of those tables and hands the outcome to the step's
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
            Dim tableNames As New List(Of String)
            For Each table As TableToManage In _tablesToProcess
                Try
                    Dim scanned As TableSchemaManager = schemaMgr.ScanTable(table.TableName, table.Connection)
                    If scanned Is Nothing Then
                        errors.Add("The table " & table.TableName & " was not found in " & table.Connection.DatabaseName & ".")
                    Else
                        Dim definition As XmlTableDefinition = scanned.TableDefintionAccordingToSchema
                        Dim filePath As String = DesignerUtilities.GetDataAccessPath("", NameFormatter.GetTableFileName(definition.TableName))
                        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
                        definition.Definition.XmlDocument.Save(filePath)
                        Dim saved As New XmlTableDefinition(filePath)
                        saved.Connection = definition.Connection
                        schemaMgr.Link(saved)
                        tableNames.Add(definition.TableName)
                    End If
                Catch ex As Exception
                    errors.Add("Unable to read the table " & table.TableName & ": " & ex.Message)
                End Try
            Next
            Try
                DataAccessGenerator.GenerateAll(tableNames.ToArray(), DateTime.MaxValue, True, Nothing)
            Catch ex As Exception
                errors.Add("Unable to generate the data access classes: " & ex.Message)
            End Try
            ' The pages of each table, one of each kind the page definitions list and the options tick.
            Dim linked As New ArrayList()
            For Each definition As XmlTableDefinition In schemaMgr.GetCurrentlyLinkedTableDefinitions()
                If tableNames.Contains(definition.TableName) Then linked.Add(New Schema.TableDefinition2(definition))
            Next
            If Not WizardHelpers.GenerateTablePages(CType(linked.ToArray(GetType(Schema.TableDefinition2)), Schema.TableDefinition2()), Nothing, Nothing) Then
                errors.Add("Unable to generate the pages of the tables.")
            End If
            _Status = (errors.Count = 0)
            ReportProcessingDone(errors)
        End Sub
    End Class
End Namespace
