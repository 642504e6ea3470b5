' Creates the page-permission table and copies its rows between tables of the same shape; both
' methods depend on the same eight column names, so a column added to the table must also be
' copied here.
Namespace DesignerUI
Public Class PageSecurityUtils
	''' <summary>
	''' Builds an empty "Pages" table. FolderName (the page's path in the application) is the primary
	''' key, so a second row for the same page cannot be added.
	''' </summary>
	Public Shared Function GetInitializedPageSecurityDataTable() As DataTable
		Dim dataTable As New DataTable("Pages")
		dataTable.Columns.Add(New DataColumn("Select", GetType(Boolean)))
		Dim nameColumn As New DataColumn("PageName", GetType(String))
		dataTable.Columns.Add(nameColumn)
		dataTable.Columns.Add(New DataColumn("FolderName", GetType(String)))
		dataTable.Columns.Add(New DataColumn("Permissions", GetType(String)))
		dataTable.Columns.Add(New DataColumn("PermissionsChanged", GetType(Boolean)))
		dataTable.Columns.Add(New DataColumn("PermissionsCode", GetType(String)))
		dataTable.Columns.Add(New DataColumn("InitialPermissions", GetType(String)))
        dataTable.Columns.Add(New DataColumn("PagePath", GetType(String)))
		' In Visual Basic, pk(0) declares a one-element array, so the key is FolderName alone.
		Dim pk(0) As DataColumn
		pk(0) = dataTable.Columns("FolderName")
		dataTable.PrimaryKey = pk
		Return dataTable
	End Function

    ''' <summary>
    ''' Copies each column by name, so destRow's table must have all eight columns. If destRow is
    ''' already in a keyed table, a FolderName held by another row there breaks the unique key.
    ''' </summary>
    Public Shared Function CopyPageSecurityDataTableRow(ByVal sourceRow As DataRow, ByRef destRow As DataRow)
        destRow.Item("Select") = sourceRow.Item("Select")
        destRow.Item("PageName") = sourceRow.Item("PageName")
        destRow.Item("FolderName") = sourceRow.Item("FolderName")
        destRow.Item("Permissions") = sourceRow.Item("Permissions")
        destRow.Item("PermissionsCode") = sourceRow.Item("PermissionsCode")
        destRow.Item("PermissionsChanged") = sourceRow.Item("PermissionsChanged")
        destRow.Item("InitialPermissions") = sourceRow.Item("InitialPermissions")
        destRow.Item("PagePath") = sourceRow.Item("PagePath")
    End Function

End Class
End Namespace
