' Shared string constants used by code generation: procedure name parts (Add, Get, Update, Delete
' and their record, list, stats, export and drill-down forms), the id column name, the SQL script
' file names, the checksum and timestamp column names, and the Custom and None kind names.
Namespace Designer.CodeGenerator
Friend Class SqlNames
    Friend Const Add As String = "Add"
    Friend Const [Get] As String = "Get"
    Friend Const Update As String = "Update"
    Friend Const Delete As String = "Delete"
    Friend Const AddRecord As String = "AddRecord"
    Friend Const GetRecord As String = "GetRecord"
    Friend Const UpdateRecord As String = "UpdateRecord"
    Friend Const DeleteRecord As String = "DeleteRecord"
    Friend Const GetCon As String = "GetCon"
    Friend Const DeleteRecords As String = "DeleteRecords"
    Friend Const DrillDown As String = "DrillDown"
    Friend Const Export As String = "Export"
    Friend Const GetList As String = "GetList"
    Friend Const GetStats As String = "GetStats"


    Friend Const IdColumn As String = "ID"

    ''' <summary>
    ''' Script file names follow an sp_ prefix with underscores between words, e.g.
    ''' sp_delete_records.sql pairs with DeleteRecords and sp_get_list.sql with GetList.
    ''' </summary>
    Friend Const LogScript As String = "sp_log.sql"
    Friend Const AddScript As String = "sp_add.sql"
    Friend Const DeleteScript As String = "sp_delete.sql"
    Friend Const GetScript As String = "sp_get.sql"
    Friend Const DeleteRecordsScript As String = "sp_delete_records.sql"
    Friend Const UpdateScript As String = "sp_update.sql"
    Friend Const DrillDownScript As String = "sp_drill_down.sql"
    Friend Const ExportScript As String = "sp_export.sql"
    Friend Const GetListScript As String = "sp_get_list.sql"
    Friend Const GetStatsScript As String = "sp_get_stats.sql"
    Friend Const BinaryChecksumColumn As String = "BinaryChecksum"
    Friend Const TimestampColumn As String = "Timestamp"
    Friend Const CustomKind As String = "Custom"
    Friend Const NoneKind As String = "None"
    Friend Const ChecksumColumnMarker As String = "IS_CHECKSUM_COLUMN_12345"

End Class
End Namespace
