Option Strict Off
option explicit on 
Namespace Designer
''' <summary>
''' Holds the XML definition from which Application_DataAccessGen builds its TableDefinition and
''' connection name.
''' </summary>
Public Class Application_DataDefinition
	''' <summary>
	''' ColumnNum 0 to 11 are the indexes used by the column properties of
	''' Application_DataAccessGen. Inserting or reordering a column shifts every accessor. The
	''' columnType values decide which column class each accessor casts to: Number gives
	''' NumberColumn, Date gives DateColumn, String gives StringColumn, and Very Large String gives
	''' ClobColumn. id is the identity primary key and is read-only. application_id refers to
	''' Application.id. The length 2147483647 is Int32.MaxValue. table_status defaults to NORMAL.
	''' ConnectionName supplies the name handed to the data adapter.
	''' </summary>
	Private Shared _DefinitionString As String = "<XMLDefinition Generator=""GalvaVik Designer"" Version=""1.3.9"" DocType=""TABLE"" Type=""GENERIC"">" & _
		"  <ColumnDefinition>" & _
		"    <Column InternalName=""id"" Priority=""1"" ColumnNum=""0"" ColumnRequired=""Y"">" & _
		"      <columnName>id</columnName>" & _
		"      <columnType>Number</columnType>" & _
		"      <columnDBType>int</columnDBType>" & _
		"      <columnLengthSet>10.0</columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>Y</columnPK>" & _
		"      <columnIndex>Y</columnIndex>" & _
		"      <columnIdentity>Y</columnIdentity>" & _
		"      <columnReadOnly>Y</columnReadOnly>" & _
		"    </Column>" & _
		"    <Column InternalName=""create_date"" Priority=""2"" ColumnNum=""1"">" & _
		"      <columnName>create_date</columnName>" & _
		"      <columnType>Date</columnType>" & _
		"      <columnDBType>datetime</columnDBType>" & _
		"      <columnLengthSet>" & _
		"      </columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"    </Column>" & _
		"    <Column InternalName=""update_date"" Priority=""3"" ColumnNum=""2"">" & _
		"      <columnName>update_date</columnName>" & _
		"      <columnType>Date</columnType>" & _
		"      <columnDBType>datetime</columnDBType>" & _
		"      <columnLengthSet>" & _
		"      </columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"    </Column>" & _
		"    <Column InternalName=""table_name"" Priority=""4"" ColumnNum=""3"">" & _
		"      <columnName>table_name</columnName>" & _
		"      <columnType>String</columnType>" & _
		"      <columnDBType>varchar</columnDBType>" & _
		"      <columnLengthSet>100</columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"      <columnIndex>Y</columnIndex>" & _
		"    </Column>" & _
		"    <Column InternalName=""table_type"" Priority=""5"" ColumnNum=""4"">" & _
		"      <columnName>table_type</columnName>" & _
		"      <columnType>String</columnType>" & _
		"      <columnDBType>varchar</columnDBType>" & _
		"      <columnLengthSet>25</columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"    </Column>" & _
		"    <Column InternalName=""application_id"" Priority=""6"" ColumnNum=""5"">" & _
		"      <columnName>application_id</columnName>" & _
		"      <columnType>Number</columnType>" & _
		"      <columnDBType>int</columnDBType>" & _
		"      <columnLengthSet>10.0</columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"      <columnFK>Application</columnFK>" & _
		"      <columnFKColumn>id</columnFKColumn>" & _
		"      <columnIndex>Y</columnIndex>" & _
		"    </Column>" & _
		"    <Column InternalName=""source_xml"" Priority=""7"" ColumnNum=""6"">" & _
		"      <columnName>source_xml</columnName>" & _
		"      <columnType>Very Large String</columnType>" & _
		"      <columnDBType>text</columnDBType>" & _
		"      <columnLengthSet>2147483647</columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"    </Column>" & _
		"    <Column InternalName=""source_version"" Priority=""8"" ColumnNum=""7"">" & _
		"      <columnName>source_version</columnName>" & _
		"      <columnType>String</columnType>" & _
		"      <columnDBType>varchar</columnDBType>" & _
		"      <columnLengthSet>10</columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"    </Column>" & _
		"    <Column InternalName=""deployed_xml"" Priority=""9"" ColumnNum=""8"">" & _
		"      <columnName>deployed_xml</columnName>" & _
		"      <columnType>Very Large String</columnType>" & _
		"      <columnDBType>text</columnDBType>" & _
		"      <columnLengthSet>2147483647</columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"    </Column>" & _
		"    <Column InternalName=""deployed_version"" Priority=""10"" ColumnNum=""9"">" & _
		"      <columnName>deployed_version</columnName>" & _
		"      <columnType>String</columnType>" & _
		"      <columnDBType>varchar</columnDBType>" & _
		"      <columnLengthSet>10</columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"    </Column>" & _
		"    <Column InternalName=""db_connection_name"" Priority=""11"" ColumnNum=""10"">" & _
		"      <columnName>db_connection_name</columnName>" & _
		"      <columnType>Very Large String</columnType>" & _
		"      <columnDBType>text</columnDBType>" & _
		"      <columnLengthSet>2147483647</columnLengthSet>" & _
		"      <columnDefault>" & _
		"      </columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"    </Column>" & _
		"    <Column InternalName=""table_status"" Priority=""12"" ColumnNum=""11"">" & _
		"      <columnName>table_status</columnName>" & _
		"      <columnType>String</columnType>" & _
		"      <columnDBType>varchar</columnDBType>" & _
		"      <columnLengthSet>50</columnLengthSet>" & _
		"      <columnDefault>NORMAL</columnDefault>" & _
		"      <columnPK>N</columnPK>" & _
		"    </Column>" & _
		"  </ColumnDefinition>" & _
		"  <ApplicationId>19999</ApplicationId>" & _
		"  <AppShortName>Designer</AppShortName>" & _
		"  <TableName>Application_Data</TableName>" & _
		"  <ConnectionName>DesignerDatabase</ConnectionName>" & _
		"  <Version>1</Version>" & _
		"  <canCreateRecords>Y</canCreateRecords>" & _
		"  <canEditRecords>Y</canEditRecords>" & _
		"  <canDeleteRecords>Y</canDeleteRecords>" & _
		"  <canViewRecords>Y</canViewRecords><ConcurrencyMethod></ConcurrencyMethod></XMLDefinition>"
    ''' <summary>
    ''' Returns the same shared string on every call. Each caller parses its own XmlTableDefinition
    ''' from it.
    ''' </summary>
    Public Shared Function GetXMLString() As String
        ' The value is built once by concatenation when the class's shared fields are initialized,
        ' and nothing in this class assigns the field again. Because .NET strings are immutable, a
        ' caller cannot change what later callers receive. The pieces are joined without line
        ' breaks, so elements are separated only by leading spaces. Each blank-looking element,
        ' such as most columnDefault values or the Date columns' columnLengthSet, is joined from
        ' two indented pieces, so its text is six spaces rather than empty. ConcurrencyMethod, by
        ' contrast, is truly empty, so a reader that does not trim will see the two differently.
        Return _DefinitionString
    End Function
End Class
End Namespace
