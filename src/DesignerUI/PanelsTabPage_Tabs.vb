' Defines the drag item for panels on the panels tab page, describing a record or table panel to
' drop into a page. The constructor derives the control name from the table code name and the kind
' of panel being dropped. That name then feeds Names and the GEN:RECORD or GEN:TABLE tag. CanDrop
' decides from the page section and, inside panels, from the type of panel under the cursor.
' Display options set through FormDisplayOptions travel with the drop as its Payload.
Imports BaseClasses.Utils
Imports GalvaVik.Designer

Namespace DesignerUI

    Partial Friend Class PanelsTabPage
        Inherits System.Windows.Forms.TabPage

#Region "Builder Tab"
        Partial Private Class PanelDragItem
            Implements IDragNDropObject

            ''' <summary>
            ''' foreignKey and allowDrop are optional. Without them the key is Nothing and every
            ''' CanDrop check answers False.
            ''' </summary>
            Public Sub New(panelWhereToDropType As String, panelBeingDroppedType As String, sourceTableName As String, tableCodeName As String, Optional foreignKey As GalvaVik.Designer.Schema.ColumnInfo = Nothing, Optional allowDrop As Boolean = False)
                Me.m_panelWhereToDropType = ""
                Me.m_htmlFormDisplayOptions = Nothing
                Me.m_fKey = foreignKey
                Me.m_CanDrop = allowDrop

                Me.m_panelBeingDroppedType = panelBeingDroppedType
                Me.m_tableName = sourceTableName

                Me.m_aspxFileName = tableCodeName
                Me.m_panelWhereToDropType = panelWhereToDropType

                ' m_aspxFileName keeps the raw code name, while m_codeName gets a suffix. For
                ' example, Customers with EditTable or ShowTable becomes CustomersTableControl,
                ' with EditRecord or ShowRecord it becomes CustomersRecordControl, and any other
                ' panel type leaves Customers unchanged.
                Select Case panelBeingDroppedType
                    Case "EditRecord", "ShowRecord"
                        Me.m_codeName = tableCodeName & "RecordControl"

                    Case "EditTable", "ShowTable"
                        Me.m_codeName = tableCodeName & "TableControl"

                    Case Else
                        Me.m_codeName = tableCodeName
                End Select
            End Sub

            Friend Property ControlName() As String
                Get
                    Return Me.m_codeName
                End Get
                Set(value As String)
                    ' Renaming changes Names and the tag's NAME, but the choice between TABLE and
                    ' RECORD still follows the panel type given at construction.
                    m_codeName = value
                End Set
            End Property

            ReadOnly Property Names() As String() Implements IDragNDropObject.Names
                Get
                    Dim result(0) As String
                    result(0) = Me.m_codeName
                    Return result
                End Get
            End Property

            Friend Function CanDrop(ByVal sectionName As SectionNameType) As Boolean Implements IDragNDropObject.CanDrop
                ' Only the Body section and panels can accept the drop, and then only when
                ' allowDrop was set.
                Select Case sectionName
                    Case SectionNameType.Panel
                        ' Table panels refuse the drop, while record and blank panels follow the
                        ' flag. Any other panel type leaves the Select without a Return, so the
                        ' function yields False, the Boolean default.
                        Select Case Me.m_panelWhereToDropType
                            Case "RecordPanelControl"
                                Return Me.m_CanDrop
                            Case "TablePanelControl"
                                Return False
                            Case "BlankPanelControl"
                                Return Me.m_CanDrop
                        End Select
                    Case SectionNameType.Menu
                        Return False
                    Case SectionNameType.Footer
                        Return False
                    Case SectionNameType.Body
                        Return Me.m_CanDrop
                    Case SectionNameType.Header
                        Return False
                    Case Else
                        Return False
                End Select
            End Function

            Friend ReadOnly Property ObjectType() As String Implements IDragNDropObject.ObjectType
                Get
                    Return "Panels"
                End Get
            End Property

            Friend ReadOnly Property GetGenTagPrototype() As String Implements IDragNDropObject.GetGenTagPrototype

                Get

                    ' The tag is chosen by testing InvariantLCase of the panel type for "table". A
                    ' code name of CustomersTableControl then gives <GEN:TABLE
                    ' NAME="CustomersTableControl"/>; otherwise the same name goes into a
                    ' GEN:RECORD tag.
                    If (StringUtils.InvariantLCase(m_panelBeingDroppedType).Contains("table")) Then
                        Return "<GEN:TABLE NAME=" & """" & Me.m_codeName & """" & "/>"
                    Else
                        Return "<GEN:RECORD NAME=" & """" & Me.m_codeName & """" & "/>"

                    End If
                End Get

            End Property

            Friend ReadOnly Property TableName As String Implements IDragNDropObject.TableName
                Get
                    Return Me.m_tableName
                End Get
            End Property

            Friend Property FormDisplayOptions As PageDesignerPanel.PanelInfo
                Get
                    Return Me.m_htmlFormDisplayOptions

                End Get

                Set(value As PageDesignerPanel.PanelInfo)
                    Me.m_htmlFormDisplayOptions = value

                End Set
            End Property

            ReadOnly Property Payload() As Object Implements IDragNDropObject.Payload
                Get
                    ' The drop's payload is the PanelInfo set through FormDisplayOptions, which
                    ' the constructor starts at Nothing.
                    Return Me.m_htmlFormDisplayOptions

                End Get
            End Property

            ReadOnly Property FieldName() As String Implements IDragNDropObject.FieldName
                Get
                    Return Nothing
                End Get
            End Property

            Friend Property FKey As GalvaVik.Designer.Schema.ColumnInfo
                Get
                    ' This is the foreign-key column passed to the constructor, or Nothing when it
                    ' was omitted.
                    Return Me.m_fKey
                End Get
                Set(value As GalvaVik.Designer.Schema.ColumnInfo)
                    Me.m_fKey = value
                End Set
            End Property

            ''' <summary>
            ''' This is the panel type as passed in, before any suffix was added to the control
            ''' name.
            ''' </summary>
            Friend ReadOnly Property PanelType As String
                Get
                    Return Me.m_panelBeingDroppedType
                End Get

            End Property

        End Class

#End Region

    End Class
End Namespace
