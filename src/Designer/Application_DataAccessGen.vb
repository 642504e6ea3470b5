' Sets up table access for the Application_Data table. The constructor parses an XML table
' definition string, and Initialize builds from it the TableDefinition, the connection name, the
' record class name and an Application_DataSQLAccessGen adapter. Typed column properties index
' into that definition by position, and getRecord loads a row by ID. CreateRecord fills a new
' record from strings, inserts it and returns its key. Application_DataAccess overrides
' CreateRecord to also stamp the dates and touch the parent application.
Option Strict Off
option explicit on 
Imports GalvaVik.Base
Imports GalvaVik.Base.Data


Namespace Designer


<System.Serializable()> _
public class Application_DataAccessGen
    Inherits PhysicalTableAccess

    Private ReadOnly TableDefinitionString As String

    protected sub New()
        ' The field is ReadOnly, so it can only be set here, and it must be set before Initialize
        ' parses it.
        TableDefinitionString = Application_DataDefinition.GetXMLString()
        ' An override of Initialize runs at this point, before any derived field initializers or
        ' constructor body.
        Initialize()
    End sub

    protected overridable sub Initialize()

        Dim xmlDef As XmlTableDefinition = New XmlTableDefinition(Me.TableDefinitionString)

        ' A fresh TableDefinition is created on each Initialize call. It gets its class name
        ' before the XML fills in the rest.
        TableDefinition = New TableDefinition()
        TableDefinition.TableClassName = "GalvaVik.Designer.Application_DataAccess,Designer"
        xmlDef.InitializeTableDefinition(TableDefinition)

        ConnectionName = xmlDef.GetConnectionName()
        RecordClassName = "GalvaVik.Designer.Application_DataRecord,Designer"
        ApplicationName = "Designer"


        ' The adapter needs ConnectionName, so the connection name is read from the XML first. The
        ' adapter's AdapterMetaData is then copied onto the definition.
        DataAdapter = New Application_DataSQLAccessGen(ConnectionName)

        TableDefinition.AdapterMetaData = DataAdapter.AdapterMetaData
    End Sub

    ''' <summary>
    ''' Column indexes 0 to 11 must follow the column order of the XML definition. If a slot holds a
    ''' different column type, CType throws an InvalidCastException.
    ''' </summary>
    Public ReadOnly Property IDColumn() As NumberColumn
        Get
            Return CType(TableDefinition.Columns(0), NumberColumn)
        End Get
    End Property

    Public ReadOnly Property Create_DateColumn() As DateColumn
        Get
            Return CType(TableDefinition.Columns(1), DateColumn)
        End Get
    End Property

    Public ReadOnly Property Update_DateColumn() As DateColumn
        Get
            Return CType(TableDefinition.Columns(2), DateColumn)
        End Get
    End Property

    Public ReadOnly Property Table_NameColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(3), StringColumn)
        End Get
    End Property

    Public ReadOnly Property Table_TypeColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(4), StringColumn)
        End Get
    End Property

    ''' <summary>
    ''' Application_Id is a number column, but callers pass it as a string through SetString.
    ''' </summary>
    Public ReadOnly Property Application_IdColumn() As NumberColumn
        Get
            Return CType(TableDefinition.Columns(5), NumberColumn)
        End Get
    End Property

    Public ReadOnly Property Source_XMLColumn() As ClobColumn
        Get
            Return CType(TableDefinition.Columns(6), ClobColumn)
        End Get
    End Property

    Public ReadOnly Property Source_VersionColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(7), StringColumn)
        End Get
    End Property

    Public ReadOnly Property Deployed_XMLColumn() As ClobColumn
        Get
            Return CType(TableDefinition.Columns(8), ClobColumn)
        End Get
    End Property

    Public ReadOnly Property Deployed_VersionColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(9), StringColumn)
        End Get
    End Property

    ''' <summary>
    ''' DB_Connection_Name is typed as a ClobColumn here, so the XML must declare it with a matching
    ''' column type.
    ''' </summary>
    Public ReadOnly Property DB_Connection_NameColumn() As ClobColumn
        Get
            Return CType(TableDefinition.Columns(10), ClobColumn)
        End Get
    End Property

    Public ReadOnly Property Table_StatusColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(11), StringColumn)
        End Get
    End Property


    ''' <summary>
    ''' Retrieve a Application_DataRecord object
    ''' </summary>
    ''' <param name="id">The id.</param>
    ''' <param name="bMutable">Whether the record is mutable or not.</param>
    ''' <returns>A <see cref="Application_DataRecord" /> object.</returns>
    public function getRecord(id As Long, bMutable As Boolean) As Application_DataRecord
        ' A Long ID is turned into text for the base lookup, so 7 becomes "7". A Nothing result
        ' stays Nothing after CType.
        getRecord = CType(MyBase.GetRecord(id.ToString(), bMutable), Application_DataRecord)
    End function

    
    ''' <summary>
    ''' Creates an ID for the new Application_Data record.
    ''' </summary>
    ''' <param name="Table_NameValue">The Table_Name value.</param>
    ''' <param name="Table_TypeValue">The Table_Type value.</param>
    ''' <param name="Application_IdValue">The Application_Id value.</param>
    ''' <param name="Source_XMLValue">The Source_XML value.</param>
    ''' <param name="Source_VersionValue">The Source_Version value.</param>
    ''' <param name="Deployed_XMLValue">The Deployed_XML value.</param>
    ''' <param name="Deployed_VersionValue">The Deployed_Version value.</param>
    ''' <param name="DB_Connection_NameValue">The DB_Connection_Name value.</param>
    ''' <param name="Table_StatusValue">The Table_Status value.</param>
    ''' <returns>A <see cref="KeyValue" /> object.</returns> 
    Public Overridable Overloads Function CreateRecord(Table_NameValue As String, Table_TypeValue As String, Application_IdValue As String, Source_XMLValue As String, Source_VersionValue As String, Deployed_XMLValue As String, Deployed_VersionValue As String, DB_Connection_NameValue As String, Table_StatusValue As String) As KeyValue
        Dim tableRecord As IRecordWithPrimaryKey
        Dim keyVal As KeyValue

        ' The parameterless CreateRecord from the base class supplies the empty record that the
        ' string values are written into.
        tableRecord = Me.CreateRecord()

        ' ID, Create_Date and Update_Date are not set here. Only the nine passed values are
        ' written.
        tableRecord.SetString(Application_IdValue, Application_IdColumn)
        tableRecord.SetString(Table_NameValue, Table_NameColumn)
        tableRecord.SetString(Table_TypeValue, Table_TypeColumn)
        tableRecord.SetString(Source_XMLValue, Source_XMLColumn)
        tableRecord.SetString(Source_VersionValue, Source_VersionColumn)
        tableRecord.SetString(Deployed_XMLValue, Deployed_XMLColumn)
        tableRecord.SetString(Deployed_VersionValue, Deployed_VersionColumn)
        tableRecord.SetString(DB_Connection_NameValue, DB_Connection_NameColumn)
        tableRecord.SetString(Table_StatusValue, Table_StatusColumn)
        ' All values must be set before Create, because Create stores the record.
        tableRecord.Create()

        ' The key is read after Create, once the stored record has its ID.
        keyVal = tableRecord.GetID()

        Return keyVal
    End Function

End class

End Namespace
