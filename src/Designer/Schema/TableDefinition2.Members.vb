Namespace Designer.Schema

    ''' <summary>
    ''' A table definition of the application read from its XML (see
    ''' SchemaManagement.XmlTableDefinition, which holds the document): its columns, its link
    ''' status and the four record flags (create, edit, delete, view), each recorded with the
    ''' source (Database or User) that set it.
    ''' </summary>
    Partial Friend Class TableDefinition2

        Private _xml As SchemaManagement.XmlTableDefinition

        ''' <summary>A definition read from its XML text.</summary>
        Friend Sub New(ByVal content As String)
            Me.New()
            _xml = New SchemaManagement.XmlTableDefinition(content)
        End Sub

        ''' <summary>A definition over a table definition document (as read from a database).</summary>
        Friend Sub New(ByVal definition As SchemaManagement.XmlTableDefinition)
            Me.New()
            _xml = definition
            Connection = definition.Connection
        End Sub

        Friend Function GetTableName() As String
            Return _xml.TableName
        End Function

        ''' <summary>The TemplateName setting of the definition, "" when it has none.</summary>
        Friend ReadOnly Property TemplateName() As String
            Get
                Return _xml.Definition.GetMiscValue("TemplateName")
            End Get
        End Property

        ''' <summary>The table type's name (GENERIC, VIRTUAL …).</summary>
        Friend Function GetTableType() As String
            Return _xml.GetTableType().ToString()
        End Function

        ''' <summary>"TO_BE_UNLINKED" for a table to be taken out of the application.</summary>
        Friend ReadOnly Property LinkStatus() As String
            Get
                Return _xml.Status
            End Get
        End Property

        Private Sub LoadColumns()
            ColumnList = _xml.GetColumns()
            _columnsLoaded = True
        End Sub

#Region "Record flags"

        ''' <summary>Whether the source grants creating records.</summary>
        Default Friend Property Item(ByVal source As DefinitionDocument.DataSources) As Boolean
            Get
                Return GetFlag(Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_CREATE_RECORDS, source)
            End Get
            Set(ByVal value As Boolean)
                SetFlag(Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_CREATE_RECORDS, source, value)
            End Set
        End Property

        Friend Property CanEditRecords(ByVal source As DefinitionDocument.DataSources) As Boolean
            Get
                Return GetFlag(Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_EDIT_RECORDS, source)
            End Get
            Set(ByVal value As Boolean)
                SetFlag(Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_EDIT_RECORDS, source, value)
            End Set
        End Property

        Friend Property CanDeleteRecords(ByVal source As DefinitionDocument.DataSources) As Boolean
            Get
                Return GetFlag(Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_DELETE_RECORDS, source)
            End Get
            Set(ByVal value As Boolean)
                SetFlag(Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_DELETE_RECORDS, source, value)
            End Set
        End Property

        Friend Property CanViewRecords(ByVal source As DefinitionDocument.DataSources) As Boolean
            Get
                Return GetFlag(Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_VIEW_RECORDS, source)
            End Get
            Set(ByVal value As Boolean)
                SetFlag(Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_VIEW_RECORDS, source, value)
            End Set
        End Property

        ''' <summary>False when the database set the table not editable.</summary>
        Friend Function IsWritableInDatabase() As Boolean
            Return Not (_xml.Definition.CanEditRecords() = DefinitionDocument.DataSources.Database AndAlso _
                        Not FlagValue(Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_EDIT_RECORDS))
        End Function

        Private Function FlagValue(ByVal tag As Global.GalvaVik.Designer.TableDefinition2.miscTags) As Boolean
            Return _xml.Definition.GetMiscValue(Global.GalvaVik.Designer.TableDefinition2.GetMiscTagName(tag)).Trim().ToUpperInvariant() = "Y"
        End Function

        Private Function FlagSource(ByVal tag As Global.GalvaVik.Designer.TableDefinition2.miscTags) As DefinitionDocument.DataSources
            Select Case tag
                Case Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_CREATE_RECORDS
                    Return _xml.Definition.CanCreateRecords()
                Case Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_EDIT_RECORDS
                    Return _xml.Definition.CanEditRecords()
                Case Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_DELETE_RECORDS
                    Return _xml.Definition.CanDeleteRecords()
                Case Else
                    Return _xml.Definition.CanViewRecords()
            End Select
        End Function

        Private Function GetFlag(ByVal tag As Global.GalvaVik.Designer.TableDefinition2.miscTags, ByVal source As DefinitionDocument.DataSources) As Boolean
            Return FlagSource(tag) = source AndAlso FlagValue(tag)
        End Function

        ''' <summary>Writes the flag (Y or N) and records the source that set it.</summary>
        Private Sub SetFlag(ByVal tag As Global.GalvaVik.Designer.TableDefinition2.miscTags, ByVal source As DefinitionDocument.DataSources, ByVal value As Boolean)
            _xml.Definition.SetMiscValue(Global.GalvaVik.Designer.TableDefinition2.GetMiscTagName(tag), If(value, "Y", "N"))
            Select Case tag
                Case Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_CREATE_RECORDS
                    _xml.Definition.SetCanCreateRecords(source)
                Case Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_EDIT_RECORDS
                    _xml.Definition.SetCanEditRecords(source)
                Case Global.GalvaVik.Designer.TableDefinition2.miscTags.CAN_DELETE_RECORDS
                    _xml.Definition.SetCanDeleteRecords(source)
                Case Else
                    _xml.Definition.SetCanViewRecords(source)
            End Select
        End Sub

#End Region

        Friend Sub Dispose() Implements System.IDisposable.Dispose
            ColumnList = Nothing
            _columnsLoaded = False
        End Sub

    End Class

    ''' <summary>The layout of a table definition's pages (Layout, CurrentLayout); nothing sets one yet.</summary>
    Friend Class TableLayout
    End Class

End Namespace

