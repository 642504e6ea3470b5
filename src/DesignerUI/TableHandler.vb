Imports System.IO
Imports GalvaVik.Designer

Namespace DesignerUI

    ''' <summary>
    ''' Edit > Delete on the database nodes of the Application Explorer: a custom query or a
    ''' database connection of the open application.
    ''' </summary>
    Friend NotInheritable Class TableHandler

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Deletes the selected custom query: its definition file (the node's Tag) after the user
        ''' confirms. Open work is saved first. True when the query was deleted.
        ''' </summary>
        Friend Shared Function DeleteQuery() As Boolean
            Const WizardName As String = "Delete Custom Query"
            Dim frmMain As Main.MainForm = Main.MainForm.Instance
            Dim queryNode As TypedTreeNode = CType(frmMain.objTreeView.SelectedNode, TypedTreeNode)
            If IsNothing(queryNode) OrElse IsNothing(queryNode.Tag) Then
                Return False
            End If
            Dim queryPath As String = CStr(queryNode.Tag)
            If MessageBox.Show("Are you sure you want to delete the custom query " & queryNode.Text & "?", WizardName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return False
            End If
            If Not FileMenuHandler.Save() Then
                Return False
            End If
            Try
                File.Delete(queryPath)
            Catch ex As Exception
                DesignerUtilities2.ShowMessage(frmMain, WizardName, " Failed to delete. " & ex.Message)
                Return False
            End Try
            queryNode.Remove()
            frmMain.MainEntityChangeHandler.RaiseEntityChangeEvent(frmMain, New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.Table, EntityChangeEventArgs.EntityAction.Deleted, queryPath, True))
            Return True
        End Function

        ''' <summary>
        ''' Removes the selected database connection (the node's Tag is its name) from the
        ''' application's Web.config after the user confirms. True when it was removed.
        ''' </summary>
        Friend Shared Function DeleteDatabaseConnection() As Boolean
            Const WizardName As String = "Delete Database Connection"
            Dim frmMain As Main.MainForm = Main.MainForm.Instance
            Dim connectionNode As TypedTreeNode = CType(frmMain.objTreeView.SelectedNode, TypedTreeNode)
            If IsNothing(connectionNode) OrElse IsNothing(connectionNode.Tag) Then
                Return False
            End If
            Dim connectionName As String = CStr(connectionNode.Tag)
            If MessageBox.Show("Are you sure you want to remove the database connection " & connectionName & " from the application?", WizardName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Return False
            End If
            If Not FileMenuHandler.Save() Then
                Return False
            End If
            If Not New DatabaseConnectionManager().RemoveConnection(connectionName) Then
                DesignerUtilities2.ShowMessage(frmMain, WizardName, " The application has no database connection named " & connectionName & ".")
                Return False
            End If
            connectionNode.Remove()
            frmMain.MainEntityChangeHandler.RaiseEntityChangeEvent(frmMain, New EntityChangeEventArgs(EntityChangeEventArgs.EntityType.DBConnection, EntityChangeEventArgs.EntityAction.Deleted, connectionName, True))
            Return True
        End Function

    End Class

End Namespace
