' Describes a row button drag item that generates an IMAGEBUTTON tag under its item name and
' carries a ButtonInfo as its payload. Its drop permission is a settable property, so DropAllowed
' can change after the item is built and CanDrop reflects the current value. Display text, source
' field and annotation are held alongside, but no IDragNDropObject member uses them.
Namespace DesignerUI
    Partial Friend Class FieldsTabPage
        Inherits TabPage

#Region "Private Int Class"
        Partial Private Class RowButtonsDragItem
            Implements IDragNDropObject

            Friend ReadOnly Property DisplayText() As String
                Get
                    Return _displayText
                End Get
            End Property

            Friend Property SourceField() As String
                Get
                    Return _sourceField
                End Get
                Set(ByVal Value As String)
                    _sourceField = Value
                End Set
            End Property

            Friend Property ItemName() As String
                Get
                    Return _itemName
                End Get
                Set(ByVal Value As String)
                    _itemName = Value
                End Set
            End Property

            Friend ReadOnly Property Names() As String() _
            Implements IDragNDropObject.Names
                Get
                    Dim result(0) As String
                    ' The item name is the sole entry and also the Name written into the tag, so
                    ' renaming it through ItemName changes both.
                    result(0) = _itemName
                    Return result
                End Get
            End Property

            Friend ReadOnly Property FieldName() As String _
            Implements IDragNDropObject.FieldName
                Get
                    ' Row buttons carry no field, so this always returns Nothing.
                    Return Nothing
                End Get
            End Property

            Friend Property DropAllowed() As Boolean
                Get
                    Return _dropAllowed
                End Get
                Set(ByVal Value As Boolean)
                    _dropAllowed = Value
                End Set
            End Property

            Friend ReadOnly Property ObjectType() As String _
            Implements IDragNDropObject.ObjectType
                Get
                    ' The tag shape matches the buttons tab item, but this object type differs
                    ' from that item's "Buttons".
                    Return "RowButtons"
                End Get
            End Property

            Friend Property ButtonSpec() As PageDesignerPanel.ButtonInfo
                Get
                    Return _buttonSpec
                End Get
                Set(ByVal Value As PageDesignerPanel.ButtonInfo)
                    _buttonSpec = Value
                End Set
            End Property

            Friend ReadOnly Property Payload() As Object _
            Implements IDragNDropObject.Payload
                Get
                    ' Returns the same ButtonInfo that ButtonSpec holds, so setting ButtonSpec
                    ' replaces the payload.
                    Return _buttonSpec
                End Get
            End Property

            Friend ReadOnly Property TableName() As String _
            Implements IDragNDropObject.TableName
                Get
                    Return _tableName
                End Get
            End Property

            ''' <summary>
            ''' A row button may be dropped wherever DropAllowed says, whatever the section.
            ''' </summary>
            Friend Function CanDrop(ByVal sectionName As GalvaVik.Designer.SectionNameType) As Boolean _
            Implements IDragNDropObject.CanDrop
                Return _dropAllowed
            End Function

            Friend ReadOnly Property GetGenTagPrototype() As String _
            Implements IDragNDropObject.GetGenTagPrototype
                Get
                    ' For example, item name "Edit" gives <GEN:IMAGEBUTTON Name="Edit" />.
                    Return "<GEN:IMAGEBUTTON Name=""" + _itemName + """ />"
                End Get
            End Property

            Friend Property Annotation() As String
                Get
                    Return _annotation
                End Get
                Set(ByVal Value As String)
                    _annotation = Value
                End Set
            End Property


        End Class
#End Region


    End Class
End Namespace
