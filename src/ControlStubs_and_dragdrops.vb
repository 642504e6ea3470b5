' Defines two drag items that the designer's tab pages hand to drop targets through the
' IDragNDropObject interface. A drop target reads Names for display, asks CanDrop with a page
' section, checks ObjectType, and takes GetGenTagPrototype as the markup to insert, plus Payload
' for extra data. FieldLabelDragItem builds its tag from a single label and carries no payload.
' OtherDragItem returns whatever prototype, names and name/value payload were stored on it. Both
' items answer CanDrop from one stored flag, whatever section is asked.
Imports GalvaVik.Designer
Imports GalvaVik.DesignerUI

Partial Friend Class FieldLabelTabPage
    Inherits System.Windows.Forms.TabPage

    Partial Private Class FieldLabelDragItem
        Implements IDragNDropObject

        ''' <summary>
        ''' The label set here feeds both Names and the FIELDLABEL tag, so both change with it.
        ''' </summary>
        Friend Property DisplayName() As String
            Get
                Return Me.m_label
            End Get
            Set(ByVal value As String)
                Me.m_label = value
            End Set
        End Property

        Friend ReadOnly Property Names() As String() Implements IDragNDropObject.Names
            Get
                ' This is always a one-element array holding the current label, and a new array is
                ' built on each read.
                Dim result(0) As String
                result(0) = Me.m_label
                Return result
            End Get
        End Property

        Friend Function CanDrop(ByVal sectionName As SectionNameType) As Boolean Implements IDragNDropObject.CanDrop
            ' The section is ignored, so every section gets the same stored answer.
            Return Me.m_canDrop
        End Function

        Friend ReadOnly Property ObjectType() As String Implements IDragNDropObject.ObjectType
            Get
                Return "FieldLabel"
            End Get
        End Property

        Friend ReadOnly Property FieldName() As String Implements IDragNDropObject.FieldName
            Get
                ' A missing or whitespace-only field name falls back to the literal "FieldName",
                ' so this property never returns Nothing or blank.
                If m_FieldName Is Nothing OrElse m_FieldName.Trim = "" Then
                    Return "FieldName"
                End If
                Return m_FieldName
            End Get
        End Property

        Friend Property Table() As GalvaVik.Designer.ColumnInfo
            Get
                Return m_table
            End Get
            Set(ByVal value As GalvaVik.Designer.ColumnInfo)
                Me.m_table = value
            End Set
        End Property

        Friend ReadOnly Property TableName As String Implements IDragNDropObject.TableName
            Get
                ' This reads the alias of the column set through Table, so Table must be assigned
                ' before this property is read.
                Return m_table.Alias
            End Get
        End Property

        Friend ReadOnly Property Payload() As Object Implements IDragNDropObject.Payload
            Get
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property GetGenTagPrototype() As String Implements IDragNDropObject.GetGenTagPrototype
            Get
                ' A label of City yields <GEN:FIELDLABEL NAME="City" />.
                Return "<GEN:FIELDLABEL NAME=" & """" & Me.m_label & """" & " />"
            End Get
        End Property

    End Class
End Class

Partial Friend Class OtherTabPage
    Inherits System.Windows.Forms.TabPage

    Partial Private Class OtherDragItem
        Implements IDragNDropObject

        Friend Property GenTagPrototype() As String
            Get
                Return Me.m_genTagPrototype
            End Get
            Set(ByVal value As String)
                Me.m_genTagPrototype = value
            End Set
        End Property

        Friend Property ValueName() As String
            Get
                Return Me.m_valueName
            End Get
            Set(ByVal value As String)
                Me.m_valueName = value
            End Set
        End Property

        ''' <summary>
        ''' Despite its name, this sets the names: ToArray copies the list into a new array, so
        ''' later edits to the list do not reach Names.
        ''' </summary>
        Friend Sub DisplayName(ByVal nameList As List(Of String))
            m_names = nameList.ToArray()
        End Sub

        ReadOnly Property Names() As String() Implements IDragNDropObject.Names
            Get
                ' This returns the stored array itself rather than a copy.
                Return m_names
            End Get
        End Property

        Friend Function CanDrop(ByVal sectionName As SectionNameType) As Boolean Implements IDragNDropObject.CanDrop
            Return Me.m_canDrop
        End Function

        Friend ReadOnly Property ObjectType() As String Implements IDragNDropObject.ObjectType
            Get
                Return "Other"
            End Get
        End Property

        Friend ReadOnly Property FieldName() As String Implements IDragNDropObject.FieldName
            Get
                ' This item has no field or table, so FieldName and TableName both report Nothing.
                Return Nothing
            End Get
        End Property

        Friend ReadOnly Property TableName As String Implements IDragNDropObject.TableName
            Get
                Return Nothing
            End Get
        End Property

        Friend Property Payload() As PageDesignerPanel.NameValuePair2
            Get
                Return Me.m_payload
            End Get
            Set(ByVal value As PageDesignerPanel.NameValuePair2)
                Me.m_payload = value
            End Set
        End Property

        ''' <summary>
        ''' The drop carries the name/value pair set in Payload.
        ''' </summary>
        Private ReadOnly Property DropPayload() As Object Implements IDragNDropObject.Payload
            Get
                Return Me.m_payload
            End Get
        End Property

        Friend ReadOnly Property GetGenTagPrototype() As String Implements IDragNDropObject.GetGenTagPrototype
            Get
                ' This is the same value as GenTagPrototype, read by the interface under this
                ' name.
                Return Me.m_genTagPrototype
            End Get
        End Property

        Friend Function Clone() As OtherDragItem

            ' All five stored values go to the constructor, so the copy matches the original's
            ' names, tag, drop rule and payload.
            Dim newControlDragPanel As New OtherDragItem(m_valueName, m_names, m_genTagPrototype, m_canDrop, m_payload)

            Return newControlDragPanel

        End Function

    End Class

End Class
