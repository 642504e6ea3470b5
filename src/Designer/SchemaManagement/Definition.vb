Imports System.Xml

Namespace Designer

    ''' <summary>
    ''' The XML document of one table definition as the application keeps it:
    ''' an XMLDefinition root (Type attribute = table type), a ColumnDefinition element with one
    ''' Column element per column (ColumnNum attribute, column tags as children, foreignKey
    ''' children), and the table's own settings as further children of the root.
    ''' Same vocabulary as TableDefinition2.
    ''' </summary>
    Public Class Definition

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
        End Enum

        Friend Shared ReadOnly ColumnTagNames() As String = New String() { _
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

        Friend Const RootTag As String = "XMLDefinition"
        Friend Const ColumnDefinitionTag As String = "ColumnDefinition"
        Friend Const ColumnTag As String = "Column"
        Friend Const TypeAttribute As String = "Type"
        Friend Const ColumnNumAttribute As String = "ColumnNum"

        Private _document As XmlDocument

        Friend Sub New(ByVal xml As String)
            _document = New XmlDocument()
            _document.LoadXml(xml)
        End Sub

        Friend Shared Function TagName(ByVal tag As columnTags) As String
            Return ColumnTagNames(tag)
        End Function

        Friend ReadOnly Property Document() As XmlDocument
            Get
                Return _document
            End Get
        End Property

        Friend ReadOnly Property ColumnDefinition() As XmlElement
            Get
                Dim result As XmlElement = _document.DocumentElement.Item(ColumnDefinitionTag)
                If result Is Nothing Then
                    result = _document.CreateElement(ColumnDefinitionTag)
                    _document.DocumentElement.PrependChild(result)
                End If
                Return result
            End Get
        End Property

        Friend Function GetOuterXml() As String
            Return _document.DocumentElement.OuterXml
        End Function

#Region "Table settings"

        ''' <summary>Text of a child element of the root, "" when there is none.</summary>
        Friend Function GetMiscValue(ByVal tag As String) As String
            Dim element As XmlElement = _document.DocumentElement.Item(tag)
            If element Is Nothing Then Return ""
            Return element.InnerText
        End Function

        Friend Sub SetMiscValue(ByVal tag As String, ByVal value As String)
            Dim element As XmlElement = _document.DocumentElement.Item(tag)
            If element Is Nothing Then
                element = _document.CreateElement(tag)
                _document.DocumentElement.AppendChild(element)
            End If
            element.InnerText = value
        End Sub

        Private Function GetFlag(ByVal tag As String) As Boolean
            Return GetMiscValue(tag).Trim().ToUpperInvariant() = "Y"
        End Function

        Private Sub SetFlag(ByVal tag As String, ByVal value As Boolean)
            SetMiscValue(tag, If(value, "Y", "N"))
        End Sub

        Friend Function GetTableType() As TABLETYPES
            Return ParseTableType(_document.DocumentElement.GetAttribute(TypeAttribute))
        End Function

        Friend Sub SetTableType(ByVal tableType As TABLETYPES)
            _document.DocumentElement.SetAttribute(TypeAttribute, tableType.ToString())
        End Sub

        ''' <summary>A missing or unknown type name reads as GENERIC.</summary>
        Friend Shared Function ParseTableType(ByVal typeName As String) As TABLETYPES
            If typeName IsNot Nothing AndAlso [Enum].IsDefined(GetType(TABLETYPES), typeName.Trim().ToUpperInvariant()) Then
                Return CType([Enum].Parse(GetType(TABLETYPES), typeName.Trim().ToUpperInvariant()), TABLETYPES)
            End If
            Return TABLETYPES.GENERIC
        End Function

        ''' <summary>
        ''' The type a table gets when it becomes (isUser True) or stops being (False) the user
        ''' table: GENERIC and USER, VIEW and USERVIEW swap; other types stay.
        ''' </summary>
        Friend Shared Function SetUserType(ByVal typeName As String, ByVal isUser As Boolean) As TABLETYPES
            Dim current As TABLETYPES = ParseTableType(typeName)
            If isUser Then
                If current = TABLETYPES.GENERIC Then Return TABLETYPES.USER
                If current = TABLETYPES.VIEW Then Return TABLETYPES.USERVIEW
            Else
                If current = TABLETYPES.USER Then Return TABLETYPES.GENERIC
                If current = TABLETYPES.USERVIEW Then Return TABLETYPES.VIEW
            End If
            Return current
        End Function

        Friend Shared Function isUserType(ByVal tableType As TABLETYPES) As Boolean
            Return tableType = TABLETYPES.USER OrElse tableType = TABLETYPES.USERVIEW
        End Function

        Friend Shared Function isUserType(ByVal typeName As String) As Boolean
            Return isUserType(ParseTableType(typeName))
        End Function

        Friend ReadOnly Property GetIsUserTable() As Boolean
            Get
                Return GetFlag("IsUserTable")
            End Get
        End Property

        Friend Sub SetIsUserTable(ByVal value As Boolean)
            SetFlag("IsUserTable", value)
        End Sub

        Friend ReadOnly Property GetIsRoleTable() As Boolean
            Get
                Return GetFlag("IsRoleTable")
            End Get
        End Property

        Friend Sub SetIsRoleTable(ByVal value As Boolean)
            SetFlag("IsRoleTable", value)
        End Sub

        Friend ReadOnly Property GetUserUserIDField() As String
            Get
                Return GetMiscValue("UserUserIDField")
            End Get
        End Property

        Friend Sub SetUserUserIDField(ByVal value As String)
            SetMiscValue("UserUserIDField", value)
        End Sub

        Friend ReadOnly Property GetUserUserNameField() As String
            Get
                Return GetMiscValue("UserUserNameField")
            End Get
        End Property

        Friend Sub SetUserUserNameField(ByVal value As String)
            SetMiscValue("UserUserNameField", value)
        End Sub

        Friend ReadOnly Property GetUserPasswordField() As String
            Get
                Return GetMiscValue("UserPassword")
            End Get
        End Property

        Friend Sub SetUserPasswordField(ByVal value As String)
            SetMiscValue("UserPassword", value)
        End Sub

        Friend ReadOnly Property GetRoleUserIDField() As String
            Get
                Return GetMiscValue("RoleUserID")
            End Get
        End Property

        Friend Sub SetRoleUserIDField(ByVal value As String)
            SetMiscValue("RoleUserID", value)
        End Sub

        Friend ReadOnly Property GetRoleRoleIDField() As String
            Get
                Return GetMiscValue("RoleRoleID")
            End Get
        End Property

        Friend Sub SetRoleRoleIDField(ByVal value As String)
            SetMiscValue("RoleRoleID", value)
        End Sub

#End Region

#Region "Columns"

        ''' <summary>The Column element with this ColumnNum, or Nothing.</summary>
        Friend Function GetColumnElement(ByVal columnNum As String) As XmlElement
            For Each node As XmlNode In ColumnDefinition.ChildNodes
                Dim element As XmlElement = TryCast(node, XmlElement)
                If element IsNot Nothing AndAlso element.GetAttribute(ColumnNumAttribute) = columnNum Then
                    Return element
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' INTERNAL_NAME is the column's attribute; every other tag is the text of its child.
        ''' "" when the column or the tag is missing.
        ''' </summary>
        Friend Function GetValue(ByVal columnNum As String, ByVal tag As columnTags) As String
            Dim column As XmlElement = GetColumnElement(columnNum)
            If column Is Nothing Then Return ""
            Return GetColumnValue(column, tag)
        End Function

        Friend Shared Function GetColumnValue(ByVal column As XmlElement, ByVal tag As columnTags) As String
            If tag = columnTags.INTERNAL_NAME Then Return column.GetAttribute(TagName(tag))
            Dim child As XmlElement = column.Item(TagName(tag))
            If child Is Nothing Then Return ""
            Return child.InnerText.Trim()
        End Function

        Friend Shared Sub SetColumnValue(ByVal column As XmlElement, ByVal tag As columnTags, ByVal value As String)
            If tag = columnTags.INTERNAL_NAME Then
                column.SetAttribute(TagName(tag), value)
                Return
            End If
            Dim child As XmlElement = column.Item(TagName(tag))
            If child Is Nothing Then
                child = column.OwnerDocument.CreateElement(TagName(tag))
                column.AppendChild(child)
            End If
            child.InnerText = value
        End Sub

        ''' <summary>The foreignKey elements of the column with this ColumnNum.</summary>
        Friend Function GetColumnFks(ByVal columnNum As String) As XmlNodeList
            Dim column As XmlElement = GetColumnElement(columnNum)
            If column Is Nothing Then Return Nothing
            Return column.SelectNodes(TagName(columnTags.FK))
        End Function

#End Region

    End Class

End Namespace
