' Builds the "Pages" DataTable that holds page rows with their permission values, and copies one
' such row into another. CopyPageRow reads and writes every column by the names CreatePagesTable
' defines, so both rows must come from tables with this schema.
Namespace DesignerUI

Friend Class PageTableFactory

    Friend Shared Function CreatePagesTable() As DataTable
        Dim table As New DataTable("Pages")
        table.Columns.Add(New DataColumn("Select", GetType(Boolean)))
        Dim keys() As DataColumn
        Dim folderColumn As New DataColumn("FolderName", GetType(String))
        table.Columns.Add(folderColumn)
        table.Columns.Add(New DataColumn("PageName", GetType(String)))
        table.Columns.Add(New DataColumn("Permissions", GetType(String)))
        table.Columns.Add(New DataColumn("PermissionsChanged", GetType(Boolean)))
        table.Columns.Add(New DataColumn("PermissionsCode", GetType(String)))
        table.Columns.Add(New DataColumn("InitialPermissions", GetType(String)))
        table.Columns.Add(New DataColumn("PagePath", GetType(String)))
        ' FolderName and PageName together are the key, so a folder may hold many pages. Adding a
        ' second row with the same FolderName and PageName throws ConstraintException.
        keys = New DataColumn() {folderColumn, table.Columns("PageName")}
        ' Setting the key also makes FolderName and PageName reject DBNull, so every added row
        ' needs both values.
        table.PrimaryKey = keys
        Return table
    End Function

    ''' <summary>
    ''' Copies all eight columns by name; a column added to CreatePagesTable is not copied unless a
    ''' line is added here.
    ''' </summary>
    Friend Shared Function CopyPageRow(ByVal source As DataRow, ByRef target As DataRow) As Object
        target("Select") = source("Select")
        ' If target already belongs to a keyed table, giving it another row's FolderName and
        ' PageName pair throws ConstraintException.
        target("PageName") = source("PageName")
        target("FolderName") = source("FolderName")
        target("Permissions") = source("Permissions")
        target("PermissionsCode") = source("PermissionsCode")
        target("PermissionsChanged") = source("PermissionsChanged")
        target("InitialPermissions") = source("InitialPermissions")
        target("PagePath") = source("PagePath")
    End Function

End Class

End Namespace
