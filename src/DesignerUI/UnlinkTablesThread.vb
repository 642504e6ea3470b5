Imports System.IO
Imports GalvaVik.Designer
Imports GalvaVik.Designer.SchemaManagement

Namespace DesignerUI
    ''' <summary>
    ''' Worker of the Tables step when tables leave the application: deletes the files of their
    ''' pages and their table definitions, then hands the outcome, with the tables removed, to
    ''' the step's UnlinkTablesProcessingDone.
    ''' </summary>
    Public Class UnlinkTablesThread
        Inherits BaseAppWizardThread

        ''' <summary>
        ''' The page file paths are deleted first, then each definition's FilePath; the tables to
        ''' remove are passed on unchanged to the step once the deletion ends.
        ''' </summary>
        Private _tableDefsToDelete As ArrayList
        Private _pageFilesToDelete As String()
        Private _tablesToRemove As ArrayList

        Public Sub New(ByVal appWizard As AppWizard, ByVal wizardStep As TableSelectionStep, ByVal tableDefsToDelete As ArrayList, _
                       ByVal pageFilesToDelete As String(), ByVal pagesToDelete As PreDefinedPageProperties(), ByVal tablesToRemove As ArrayList)
            _AppWizard = appWizard
            _WizardStep = wizardStep
            _tableDefsToDelete = tableDefsToDelete
            _pageFilesToDelete = pageFilesToDelete
            _tablesToRemove = tablesToRemove
        End Sub

        Protected Overrides Sub Process()
            Dim errors As New ArrayList()
            For Each fileName As String In _pageFilesToDelete
                DeleteFile(fileName, errors)
            Next
            For Each tableDef As XmlTableDefinition In _tableDefsToDelete
                DeleteFile(tableDef.FilePath, errors)
            Next
            ' Status is True only when no deletion failed. A failure does not stop the rest: with
            ' three files and one locked, two are still deleted, one message is returned and
            ' Status is False.
            _Status = (errors.Count = 0)
            Dim tableStep As TableSelectionStep = CType(_WizardStep, TableSelectionStep)
            ' The arguments go to UnlinkTablesProcessingDone through _AppWizard.Invoke in this
            ' order, and the tables to remove are handed on whether or not every deletion worked.
            _AppWizard.Invoke(tableStep.UnlinkTablesProcessingDone, New Object() {_Status, errors, _tablesToRemove})
        End Sub

        Private Shared Sub DeleteFile(ByVal fileName As String, ByVal errors As ArrayList)
            Try
                ' A missing file is skipped without error. Clearing the attributes first lets a
                ' read-only file be deleted, and any failure becomes one message that names the
                ' file.
                If File.Exists(fileName) Then
                    File.SetAttributes(fileName, FileAttributes.Normal)
                    File.Delete(fileName)
                End If
            Catch ex As Exception
                errors.Add("Unable to delete " & fileName & ": " & ex.Message)
            End Try
        End Sub
    End Class
End Namespace
