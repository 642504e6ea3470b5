Namespace Designer

    ''' <summary>
    ''' The class names generated for a table, which a customization's ${${Var}ClassName} and
    ''' ${${Var}RecordClassName} placeholders stand for.
    ''' </summary>
    Friend Class TableAccessInfo

        Friend Function GetTableAccessClassName(ByVal tableName As String, ByVal connection As BaseClasses.Configuration.DatabaseConnection) As String
            Return NamingPolicy.GetTableAccessClassName(tableName, connection, False)
        End Function

        Friend Function GetRecordClassName(ByVal tableName As String) As String
            Return NamingPolicy.GetRecordClassName(tableName)
        End Function

    End Class

End Namespace
