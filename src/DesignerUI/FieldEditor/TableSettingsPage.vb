' Keeps a table settings page in step with the table it shows. CheckOutTable records the schema
' cache and the table. When the page becomes visible with a refresh pending, the table is passed
' on to the query page. CompleteWithResult finishes a check-in and then releases whichever thread
' is waiting on the AutoResetEvent.
#Region " Imports "

Imports System.Threading
Imports GalvaVik.Designer.Schema

#End Region

Namespace DesignerUI.FieldEditor

    Partial Friend Class TableSettingsPage

        Friend Schema As ApplicationDataCache
        Friend TableInfo As GalvaVik.Designer.DesignerOptions
        Friend IsLoaded As Boolean
        Friend ShouldRefresh As Boolean
        Friend ToolTips As TypedTreeNode

        Friend Shared PageCount As Integer = 0
        Friend Shared Note As String = ""

        Friend Sub CompleteWithResult(ByVal sender As Object, ByVal eventArgs As EntityChangeEventArgs, ByRef evWaitCallBackCompleted As AutoResetEvent)
            CheckInTable(sender, eventArgs)

            ' Set comes after CheckInTable, so a thread blocked on this event resumes only once
            ' the check-in has run.
            evWaitCallBackCompleted.Set()
        End Sub

        Private Sub CheckInTable(ByVal sender As Object, ByVal eventArgs As EntityChangeEventArgs)
        End Sub

        ''' <summary>
        ''' Schema and TableInfo stored here are the values UpdateTableView later hands to the query
        ''' page.
        ''' </summary>
        Private Sub CheckOutTable(ByVal manager As ApplicationDataCache, ByVal info As GalvaVik.Designer.DesignerOptions)
            Me.Schema = manager
            Me.TableInfo = info
        End Sub

        Friend Sub DisplayPageControl(ByVal tableMgr As SchemaHelpers.ColumnInfo)
        End Sub

        Friend Sub ValidateNames(ByVal firstName As String, ByVal secondName As String)
        End Sub

        Friend Sub OnPageVisibleChanged(ByVal sender As Object, ByVal evArgs As EventArgs)
            'If the table view is visible and needs to be updated then update.
            If Me.Visible AndAlso Me.ShouldRefresh Then
                ' A refresh requested while the page is hidden waits for the next time this
                ' handler sees the page visible.
                Me.UpdateTableView()
            End If
        End Sub

        ''' <summary>
        ''' Hands the current table to the query page and clears the pending refresh; with no table
        ''' nothing is shown.
        ''' </summary>
        Private Sub UpdateTableView()
            ' The flag is cleared before the null check, so a page with no table does not keep
            ' trying to refresh on each visibility change.
            Me.ShouldRefresh = False
            If Me.TableInfo Is Nothing Then Return
            QueryPageField.NotifyTableChanged(Nothing, Me.Schema, Me.TableInfo, Me.TableInfo.TableName)
        End Sub

    End Class

End Namespace
