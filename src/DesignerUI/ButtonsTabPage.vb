' Describes a button that can be dragged from the buttons tab onto a page design, pairing a
' prototype button's settings with a generated tag. The constructor fixes the table name, table
' code and drop permission, and builds a ButtonInfo from the prototype. It then derives the button
' code from the table code plus the prototype's action type. Names, GetGenTagPrototype and Payload
' expose that code and ButtonInfo through IDragNDropObject, and CanDrop gives the same answer for
' every section.
Namespace DesignerUI
    Partial Friend Class ButtonsTabPage
        Inherits TabPage


#Region "Private Int Class"
        Partial Private Class ButtonDragItem
            Implements IDragNDropObject

            ' Constructor
            Public Sub New(ByVal tableName As String, ByVal tableCodeName As String, ByVal btnProtoType As GalvaVik.Designer.ButtonControl, ByVal canDrop As Boolean)
                _tableName = tableName
                _tableCode = tableCodeName
                _buttonSpec = New PageDesignerPanel.ButtonInfo(btnProtoType, "Button")
                _canDrop = canDrop
                ' TableCode reads _tableCode, so this line must follow the assignment above. For
                ' example, table code "Orders" with an action type whose ToString gives "Add"
                ' yields "OrdersAdd". Changing TableCode later does not recompute the button code.
                _buttonCode = Me.TableCode + btnProtoType.ButtonActionType.ToString
            End Sub

            Friend Property ButtonCode() As String
                Get
                    Return _buttonCode
                End Get
                Set(ByVal Value As String)
                    _buttonCode = Value
                End Set
            End Property

            Friend ReadOnly Property Names() As String() _
            Implements IDragNDropObject.Names
                Get
                    ' A fresh one-element array holding only the button code is built on each
                    ' read, so a caller that changes it does not affect the item.
                    Dim result(0) As String
                    result(0) = _buttonCode

                    Return result
                End Get
            End Property

            Friend ReadOnly Property FieldName() As String _
            Implements IDragNDropObject.FieldName
                Get
                    Return Nothing
                End Get
            End Property

            Friend Function CanDrop(ByVal sectionName As GalvaVik.Designer.SectionNameType) As Boolean _
            Implements IDragNDropObject.CanDrop
                ' The section is ignored, so the flag fixed at construction decides for every
                ' section alike.
                Return _canDrop
            End Function

            Friend ReadOnly Property ObjectType() As String _
            Implements IDragNDropObject.ObjectType
                Get
                    Return "Buttons"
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
                    Return _buttonSpec
                End Get
            End Property

            Friend ReadOnly Property GetGenTagPrototype() As String _
            Implements IDragNDropObject.GetGenTagPrototype
                Get
                    ' With button code "OrdersAdd" this yields <GEN:IMAGEBUTTON Name="OrdersAdd"
                    ' />. Setting ButtonCode changes both this tag and the single entry in Names.
                    Return "<GEN:IMAGEBUTTON Name=""" + _buttonCode + """ />"
                End Get
            End Property

            Friend ReadOnly Property TableName() As String _
            Implements IDragNDropObject.TableName
                Get
                    Return _tableName
                End Get
            End Property

            Friend Property TableCode() As String
                Get
                    Return _tableCode
                End Get
                Set(ByVal Value As String)
                    _tableCode = Value
                End Set
            End Property


        End Class
#End Region

    End Class
End Namespace
