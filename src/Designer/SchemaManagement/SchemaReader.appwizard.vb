Namespace Designer.SchemaManagement

    Partial Public Class SchemaReader

        ''' <summary>
        ''' The names of the databases on the server, ordered by name. The server's own databases
        ''' (SQL Server: master, tempdb, model, msdb; MySQL: information_schema, mysql,
        ''' performance_schema, sys) are left out unless includeSystem is set. Oracle and Access
        ''' have no list of databases: Nothing.
        ''' </summary>
        Friend Function GetDatabaseNames(ByVal includeSystem As Boolean) As ArrayList
            Dim rows As DataTable
            Select Case _kind
                Case DatabaseKind.SqlServer
                    rows = Query("SELECT name AS DATABASE_NAME, CASE WHEN dbid <= 4 THEN 1 ELSE 0 END AS IS_SYSTEM FROM master.dbo.sysdatabases ORDER BY name")
                Case DatabaseKind.MySql
                    rows = Query("SELECT SCHEMA_NAME AS DATABASE_NAME, CASE WHEN SCHEMA_NAME IN ('information_schema', 'mysql', 'performance_schema', 'sys') THEN 1 ELSE 0 END AS IS_SYSTEM " & _
                                 "FROM information_schema.SCHEMATA ORDER BY SCHEMA_NAME")
                Case Else
                    Return Nothing
            End Select
            Dim result As New ArrayList()
            For Each row As DataRow In rows.Rows
                If includeSystem OrElse Convert.ToInt32(row("IS_SYSTEM"), Globalization.CultureInfo.InvariantCulture) = 0 Then
                    result.Add(Text(row, "DATABASE_NAME"))
                End If
            Next
            Return result
        End Function

    End Class

End Namespace
