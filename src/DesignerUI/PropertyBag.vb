Namespace DesignerUI

    ''' <summary>
    ''' Display settings shared by the designer's property pages.
    ''' </summary>
    Friend NotInheritable Class PropertyBag

        Private Shared _displayBoldForNonDefaultValue As Boolean

        ''' <summary>Whether values that differ from their defaults are shown in bold.</summary>
        Friend Shared Property DisplayBoldForNonDefaultValue() As Boolean
            Get
                Return _displayBoldForNonDefaultValue
            End Get
            Set(ByVal value As Boolean)
                _displayBoldForNonDefaultValue = value
            End Set
        End Property

    End Class

End Namespace
