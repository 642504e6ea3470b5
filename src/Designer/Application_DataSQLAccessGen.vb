' Default SQL adapter for Application_Data; it only passes the connection name to
' DynamicAccessAdapter.
option explicit on 
Imports GalvaVik.Base
Imports GalvaVik.Base.Data
Imports GalvaVik.Base.Data.SqlProvider

Namespace Designer

public class Application_DataSQLAccessGen  ' default dataAdapter
    Inherits DynamicAccessAdapter
    public Sub New(connectionName As String)
		MyBase.New(connectionName)
    End Sub
End class

End Namespace
