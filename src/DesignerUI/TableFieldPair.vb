' Pairs a table name with a field name. The constructor passes both names through the properties,
' which store them in their Friend backing fields.
Namespace DesignerUI

	Friend Class TableFieldPair
		Friend TableNameValue As String
		Friend FieldNameValue As String

		''' <summary>
		''' Neither name is checked, so Nothing or empty strings are stored as given.
		''' </summary>
		Friend Sub New(ByVal tName As String, ByVal fName As String)
			MyBase.New()
			Me.TableName = tName
			Me.FieldName = fName
		End Sub

        Friend Property TableName() As String
            Get
                Return Me.TableNameValue
            End Get
            Set(ByVal Value As String)
                Me.TableNameValue = Value
            End Set
        End Property

        Friend Property FieldName() As String
            Get
                Return Me.FieldNameValue
            End Get
            Set(ByVal Value As String)
                Me.FieldNameValue = Value
            End Set
        End Property
    End Class

End Namespace
