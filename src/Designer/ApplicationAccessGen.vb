' Sets up table access for the Application table. The constructor loads an XML table definition
' string, and Initialize turns it into a TableDefinition, a connection name, a record class name
' and an SQL adapter. The column properties then read typed columns from that definition by
' position. GetRecord fetches one row by numeric ID as an ApplicationRecord.
Option Strict Off
option explicit on 
Imports GalvaVik.Base
Imports GalvaVik.Base.Data


Namespace Designer


<System.Serializable()> _
public class ApplicationAccessGen
    Inherits PhysicalTableAccess

    Private ReadOnly TableDefinitionString As String

    protected sub New()
        ' The string must be stored before Initialize runs, because Initialize parses it.
        TableDefinitionString = ApplicationDefinition.GetXMLString()
        ' Initialize is overridable and is called from this constructor, so an override runs
        ' before a derived class's field initializers and constructor body.
        Initialize()
    End sub

    protected overridable sub Initialize()

        Dim xmlDef As XmlTableDefinition = New XmlTableDefinition(Me.TableDefinitionString)

        TableDefinition = New TableDefinition()
        TableDefinition.TableClassName = "GalvaVik.Designer.ApplicationAccess,Designer"
        xmlDef.InitializeTableDefinition(TableDefinition)

        ConnectionName = xmlDef.GetConnectionName()
        RecordClassName = "GalvaVik.Designer.ApplicationRecord,Designer"
        ApplicationName = "Designer"


        ' The adapter is built from ConnectionName, so that name must be read from the XML first.
        DataAdapter = New ApplicationSqlAccessGen(ConnectionName)

        TableDefinition.AdapterMetaData = DataAdapter.AdapterMetaData
    End Sub

    ''' <summary>
    ''' Each column property casts a fixed slot of TableDefinition.Columns, so the XML column order
    ''' must match these indexes.
    ''' </summary>
    Public ReadOnly Property IDColumn() As NumberColumn
        Get
            Return CType(TableDefinition.Columns(0), NumberColumn)
        End Get
    End Property

    Public ReadOnly Property Create_dateColumn() As DateColumn
        Get
            Return CType(TableDefinition.Columns(1), DateColumn)
        End Get
    End Property

    Public ReadOnly Property Update_dateColumn() As DateColumn
        Get
            Return CType(TableDefinition.Columns(2), DateColumn)
        End Get
    End Property

    Public ReadOnly Property NameColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(3), StringColumn)
        End Get
    End Property

    Public ReadOnly Property Short_nameColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(4), StringColumn)
        End Get
    End Property

    Public ReadOnly Property DirectoryColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(5), StringColumn)
        End Get
    End Property

    Public ReadOnly Property DescriptionColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(6), StringColumn)
        End Get
    End Property

    Public ReadOnly Property ThemeColumn() As StringColumn
        Get
            Return CType(TableDefinition.Columns(7), StringColumn)
        End Get
    End Property


    ''' <summary>
    ''' Retrieve a ApplicationRecord object
    ''' </summary>
    ''' <param name="id">The id.</param>
    ''' <param name="bMutable">Whether the record is mutable or not.</param>
    ''' <returns>A <see cref="ApplicationRecord" /> object.</returns>
    public function GetRecord(id As Long, bMutable As Boolean) As ApplicationRecord
        ' The numeric ID reaches the base lookup as text, so 42 becomes "42".
        GetRecord = CType(MyBase.GetRecord(id.ToString(), bMutable), ApplicationRecord)
    End function

    
End class

End Namespace
