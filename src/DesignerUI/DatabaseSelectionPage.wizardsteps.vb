Imports GalvaVik.Designer

Namespace DesignerUI

Partial Friend Class DatabaseSelectionPage

    ''' <summary>Creates the page's controls: the tip picture and icon, and the table selector filling the page.</summary>
    Private Sub InitAllObj()
        Me.Components = New System.ComponentModel.Container()
        Me.BulbPictureBoxField = New System.Windows.Forms.PictureBox()
        Me.InfoTip1 = New InfoIconControl()
        Me.UserDatabaseTableSelectorField = New TableSelectionPanel2()
        Me.SuspendLayout()
        Me.BulbPictureBoxField.Name = "BulbPictureBoxField"
        Me.BulbPictureBoxField.Location = New System.Drawing.Point(8, 8)
        Me.BulbPictureBoxField.Size = New System.Drawing.Size(16, 16)
        Me.InfoTip1.Name = "InfoTip1"
        Me.InfoTip1.Location = New System.Drawing.Point(28, 8)
        Me.UserDatabaseTableSelectorField.Name = "UserDatabaseTableSelectorField"
        Me.UserDatabaseTableSelectorField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(Me.UserDatabaseTableSelectorField)
        Me.Controls.Add(Me.InfoTip1)
        Me.Controls.Add(Me.BulbPictureBoxField)
        Me.Name = "DatabaseSelectionPage"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>The page starts with no connections and no tables waiting to be added.</summary>
    Private Sub InitLocals()
        DatabaseConnections = New BaseClasses.Configuration.DatabaseConnection() {}
        PendingTables = New ArrayList()
    End Sub

    ''' <summary>
    ''' The tables, views and custom queries listed in the selector (server, database, group,
    ''' table), only the checked ones when checkedOnly is set: DisplayName is the server, Caption
    ''' the database, Description and Alias the table.
    ''' </summary>
    Private Function GetSelectedDatasources(ByVal checkedOnly As Boolean) As Designer.ColumnInfo()
        Dim result As New List(Of Designer.ColumnInfo)()
        For Each serverNode As TreeNode In UserDatabaseTableSelectorField.tvAvailableTables.Nodes
            For Each databaseNode As TreeNode In serverNode.Nodes
                Dim connection As BaseClasses.Configuration.DatabaseConnection = TryCast(databaseNode.Tag, BaseClasses.Configuration.DatabaseConnection)
                If connection Is Nothing Then Continue For
                For Each groupNode As TreeNode In databaseNode.Nodes
                    For Each tableNode As TreeNode In groupNode.Nodes
                        If checkedOnly AndAlso Not tableNode.Checked Then Continue For
                        Dim entry As New Designer.ColumnInfo()
                        entry.DisplayName = connection.DatabaseServer
                        entry.Caption = connection.DatabaseName
                        entry.Description = tableNode.Text
                        entry.Alias = tableNode.Text
                        entry.TableType = GroupType(groupNode.Text)
                        result.Add(entry)
                    Next
                Next
            Next
        Next
        Return result.ToArray()
    End Function

    Private Shared Function GroupType(ByVal group As String) As TableDefinition2.TABLETYPES
        If group = TableSelectionPanel2.ViewsGroup Then Return TableDefinition2.TABLETYPES.VIEW
        If group = TableSelectionPanel2.CustomQueriesGroup Then Return TableDefinition2.TABLETYPES.VIRTUAL
        Return TableDefinition2.TABLETYPES.GENERIC
    End Function

End Class

End Namespace
