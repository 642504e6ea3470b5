Namespace Designer

    ' Waits for TablePropertiesList (src/Designer/TableProperties.vb, itself waiting for
    ' ForeignKeyInfo and Schema.ApplicationDataCache): move into src/Designer/PredefinedPages/ then.
    Partial Public Class PanelProperties

        Private _TablePropsList As TablePropertiesList

        ''' <summary>The fields of the table the panel shows, and the pages its buttons lead to.</summary>
        Friend Property TablePropsList() As TablePropertiesList
            Get
                Return _TablePropsList
            End Get
            Set(ByVal Value As TablePropertiesList)
                _TablePropsList = Value
            End Set
        End Property

    End Class

End Namespace
