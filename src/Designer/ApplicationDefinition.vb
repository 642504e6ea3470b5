' Holds the definition of the Application table as one inline XML string. The definition gives its
' eight columns with their types, lengths, key, index and identity flags. It also gives the table
' name, the connection name and the create, edit, delete and view permissions. The shared
' GetXMLString function is the only way to read it, so every caller gets the same text. Any code
' that parses the definition depends on this markup staying well formed.
Namespace Designer

Public Class ApplicationDefinition
	''' <summary>
	''' Columns run by ColumnNum from 0 to 7. Only id is marked required, primary key, identity and
	''' read-only. The indexed columns are id, name, short_name and theme. The two datetime columns
	''' have empty columnLengthSet elements, and ConcurrencyMethod is also empty, so no value is
	''' given there. The doubled quotes are Visual Basic escapes for literal quote characters inside
	''' the string.
	''' </summary>
	Private Shared _DefinitionString As String = "<XMLDefinition Generator=""GalvaVik Designer"" Version=""1.3.9"" DocType=""TABLE"" Type=""GENERIC"">  <ColumnDefinition>    <Column InternalName=""id"" Priority=""1"" ColumnNum=""0"" ColumnRequired=""Y"">      <columnName>id</columnName>      <columnType>Number</columnType>      <columnDBType>int</columnDBType>      <columnLengthSet>10.0</columnLengthSet>      <columnDefault>      </columnDefault>      <columnPK>Y</columnPK>      <columnIndex>Y</columnIndex>      <columnIdentity>Y</columnIdentity>      <columnReadOnly>Y</columnReadOnly>    </Column>    <Column InternalName=""create_date"" Priority=""2"" ColumnNum=""1"">      <columnName>create_date</columnName>      <columnType>Date</columnType>      <columnDBType>datetime</columnDBType>      <columnLengthSet>      </columnLengthSet>      <columnDefault>      </columnDefault>      <columnPK>N</columnPK>    </Column>    <Column InternalName=""update_date"" Priority=""3"" ColumnNum=""2"">      <columnName>update_date</columnName>      <columnType>Date</columnType>      <columnDBType>datetime</columnDBType>      <columnLengthSet>      </columnLengthSet>      <columnDefault>      </columnDefault>      <columnPK>N</columnPK>    </Column>    <Column InternalName=""name"" Priority=""4"" ColumnNum=""3"">      <columnName>name</columnName>      <columnType>String</columnType>      <columnDBType>varchar</columnDBType>      <columnLengthSet>100</columnLengthSet>      <columnDefault>      </columnDefault>      <columnPK>N</columnPK>      <columnIndex>Y</columnIndex>    </Column>    <Column InternalName=""short_name"" Priority=""5"" ColumnNum=""4"">      <columnName>short_name</columnName>      <columnType>String</columnType>      <columnDBType>varchar</columnDBType>      <columnLengthSet>20</columnLengthSet>      <columnDefault>      </columnDefault>      <columnPK>N</columnPK>      <columnIndex>Y</columnIndex>    </Column>    <Column InternalName=""directory"" Priority=""6"" ColumnNum=""5"">      <columnName>directory</columnName>      <columnType>String</columnType>      <columnDBType>varchar</columnDBType>      <columnLengthSet>500</columnLengthSet>      <columnDefault>      </columnDefault>      <columnPK>N</columnPK>      <columnIndex>N</columnIndex>    </Column>    <Column InternalName=""description"" Priority=""7"" ColumnNum=""6"">      <columnName>description</columnName>      <columnType>String</columnType>      <columnDBType>varchar</columnDBType>      <columnLengthSet>150</columnLengthSet>      <columnDefault>      </columnDefault>      <columnPK>N</columnPK>    </Column>    <Column InternalName=""theme"" Priority=""8"" ColumnNum=""7"">      <columnName>theme</columnName>      <columnType>String</columnType>      <columnDBType>varchar</columnDBType>      <columnLengthSet>150</columnLengthSet>      <columnDefault>      </columnDefault>      <columnPK>N</columnPK>      <columnIndex>Y</columnIndex>    </Column>  </ColumnDefinition>  <ApplicationId>19999</ApplicationId>  <AppShortName>Designer</AppShortName>  <TableName>Application</TableName>  <ConnectionName>DesignerDatabase</ConnectionName>  <Version>3</Version>  <canCreateRecords>Y</canCreateRecords>  <canEditRecords>Y</canEditRecords>  <canDeleteRecords>Y</canDeleteRecords>  <canViewRecords>Y</canViewRecords><ConcurrencyMethod></ConcurrencyMethod></XMLDefinition>"

	''' <summary>
	''' Returns the shared field directly. .NET strings are immutable, so callers cannot change the
	''' stored definition through the result, and repeated calls give the same content.
	''' </summary>
	Public Shared Function GetXMLString() As String
		Return _DefinitionString
	End Function

End Class

End Namespace
