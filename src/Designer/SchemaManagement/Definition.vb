Imports System.Xml

Namespace Designer

    ''' <summary>
    ''' The XML document of one table definition as the application keeps it (a TableDefinition2):
    ''' an XMLDefinition root (Type attribute = table type), a ColumnDefinition element with one
    ''' Column element per column (ColumnNum attribute, column tags as children, foreignKey
    ''' children), and the table's own settings as further children of the root.
    ''' </summary>
    Public Class Definition
        Inherits TableDefinition2

        Friend Sub New(ByVal xml As String)
            MyBase.New(xml)
        End Sub

        ''' <summary>The element whose children are the columns.</summary>
        Friend ReadOnly Property ColumnDefinition() As XmlElement
            Get
                Return Me.CurrentElement
            End Get
        End Property

#Region "Table settings"

        ''' <summary>Text of a child element of the root, "" when there is none.</summary>
        Friend Function GetMiscValue(ByVal tag As String) As String
            Dim element As XmlElement = Me.DefinitionElement.Item(tag)
            If element Is Nothing Then Return ""
            Return element.InnerText
        End Function

        Friend Sub SetMiscValue(ByVal tag As String, ByVal value As String)
            SetMiscPropertyValue(Me.DefinitionElement, tag, value)
        End Sub

        Private Function GetFlag(ByVal tag As miscTags) As Boolean
            Return GetMiscValue(GetMiscTagName(tag)).Trim().ToUpperInvariant() = "Y"
        End Function

        Private Sub SetFlag(ByVal tag As miscTags, ByVal value As Boolean)
            SetMiscValue(GetMiscTagName(tag), If(value, "Y", "N"))
        End Sub

        Friend Function GetTableType() As TABLETYPES
            Return ParseTableType(Me.DefinitionElement.GetAttribute(TypeAttributeName))
        End Function

        Friend Sub SetTableType(ByVal tableType As TABLETYPES)
            Me.DefinitionElement.SetAttribute(TypeAttributeName, tableType.ToString())
        End Sub

        ''' <summary>A missing or unknown type name reads as GENERIC.</summary>
        Friend Overloads Shared Function ParseTableType(ByVal typeName As String) As TABLETYPES
            If typeName IsNot Nothing AndAlso [Enum].IsDefined(GetType(TABLETYPES), typeName.Trim().ToUpperInvariant()) Then
                Return CType([Enum].Parse(GetType(TABLETYPES), typeName.Trim().ToUpperInvariant()), TABLETYPES)
            End If
            Return TABLETYPES.GENERIC
        End Function

        ''' <summary>
        ''' The type a table gets when it becomes (isUser True) or stops being (False) the user
        ''' table.
        ''' </summary>
        Friend Shared Function SetUserType(ByVal typeName As String, ByVal isUser As Boolean) As TABLETYPES
            Return ParseTableType(typeName, isUser)
        End Function

        Friend Shared Function isUserType(ByVal tableType As TABLETYPES) As Boolean
            Return IsUserTableType(tableType)
        End Function

        Friend Shared Function isUserType(ByVal typeName As String) As Boolean
            Return IsUserTableType(ParseTableType(typeName))
        End Function

        Friend ReadOnly Property GetIsUserTable() As Boolean
            Get
                Return GetFlag(miscTags.IS_USER_TABLE)
            End Get
        End Property

        Friend Sub SetIsUserTable(ByVal value As Boolean)
            SetFlag(miscTags.IS_USER_TABLE, value)
        End Sub

        Friend ReadOnly Property GetIsRoleTable() As Boolean
            Get
                Return GetFlag(miscTags.IS_ROLE_TABLE)
            End Get
        End Property

        Friend Sub SetIsRoleTable(ByVal value As Boolean)
            SetFlag(miscTags.IS_ROLE_TABLE, value)
        End Sub

        Friend ReadOnly Property GetUserUserIDField() As String
            Get
                Return GetMiscValue(GetMiscTagName(miscTags.USER_ID_FIELD))
            End Get
        End Property

        Friend Sub SetUserUserIDField(ByVal value As String)
            SetMiscValue(GetMiscTagName(miscTags.USER_ID_FIELD), value)
        End Sub

        Friend ReadOnly Property GetUserUserNameField() As String
            Get
                Return GetMiscValue(GetMiscTagName(miscTags.USER_NAME_FIELD))
            End Get
        End Property

        Friend Sub SetUserUserNameField(ByVal value As String)
            SetMiscValue(GetMiscTagName(miscTags.USER_NAME_FIELD), value)
        End Sub

        Friend ReadOnly Property GetUserPasswordField() As String
            Get
                Return GetMiscValue(GetMiscTagName(miscTags.USER_PASSWORD_FIELD))
            End Get
        End Property

        Friend Sub SetUserPasswordField(ByVal value As String)
            SetMiscValue(GetMiscTagName(miscTags.USER_PASSWORD_FIELD), value)
        End Sub

        Friend ReadOnly Property GetRoleUserIDField() As String
            Get
                Return GetMiscValue(GetMiscTagName(miscTags.ROLE_USER_ID_FIELD))
            End Get
        End Property

        Friend Sub SetRoleUserIDField(ByVal value As String)
            SetMiscValue(GetMiscTagName(miscTags.ROLE_USER_ID_FIELD), value)
        End Sub

        Friend ReadOnly Property GetRoleRoleIDField() As String
            Get
                Return GetMiscValue(GetMiscTagName(miscTags.ROLE_ROLE_ID))
            End Get
        End Property

        Friend Sub SetRoleRoleIDField(ByVal value As String)
            SetMiscValue(GetMiscTagName(miscTags.ROLE_ROLE_ID), value)
        End Sub

#End Region

#Region "Columns"

        ''' <summary>One value of the column with this ColumnNum; "" when it has none.</summary>
        Friend Function GetValue(ByVal columnNum As String, ByVal tag As columnTags) As String
            Return GetColumnValue(CInt(columnNum), tag)
        End Function

        ''' <summary>
        ''' INTERNAL_NAME is the column's attribute; every other tag is the text of its child.
        ''' "" when the tag is missing.
        ''' </summary>
        Friend Shared Function ReadColumnTag(ByVal column As XmlElement, ByVal tag As columnTags) As String
            If tag = columnTags.INTERNAL_NAME Then Return column.GetAttribute(GetColumnTagName(tag))
            Dim child As XmlElement = column.Item(GetColumnTagName(tag))
            If child Is Nothing Then Return ""
            Return child.InnerText.Trim()
        End Function

        Friend Shared Sub WriteColumnTag(ByVal column As XmlElement, ByVal tag As columnTags, ByVal value As String)
            If tag = columnTags.INTERNAL_NAME Then
                column.SetAttribute(GetColumnTagName(tag), value)
                Return
            End If
            Dim child As XmlElement = column.Item(GetColumnTagName(tag))
            If child Is Nothing Then
                child = column.OwnerDocument.CreateElement(GetColumnTagName(tag))
                column.AppendChild(child)
            End If
            child.InnerText = value
        End Sub

        ''' <summary>The foreignKey elements of the column with this ColumnNum.</summary>
        Friend Function GetColumnFks(ByVal columnNum As String) As XmlNodeList
            Dim column As XmlElement = CType(Me.CurrentElement.SelectSingleNode(GetParentTagName(parentTags.COLUMN) & "[@" & ColumnNumAttributeName & "='" & columnNum & "']"), XmlElement)
            If column Is Nothing Then Return Nothing
            Return column.SelectNodes(GetColumnTagName(columnTags.FK))
        End Function

#End Region

    End Class

End Namespace
