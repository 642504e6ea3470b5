Namespace DesignerUI

	''' <summary>
	''' Pairs a key with a string value and an enabled flag. Each property reads and writes its
	''' Friend field directly, so setting the field or the property has the same effect.
	''' </summary>
	Friend Class KeyValueFlag
		Friend KeyValue As String
		Friend DataValue As String
		''' <summary>
		''' False until IsEnabled is set, so a new instance starts disabled.
		''' </summary>
		Friend IsEnabledValue As Boolean

        ''' <summary>
        ''' Stores the key exactly as given, with no check for Nothing or duplicates.
        ''' </summary>
        Friend Property Key() As String
            Get
                Return Me.KeyValue
            End Get
            Set(ByVal Value As String)
                Me.KeyValue = Value
            End Set
        End Property

        ''' <summary>
        ''' Passes the value through to DataValue unchanged.
        ''' </summary>
        Friend Property Value() As String
            Get
                Return Me.DataValue
            End Get
            Set(ByVal newValue As String)
                Me.DataValue = newValue
            End Set
        End Property

        Friend Property IsEnabled() As Boolean
			Get
				Return Me.IsEnabledValue
			End Get
			Set(ByVal Value As Boolean)
				Me.IsEnabledValue = Value
			End Set
		End Property
	End Class

End Namespace
