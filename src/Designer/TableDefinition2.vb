' Maps enum members to the XML tag names of a table definition document and reads and writes the
' Column elements held under the base document's CurrentElement. Shared functions turn table type
' names and enum values into TABLETYPES values and tag strings by indexing parallel string arrays
' with enum ordinals. Instance methods find a column with an XPath query on its ColumnNum or
' InternalName attribute, then read or write either an attribute on the Column element or the text
' of a child element. Column creation and update go through SetColumnPropertyValue and then stamp
' the ColumnNum, InternalName and possibly the required attributes. The shared RequiredThreshold
' decides which column numbers are forced to required and which are kept from removal.
#Region "Imports"

Imports System.Xml

#End Region

Namespace Designer

#Region "TableDefinition2"

    Partial Public Class TableDefinition2
        Inherits DefinitionDocument

#Region "Public Constants"

        ''' <summary>
        ''' Both token constants hold the same text, so a comparison against either one matches
        ''' exactly the same values.
        ''' </summary>
        Friend Const DefaultToken As String = "%ISD_DEFAULT%"
        Friend Const DefaultTokenAlias As String = "%ISD_DEFAULT%"
        Friend Const TypeAttributeName As String = "Type"
        ''' <summary>
        ''' Attribute written on every Column element by the create and update methods;
        ''' GetColumnValue and RemoveColumnByNum select columns by it.
        ''' </summary>
        Friend Const ColumnNumAttributeName As String = "ColumnNum"
        Friend Const TypeElementName As String = "Type"

#End Region

#Region "Public Enums"

        ''' <summary>
        ''' ParseTableType and LoadFromFile compare incoming text with the uppercase member names,
        ''' so renaming a member changes which type strings are accepted.
        ''' </summary>
        Public Enum TABLETYPES
            GENERIC
            VIEW
            USER
            WORKFLOW
            WORKFLOWJOURNAL
            NAVMENU
            VIRTUAL
            USERVIEW
        End Enum

        Public Enum TABLEFUNCTIONTYPE
            NORMAL
            USER
            USER_ROLE
        End Enum

        ''' <summary>
        ''' Each member's ordinal indexes ColumnTagNames, so members and names must stay in the same
        ''' order and in equal number (33 of each here); inserting a member without its name shifts
        ''' every later mapping.
        ''' </summary>
        Public Enum columnTags
            INTERNAL_NAME
            DISPLAY_NAME
            DEFAULT_UI_NAME
            TYPE
            DB_TYPE
            LENGTH_SET
            DEFAULT_
            DB_DEFAULT
            CONSTRAINT
            INDEX
            UNIQUE
            FUNCTION_
            FORMAT
            DB_FORMAT
            PK
            FK
            FKTABLE
            FKOWNER
            FKCOLUMN
            FKNAME
            FKCOLUMN_DISPLAY
            FK_TYPE
            PERMANENT
            COMPUTED_IN_DB
            IDENTITY
            READ_ONLY
            REQUIRED
            [NOT_NULL]
            VISIBLE_WIDTH
            TABLE_ALIAS_NAME
            TABLE_CLASS_NAME
            CODE_NAME
            PK_VIRTUAL
        End Enum  ' columnTags

        ''' <summary>
        ''' Each ordinal indexes MiscTagNames, which must keep the same order and the same count (23
        ''' of each).
        ''' </summary>
        Public Enum miscTags
            COLUMN_DEFINITION
            APP_SHORT_NAME
            CONCURRENCY_METHOD
            OWNER
            TABLE_NAME
            TABLE_CODE_NAME
            TABLE_ALIAS_NAME
            TABLE_STORED_PROC_PREFIX
            VERSION
            CONNECTION_NAME
            CAN_CREATE_RECORDS
            CAN_EDIT_RECORDS
            CAN_DELETE_RECORDS
            CAN_VIEW_RECORDS
            IS_USER_TABLE
            USER_ID_FIELD
            USER_EMAIL_FIELD
            USER_NAME_FIELD
            USER_PASSWORD_FIELD
            IS_ROLE_TABLE
            ROLE_USER_ID_FIELD
            ROLE_ROLE_ID
            TABLE_STATUS
        End Enum  ' miscTags

        ''' <summary>
        ''' COLUMN has ordinal 0, which selects "Column" from ParentTagNames.
        ''' </summary>
        Public Enum parentTags
            COLUMN
        End Enum

#End Region

#Region "Private/Internal Members"

        Friend Shared ReadOnly ParentTagNames() As String = _
            New String() {"Column"}
        ''' <summary>
        ''' Indexed by columnTags ordinal: for example REQUIRED has ordinal 26 and maps to
        ''' "columnRequired", and FK has ordinal 15 and maps to "foreignKey".
        ''' </summary>
        Friend Shared ReadOnly ColumnTagNames() As String = _
            New String() { _
                "InternalName", "columnName", "columnUIName", "columnType", _
                "columnDBType", "columnLengthSet", "columnDefault", _
                "columnDBDefault", "columnConstraint", "columnIndex", _
                "columnUnique", "columnFunction", "columnFormat", _
                "columnDBFormat", "columnPK", "foreignKey", "columnFKTable", _
                "columnFKOwner", "columnFKColumn", "columnFKName", _
                "columnFKColumnDisplay", "foreignKeyType", "columnPermanent", _
                "columnComputed", "columnIdentity", "columnReadOnly", _
                "columnRequired", "columnNotNull", "columnVisibleWidth", _
                "columnTableAliasName", "columnTableClassName", _
                "columnCodeName", "columnVirtualPK"}
        ''' <summary>
        ''' Indexed by miscTags ordinal: for example CAN_EDIT_RECORDS has ordinal 11 and maps to
        ''' "canEditRecords".
        ''' </summary>
        Friend Shared ReadOnly MiscTagNames() As String = _
            New String() { _
                "ColumnDefinition", "AppShortName", "ConcurrencyMethod", _
                "Owner", "TableName", "TableCodeName", "TableAliasName", _
                "TableStoredProcPrefix", "Version", "ConnectionName", _
                "canCreateRecords", "canEditRecords", "canDeleteRecords", _
                "canViewRecords", "IsUserTable", "UserUserIDField", _
                "UserEmailField", "UserUserNameField", "UserPassword", _
                "IsRoleTable", "RoleUserID", "RoleRoleID", "TableStatus"}

        ''' <summary>
        ''' Column numbers below this value are marked required by the create and update methods,
        ''' and RemoveColumnByNum refuses to delete them. Because it is typed Object, those
        ''' comparisons are late-bound. With 0, only negative numbers such as -1 fall below it.
        ''' </summary>
        Friend Shared RequiredThreshold As Object = 0

#End Region

        ''' <summary>
        ''' Hands the definition text unchanged to the base document constructor.
        ''' </summary>
        Friend Sub New(ByVal definitionString As String)
            MyBase.New(definitionString)
        End Sub

#Region "Public Static Methods"

        ''' <summary>
        ''' USER and USERVIEW are the only types counted as user tables; every other member returns
        ''' False.
        ''' </summary>
        Friend Shared Function IsUserTableType(ByVal tableType As TABLETYPES) As Boolean
            Select Case tableType
                Case TABLETYPES.USER, TABLETYPES.USERVIEW
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' Gives the same answer as IsUserTableType but for text: "user" or "UserView" in any case
        ''' return True, and Nothing returns False instead of throwing.
        ''' </summary>
        Friend Shared Function LoadFromFile(ByVal tableTypeString As String) As Boolean
            If tableTypeString Is Nothing Then Return False
            Dim name As String = tableTypeString.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
            If name = TABLETYPES.USER.ToString OrElse _
               name = TABLETYPES.USERVIEW.ToString Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' With toVirtual set, GENERIC becomes USER, VIEW becomes USERVIEW, and every other type,
        ''' including USER itself, becomes USER. Without it, the mapping is reversed: USER becomes
        ''' GENERIC, USERVIEW becomes VIEW, and other types come back unchanged.
        ''' </summary>
        Friend Shared Function ToggleUserKind(ByVal tableType As TABLETYPES, _
                                              ByVal toVirtual As Boolean) _
                As TABLETYPES
            If toVirtual = True Then
                Select Case tableType
                    Case TABLETYPES.GENERIC
                        Return TABLETYPES.USER
                    Case TABLETYPES.VIEW
                        Return TABLETYPES.USERVIEW
                    Case Else
                        Return TABLETYPES.USER
                End Select
            Else
                Select Case tableType
                    Case TABLETYPES.USER
                        Return TABLETYPES.GENERIC
                    Case TABLETYPES.USERVIEW
                        Return TABLETYPES.VIEW
                    Case Else
                        Return tableType
                End Select
            End If
        End Function

        ''' <summary>
        ''' Parses a type name without regard to case by upper-casing it with the invariant culture.
        ''' tableTypeName must not be Nothing, because ToUpper is called on it directly.
        ''' </summary>
        Friend Shared Function ParseTableType(ByVal tableTypeName As String, _
                                              ByVal toVirtual As Boolean) _
                As TABLETYPES
            Dim name As String
            ' In the toVirtual branch, "generic" gives USER, "view" gives USERVIEW, "virtual"
            ' stays VIRTUAL, and any other text, even "navmenu", gives USER.
            If toVirtual = True Then
                name = tableTypeName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                If name = TABLETYPES.GENERIC.ToString Then
                    Return TABLETYPES.USER
                ElseIf name = TABLETYPES.VIEW.ToString Then
                    Return TABLETYPES.USERVIEW
                ElseIf name = TABLETYPES.VIRTUAL.ToString Then
                    Return TABLETYPES.VIRTUAL
                Else
                    Return TABLETYPES.USER
                End If
            Else
                ' In the standard branch, user kinds are folded back to their plain form ("user"
                ' gives GENERIC, "userview" gives VIEW), VIRTUAL is kept, and other names are
                ' matched against the remaining members.
                name = tableTypeName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                If name = TABLETYPES.USER.ToString Then
                    Return TABLETYPES.GENERIC
                ElseIf name = TABLETYPES.USERVIEW.ToString Then
                    Return TABLETYPES.VIEW
                ElseIf name = TABLETYPES.VIRTUAL.ToString Then
                    Return TABLETYPES.VIRTUAL
                Else
                    Dim standardTableTypeName As String = tableTypeName.ToUpper(System.Globalization.CultureInfo.InvariantCulture)
                    If standardTableTypeName = TABLETYPES.GENERIC.ToString Then
                        Return TABLETYPES.GENERIC
                    ElseIf standardTableTypeName = TABLETYPES.VIEW.ToString Then
                        Return TABLETYPES.VIEW
                    ElseIf standardTableTypeName = TABLETYPES.USER.ToString Then
                        Return TABLETYPES.USER
                    ElseIf standardTableTypeName = TABLETYPES.WORKFLOW.ToString Then
                        Return TABLETYPES.WORKFLOW
                    ElseIf standardTableTypeName = TABLETYPES.WORKFLOWJOURNAL.ToString Then
                        Return TABLETYPES.WORKFLOWJOURNAL
                    ElseIf standardTableTypeName = TABLETYPES.NAVMENU.ToString Then
                        Return TABLETYPES.NAVMENU
                    ElseIf standardTableTypeName = TABLETYPES.VIRTUAL.ToString Then
                        Return TABLETYPES.VIRTUAL
                    ElseIf standardTableTypeName = TABLETYPES.USERVIEW.ToString Then
                        Return TABLETYPES.USERVIEW
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Looks up the tag name by enum ordinal. A value cast from an integer outside the array
        ''' bounds throws IndexOutOfRangeException.
        ''' </summary>
        Friend Shared Function GetParentTagName(ByVal tagName As parentTags) As String
            Return (ParentTagNames(tagName))
        End Function

        ''' <summary>
        ''' Looks up the column child tag name by ordinal; see ColumnTagNames for the pairing.
        ''' </summary>
        Friend Shared Function GetColumnTagName(ByVal tagName As columnTags) As String
            Return (ColumnTagNames(tagName))
        End Function

        ''' <summary>
        ''' Looks up the table-level tag name by ordinal in MiscTagNames.
        ''' </summary>
        Friend Shared Function GetMiscTagName(ByVal tagName As miscTags) As String
            Return (MiscTagNames(tagName))
        End Function

#End Region

#Region "Protected Shared Methods"

        ''' <summary>
        ''' Builds a key from the fixed "COLUMNXML" prefix, the parent and column tag names and the
        ''' given child text, using the base class joiner.
        ''' </summary>
        Protected Shared Function BuildColumnXmlName(ByVal parentTag As parentTags,
                                                     ByVal columnTag As columnTags,
                                                     ByVal defaultChild As String) As String
            Return DefinitionDocument.JoinKeyParts("COLUMNXML", GetParentTagName(parentTag), GetColumnTagName(columnTag), defaultChild)
        End Function

        ''' <summary>
        ''' Builds a key from an empty first part followed by the parent and child text, using the
        ''' base class three-part joiner.
        ''' </summary>
        Protected Shared Function JoinTagName(ByVal defaultParent As String,
                                              ByVal defaultChild As String) As String
            Return DefinitionDocument.JoinKeyPartsThree("", defaultParent, defaultChild)
        End Function

#End Region

#Region "Internal Methods"
        ''' <summary>
        ''' Find the highest InternalName value and return the next one as a string
        ''' </summary>
        ''' <returns>the next available InternalName as a string</returns>
        Friend Function NextInternalName() As String
            Dim colProp As XmlElement
            Dim highestColNum As Integer = 0
            Dim currColNum As Integer
            ' A table with no columns yields "0". Otherwise the result is the highest value plus
            ' one, so one column named 0 yields "1" and names 0, 3 and 5 yield "6".
            If Me.CurrentElement.ChildNodes.Count = 0 Then Return highestColNum.ToString

            For Each colProp In Me.CurrentElement.ChildNodes
                ' Every child must be an element with a numeric InternalName attribute. An empty
                ' or non-numeric value makes Integer.Parse throw.
                currColNum = Integer.Parse(colProp.GetAttribute("InternalName"))
                If currColNum > highestColNum Then
                    highestColNum = currColNum
                End If
            Next colProp
            Return (highestColNum + 1).ToString
        End Function

        ''' <summary>
        ''' Each permission getter reads the matching table-level tag through GetMiscEnumValue and
        ''' returns it as a DataSources value.
        ''' </summary>
        Friend Function CanCreateRecords() As DataSources
            Return GetMiscEnumValue(GetMiscTagName(miscTags.CAN_CREATE_RECORDS))
        End Function

        Friend Function CanEditRecords() As DataSources
            Return GetMiscEnumValue(GetMiscTagName(miscTags.CAN_EDIT_RECORDS))
        End Function

        Friend Function CanDeleteRecords() As DataSources
            Return GetMiscEnumValue(GetMiscTagName(miscTags.CAN_DELETE_RECORDS))
        End Function

        Friend Function CanViewRecords() As DataSources
            Return GetMiscEnumValue(GetMiscTagName(miscTags.CAN_VIEW_RECORDS))
        End Function

        ''' <summary>
        ''' Accepts a value and does nothing with it.
        ''' </summary>
        Friend Sub ApplyObjectNoOp(ByVal val As Object)
        End Sub

        ''' <summary>
        ''' UnSpecified is ignored, so the stored setting stays as it was. Any other value is stored
        ''' as the enum member's name. The other three permission setters follow the same rule.
        ''' </summary>
        Friend Sub SetCanEditRecords(ByVal value As DataSources)
            If value = DataSources.UnSpecified Then Exit Sub
            SetMiscEnumValue(miscTags.CAN_EDIT_RECORDS, value.ToString())
        End Sub

        Friend Sub SetCanDeleteRecords(ByVal value As DataSources)
            If value = DataSources.UnSpecified Then Exit Sub
            SetMiscEnumValue(miscTags.CAN_DELETE_RECORDS, value.ToString())
        End Sub

        Friend Sub SetCanCreateRecords(ByVal value As DataSources)
            If value = DataSources.UnSpecified Then Exit Sub
            SetMiscEnumValue(miscTags.CAN_CREATE_RECORDS, value.ToString())
        End Sub

        Friend Sub SetCanViewRecords(ByVal value As DataSources)
            If value = DataSources.UnSpecified Then Exit Sub
            SetMiscEnumValue(miscTags.CAN_VIEW_RECORDS, value.ToString())
        End Sub

        ''' <summary>
        ''' Returns the highest ColumnNum attribute as text, or "0" when there are no children.
        ''' Every child must carry a ColumnNum attribute, because a missing one makes Attributes
        ''' return Nothing and reading Value then fails.
        ''' </summary>
        Friend Function GetMaxColumnNum() As String
            Dim colProp As XmlNode
            Dim highestColNum As Integer = 0
            Dim currColNum As Integer = 0

            For Each colProp In Me.CurrentElement.ChildNodes
                currColNum = CInt(colProp.Attributes("ColumnNum").Value)
                If currColNum > highestColNum Then
                    highestColNum = currColNum
                End If
            Next colProp
            Return CStr(highestColNum)
        End Function

        ''' <summary>
        ''' True only when the column's required attribute is exactly "Y". A missing column or
        ''' attribute reads as "" and therefore as False.
        ''' </summary>
        Friend Function IsColumnRequired(ByVal columnNumber As Integer) As Boolean
            Return GetColumnValue(columnNumber,
                        columnTags.REQUIRED) = "Y"
        End Function
        Friend Function IsColumnRequiredByName(ByVal internalName As String) As Boolean
            Return GetColumnValueByName(internalName,
                        columnTags.REQUIRED) = "Y"
        End Function

        ''' <summary>
        ''' Reads the columnNotNull child element's text and compares it with "Y", so lowercase "y"
        ''' counts as False.
        ''' </summary>
        Friend Function IsColumnNotNull(ByVal columnNumber As Integer) As Boolean
            Return GetColumnValue(columnNumber, columnTags.NOT_NULL) = "Y"
        End Function
        Friend Function IsColumnNotNullByName(ByVal internalName As String) As Boolean
            Return GetColumnValueByName(internalName, columnTags.NOT_NULL) = "Y"
        End Function

        ''' <summary>
        ''' Same "Y" test applied to the columnReadOnly child element.
        ''' </summary>
        Friend Function IsColumnReadOnly(ByVal columnNumber As Integer) As Boolean
            Return GetColumnValue(columnNumber, columnTags.READ_ONLY) = "Y"
        End Function
        Friend Function IsColumnReadOnlyByName(ByVal internalName As String) As Boolean
            Return GetColumnValueByName(internalName, columnTags.READ_ONLY) = "Y"
        End Function

        ''' <summary>
        ''' Reports False whatever the document holds.
        ''' </summary>
        Friend Function IsUnsupported() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Finds the Column element whose ColumnNum attribute equals columnNumber. Internal name
        ''' and required flag are read as attributes of that element, and every other tag is read as
        ''' the inner text of the child element of that name. A missing column or child yields "".
        ''' </summary>
        Friend Overloads Function GetColumnValue(ByVal columnNumber As Integer,
                                                 ByVal xmlPropName As columnTags) _
                                                As String
            Dim val As Object = ""
            ' The XPath searches only direct children of CurrentElement named "Column". It returns
            ' the first match if several share a number.
            Dim field As XmlElement = Me.CurrentElement.SelectSingleNode(
                                                GetParentTagName(parentTags.COLUMN) & "[@ColumnNum='" &
                                                CStr(columnNumber) & "']")
            Dim sub1 As XmlNode

            Select Case GetColumnTagName(xmlPropName)
                Case GetColumnTagName(columnTags.INTERNAL_NAME)
                    If Not IsNothing(field) Then
                        val = field.GetAttribute(GetColumnTagName(xmlPropName))
                    End If

                Case GetColumnTagName(columnTags.REQUIRED)
                    If Not IsNothing(field) Then
                        val = field.GetAttribute(GetColumnTagName(xmlPropName))
                    End If

                Case ColumnNumAttributeName
                    val = columnNumber

                ' Child lookup by tag name: for example, DISPLAY_NAME reads the text of the first
                ' "columnName" child, and an element that exists but is empty gives "".
                Case Else
                    If Not IsNothing(field) Then
                        sub1 = field.SelectSingleNode(
                                        GetColumnTagName(xmlPropName))
                        If Not IsNothing(sub1) Then
                            val = sub1.InnerText
                        End If
                    End If

            End Select

            ' val starts as "" and only ever holds strings from the XML here, so the conversion
            ' yields text and never Nothing.
            Return CType(val, String)

        End Function

        ''' <summary>
        ''' Same lookup as GetColumnValue, but keyed by the InternalName attribute. Foreign key tags
        ''' are read from the column's foreignKey children rather than from the column itself.
        ''' internalName is placed inside a single-quoted XPath literal, so it must not contain an
        ''' apostrophe.
        ''' </summary>
        Friend Function GetColumnValueByName(ByVal internalName As String,
                                             ByVal xmlPropName As columnTags) _
                                            As String
            Dim val As String = ""
            Dim field As XmlElement = Me.CurrentElement.SelectSingleNode(
                                                GetParentTagName(parentTags.COLUMN) & "[@" &
                                                GetColumnTagName(columnTags.INTERNAL_NAME) & "='" &
                                                 internalName & "']")
            Dim sub1 As XmlNode

            Select Case GetColumnTagName(xmlPropName)
                ' Asking for the internal name echoes the argument back, even when no such column
                ' exists.
                Case GetColumnTagName(columnTags.INTERNAL_NAME)
                    val = internalName

                Case GetColumnTagName(columnTags.REQUIRED)
                    If Not IsNothing(field) Then
                        val = field.GetAttribute(GetColumnTagName(xmlPropName))
                    End If

                Case ColumnNumAttributeName
                    If Not IsNothing(field) Then
                        val = field.GetAttribute(GetColumnTagName(xmlPropName))
                    End If

                ' All six foreign key tags share one path: choose one foreignKey child, read all
                ' six of its fields, then return the field that was asked for.
                Case GetColumnTagName(columnTags.FKOWNER), GetColumnTagName(columnTags.FKTABLE), _
                     GetColumnTagName(columnTags.FKCOLUMN), GetColumnTagName(columnTags.FKNAME), _
                     GetColumnTagName(columnTags.FKCOLUMN_DISPLAY), GetColumnTagName(columnTags.FK_TYPE)

                    ' The internal name is parsed as an integer to find the column again, so a
                    ' non-numeric name throws here. A missing column returns "" through the
                    ' Nothing check.
                    Dim foreignKeys As XmlNodeList = GetForeignKeyNodes(Integer.Parse(internalName))
                    If foreignKeys Is Nothing Then Return ""

                    Dim foreignKey As XmlElement
                    ' With several foreign keys, the last one that has a non-empty display column
                    ' wins, and the first one is used if none has one. For example, with keys A
                    ' (no display), B ("Name") and C ("Code"), C is chosen.
                    If foreignKeys.Count > 1 Then
                        foreignKey = CType(foreignKeys.Item(0), XmlElement)
                        For Each child As XmlElement In foreignKeys
                            If child("columnFKColumnDisplay") IsNot Nothing _
                                AndAlso child("columnFKColumnDisplay").InnerText.Length > 0 Then
                                foreignKey = child
                            End If
                        Next
                    ElseIf foreignKeys.Count = 1 Then
                        foreignKey = CType(foreignKeys.Item(0), XmlElement)
                    Else
                        Return ""
                    End If

                    ' A field whose child element is absent reads as "", so a partially filled
                    ' foreign key still returns text for every tag.
                    Dim fkName As String = ""
                    If foreignKey("columnFKName") IsNot Nothing Then
                        fkName = foreignKey("columnFKName").InnerText
                    End If
                    Dim fkOwnerName As String = ""
                    If foreignKey("columnFKOwner") IsNot Nothing Then
                        fkOwnerName = foreignKey("columnFKOwner").InnerText
                    End If
                    Dim fkTableName As String = ""
                    If foreignKey("columnFKTable") IsNot Nothing Then
                        fkTableName = foreignKey("columnFKTable").InnerText
                    End If
                    Dim fkColumn As String = ""
                    If foreignKey("columnFKColumn") IsNot Nothing Then
                        fkColumn = foreignKey("columnFKColumn").InnerText
                    End If
                    Dim fkColumnDisplay As String = ""
                    If foreignKey("columnFKColumnDisplay") IsNot Nothing Then
                        fkColumnDisplay = foreignKey("columnFKColumnDisplay").InnerText
                    End If
                    Dim fkCardinality As String = ""
                    If foreignKey("foreignKeyType") IsNot Nothing Then
                        fkCardinality = foreignKey("foreignKeyType").InnerText
                    End If

                    ' Maps the requested tag back to the field it came from. The final Return ""
                    ' is reached only if none of the six names match.
                    Select Case GetColumnTagName(xmlPropName)
                        Case GetColumnTagName(columnTags.FKOWNER)
                            Return fkOwnerName
                        Case GetColumnTagName(columnTags.FKTABLE)
                            Return fkTableName
                        Case GetColumnTagName(columnTags.FKCOLUMN)
                            Return fkColumn
                        Case GetColumnTagName(columnTags.FKNAME)
                            Return fkName
                        Case GetColumnTagName(columnTags.FKCOLUMN_DISPLAY)
                            Return fkColumnDisplay
                        Case GetColumnTagName(columnTags.FK_TYPE)
                            Return fkCardinality
                    End Select
                    Return ""

                Case Else
                    If Not IsNothing(field) Then
                        sub1 = field.SelectSingleNode(
                                        GetColumnTagName(xmlPropName))
                        If Not IsNothing(sub1) Then
                            val = sub1.InnerText
                        End If
                    End If

            End Select

            Return val

        End Function

        ''' <summary>
        ''' Writes "Y" or "N" into the column's required attribute. Interaction.Switch picks the
        ''' value paired with the first true condition, so exactly one of the two always applies.
        ''' </summary>
        Friend Sub SetRequiredFlag(ByRef column As XmlElement, ByVal required As Boolean)
            Dim reqStr As String = Interaction.Switch(required = True, "Y", required = False, "N")
            column.SetAttribute(GetColumnTagName(columnTags.REQUIRED), reqStr)
        End Sub

        ''' <summary>
        ''' Writes a table-level tag through SetMiscPropertyValue. A Nothing value is passed on as a
        ''' Nothing string instead of being converted, and any other value is converted with CStr.
        ''' </summary>
        Friend Function SetMiscAttribute(ByRef column As XmlElement,
                                         ByVal xmlPropName As miscTags,
                                         ByVal value As Object) As XmlElement
            If IsNothing(value) Then
                Return SetMiscPropertyValue(column,
                         GetMiscTagName(xmlPropName), CType(Nothing, String))
            Else
                Return SetMiscPropertyValue(column,
                         GetMiscTagName(xmlPropName), CStr(value))
            End If
        End Function

        ''' <summary>
        ''' Variant of the table-level write that also passes a parent key. The value goes through
        ''' CStr, including when it is Nothing.
        ''' </summary>
        Friend Sub SetMiscAttributeWithValue(ByRef column As XmlElement,
                                             ByVal xmlPropName As miscTags,
                                             ByVal parentKey As String,
                                             ByVal value As Object)
            SetMiscPropertyValue(column,
                     GetMiscTagName(xmlPropName), parentKey, CStr(value))
        End Sub

        ''' <summary>
        ''' Writes a column property under the given element by passing parent and child tag names
        ''' and the key to SetColumnPropertyValue, and returns the element it gives back. Nothing is
        ''' forwarded as a Nothing string.
        ''' </summary>
        Friend Function AppendColumnNode(ByVal column As XmlElement,
                                         ByVal parentTabName As parentTags,
                                         ByVal subTag As columnTags,
                                         ByVal tagKey As String,
                                         ByVal value As Object) As XmlElement
            If IsNothing(value) Then
                Return SetColumnPropertyValue(column,
                         GetParentTagName(parentTabName),
                         GetColumnTagName(subTag),
                         tagKey, CType(Nothing, String))
            Else
                Return SetColumnPropertyValue(column,
                         GetParentTagName(parentTabName),
                         GetColumnTagName(subTag),
                         tagKey, CStr(value))
            End If
        End Function

        ''' <summary>
        ''' Creates or sets a column property by column number; see CreateColumnElement.
        ''' </summary>
        Friend Function AddColumn(ByVal xmlPropName As columnTags,
                                  ByVal columnNumber As Integer,
                                  ByVal value As Object) As XmlElement
            Return CreateColumnElement(GetColumnTagName(xmlPropName), columnNumber,
                                  value)
        End Function

        ''' <summary>
        ''' Sets a column property, resolving column -1 by display name and creating it if not
        ''' found; see AddOrReuseColumn.
        ''' </summary>
        Friend Function AddColumnWithValue(ByVal xmlPropName As columnTags,
                                           ByVal columnNumber As Integer,
                                           ByVal tagValue As String,
                                           ByVal value As Object) As XmlElement
            Return AddOrReuseColumn(GetColumnTagName(xmlPropName), columnNumber,
                                  tagValue, value)
        End Function

        ''' <summary>
        ''' Sets a column property only when the column can be resolved; see UpdateColumnElement.
        ''' </summary>
        Friend Function UpdateColumnValue(ByVal xmlPropName As columnTags,
                                          ByVal columnNumber As Integer,
                                          ByVal tagValue As String,
                                          ByVal value As Object) As XmlElement
            Return UpdateColumnElement(GetColumnTagName(xmlPropName), columnNumber,
                                  tagValue, value)
        End Function

        ''' <summary>
        ''' Sets a property on the column with this number through SetColumnPropertyValue, then
        ''' stamps the ColumnNum and InternalName attributes with the same number. A negative number
        ''' changes nothing and returns Nothing.
        ''' </summary>
        Friend Function CreateColumnElement(ByVal xmlPropName As String,
                                            ByVal columnNumber As Integer,
                                            ByVal value As Object) As XmlElement
            Dim resultElement As XmlElement = Nothing
            Dim testStr As String

            If Not (columnNumber < 0) Then
                testStr = "" & CStr(columnNumber)

                ' The number text doubles as the column key passed to SetColumnPropertyValue, so
                ' ColumnNum and InternalName stay equal for columns created here.
                resultElement = SetColumnPropertyValue(Me.CurrentElement, "Column", xmlPropName, testStr, CStr(value))

                resultElement.SetAttribute(ColumnNumAttributeName, CStr(columnNumber))

                ' This check sits inside the non-negative branch. With the default threshold of 0
                ' it never marks a column here; it only takes effect if RequiredThreshold is
                ' raised.
                If columnNumber < RequiredThreshold Then
                    resultElement.SetAttribute(GetColumnTagName(columnTags.REQUIRED), "Y")
                End If
                resultElement.SetAttribute(GetColumnTagName(columnTags.INTERNAL_NAME), testStr)
            End If

            Return resultElement

        End Function

        ''' <summary>
        ''' Removes the first foreignKey child whose columnFKName text equals fkName from the column
        ''' with that InternalName. The column must exist, because the second query is run on it
        ''' directly. No value is assigned to the result.
        ''' </summary>
        Friend Function RemoveForeignKey(ByVal columnNumber As Integer,
                                         fkName As String) As Object

            ' Matches any direct child element by InternalName, not only elements named Column.
            Dim column As XmlElement = CType(Me.CurrentElement.SelectSingleNode(
                    "./*[@InternalName='" & CStr(columnNumber) & "']", Nothing), XmlElement)

            ' fkName sits inside a double-quoted XPath literal, so it must not contain a double
            ' quote.
            Dim fk As XmlElement = CType(column.SelectSingleNode(
                    "./" & GetColumnTagName(columnTags.FK) & "[" & GetColumnTagName(columnTags.FKNAME) & "=""" & fkName & """]", Nothing), XmlElement)
            If (Not fk Is Nothing) Then
                column.RemoveChild(fk)
            End If

        End Function

        ''' <summary>
        ''' Returns the column's foreignKey children, which may be an empty list, or Nothing when no
        ''' child has that InternalName. GetColumnValueByName relies on this Nothing to return "".
        ''' </summary>
        Friend Function GetForeignKeyNodes(ByVal columnNumber As Integer) As XmlNodeList
            Dim column As XmlElement = CType(Me.CurrentElement.SelectSingleNode(
                    "./*[@InternalName='" & CStr(columnNumber) & "']", Nothing), XmlElement)

            If column IsNot Nothing Then
                Return column.SelectNodes(
                    "./" & GetColumnTagName(columnTags.FK), Nothing)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Removes the first direct child of the numbered column whose name matches the tag, if one
        ''' exists. The column itself must exist.
        ''' </summary>
        Friend Function RemoveColumnChild(ByVal columnNumber As Integer,
                                          ByVal xmlPropName As columnTags) As Object

            Dim column As XmlElement = CType(Me.CurrentElement.SelectSingleNode(
                    "./*[@InternalName='" & CStr(columnNumber) & "']", Nothing), XmlElement)

            Dim fkNode As XmlElement = CType(column.SelectSingleNode(
                    "./" & GetColumnTagName(xmlPropName), Nothing), XmlElement)
            If (Not fkNode Is Nothing) Then
                column.RemoveChild(fkNode)
            End If

        End Function

        ''' <summary>
        ''' Like CreateColumnElement, but column -1 is first looked up by display name. If the
        ''' lookup fails, the property is still written under key "-1" and the column keeps number
        ''' -1.
        ''' </summary>
        Friend Function AddOrReuseColumn(ByVal xmlPropName As String, ByVal columnNumber As Integer, ByVal tagValue As String, ByVal value As Object) As XmlElement
            Dim resultElement As XmlElement = Nothing
            Dim testStr As String = "-1"
            Dim element As XmlElement = Nothing
            ' Example: a call with -1 and the text "Price" finds the column whose display name is
            ' "Price" and reuses its InternalName, say "4", as both key and number.
            If columnNumber = -1 Then
                ' if -1 is passed in as the column num, find the column num by checking DisplayName for the value being set.
                element = FindByAttributeEscaped(Me.CurrentElement, GetColumnTagName(columnTags.DISPLAY_NAME), tagValue)
                If Not element Is Nothing Then
                    testStr = element.GetAttribute("InternalName")
                    columnNumber = CInt(testStr)
                End If
            Else
                testStr = "" & CStr(columnNumber)
            End If

            resultElement = SetColumnPropertyValue(Me.CurrentElement, "Column", xmlPropName, testStr, CStr(value))

            resultElement.SetAttribute(ColumnNumAttributeName, CStr(columnNumber))

            ' An unresolved -1 is below the default threshold of 0, so that column is marked
            ' required with "Y".
            If columnNumber < RequiredThreshold Then
                resultElement.SetAttribute(GetColumnTagName(columnTags.REQUIRED), "Y")
            End If
            resultElement.SetAttribute(GetColumnTagName(columnTags.INTERNAL_NAME), testStr)

            Return resultElement
        End Function

        ''' <summary>
        ''' Same flow as AddOrReuseColumn, except that an unresolved -1 returns Nothing and leaves
        ''' the document untouched. Callers must check for Nothing.
        ''' </summary>
        Friend Function UpdateColumnElement(ByVal xmlPropName As String, ByVal columnNumber As Integer, ByVal tagValue As String, ByVal value As Object) As XmlElement
            Dim resultElement As XmlElement = Nothing
            Dim testStr As String = "-1"
            Dim element As XmlElement = Nothing
            If columnNumber = -1 Then
                ' if -1 is passed in as the column num, find the column num by checking DisplayName for the value being set.
                element = FindByAttributeEscaped(Me.CurrentElement, GetColumnTagName(columnTags.DISPLAY_NAME), tagValue)
                If element Is Nothing Then
                    ' this isn't an error condition in this case.
                    Return Nothing
                End If
                testStr = element.GetAttribute("InternalName")
                columnNumber = CInt(testStr)
            Else
                testStr = "" & CStr(columnNumber)
            End If

            resultElement = SetColumnPropertyValue(Me.CurrentElement, "Column", xmlPropName, testStr, CStr(value))

            resultElement.SetAttribute(ColumnNumAttributeName, CStr(columnNumber))

            If columnNumber < RequiredThreshold Then
                resultElement.SetAttribute(GetColumnTagName(columnTags.REQUIRED), "Y")
            End If
            resultElement.SetAttribute(GetColumnTagName(columnTags.INTERNAL_NAME), testStr)

            Return resultElement
        End Function

        ''' <summary>
        ''' Deletes the first Column whose ColumnNum matches. Numbers below RequiredThreshold are
        ''' never removed, and a missing column is ignored.
        ''' </summary>
        Friend Sub RemoveColumnByNum(ByVal newColumnNumber As Integer)
            Dim matchingSubProp As XmlNode
            Dim column As XmlElement = Me.CurrentElement

            matchingSubProp = column.SelectSingleNode("./" & GetParentTagName(parentTags.COLUMN) & "[@ColumnNum='" & CStr(newColumnNumber) & "']", Nothing)
            ' And evaluates both operands, but IsNothing never fails, so testing the threshold on
            ' a missing column is harmless.
            If Not IsNothing(matchingSubProp) And newColumnNumber >= RequiredThreshold Then
                Me.CurrentElement.RemoveChild(matchingSubProp)
            End If
        End Sub

        ''' <summary>
        ''' Returns the markup of the base document's SelectedElement, which may differ from
        ''' CurrentElement, or "" when nothing is selected.
        ''' </summary>
        Friend Function GetOuterXml() As String
            If Me.SelectedElement Is Nothing Then Return ""

            Return Me.SelectedElement.OuterXml
        End Function

        ''' <summary>
        ''' Splits a code name that starts with "column" into its text and a trailing number of up
        ''' to four digits. Other names leave namePart as "" and numberPart as -1.
        ''' </summary>
        Friend Shared Sub SplitColumnName(ByVal codeName As String, _
                                          ByRef namePart As String, ByRef numberPart As Integer)
            namePart = ""
            numberPart = -1

            ' StartsWith uses a case-sensitive, culture-sensitive comparison, so "Column12" is not
            ' split.
            If codeName.StartsWith("column") Then
                Dim ofs As Integer = 4
                ' Tries the last 4, 3, 2, then 1 characters. For "column12", "mn12" and "n12" are
                ' not numeric but "12" is, so ofs ends at 2. For "column12345", the first try
                ' "2345" already succeeds.
                Do While Not IsNumeric(Right(codeName, ofs)) And ofs > 0
                    ofs = ofs - 1
                Loop

                ' ofs reaching 0 means no trailing digits. Otherwise the example above gives
                ' namePart "column" (8 minus 2 characters) and numberPart 12.
                If ofs > 0 Then
                    namePart = Left(codeName, codeName.Length - ofs)
                    numberPart = CInt(Right(codeName, ofs))
                End If
            End If

        End Sub

#End Region

    End Class  ' TableDefinition2

#End Region

End Namespace  ' GalvaVik.Designer
