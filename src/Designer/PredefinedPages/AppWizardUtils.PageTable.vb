Imports GalvaVik.Designer.SchemaManagement

Namespace Designer

    Partial Friend Class AppWizardUtils

        ''' <summary>A page of the page tree: the table and the predefined page of it the node stands for.</summary>
        Friend Class PageTable

            Private ReadOnly _TableDef As XmlTableDefinition
            Private _PredefinedPage As PreDefinedPageProperties

            Friend Sub New(ByVal tableDef As XmlTableDefinition, ByVal predefinedPage As PreDefinedPageProperties)
                _TableDef = tableDef
                _PredefinedPage = predefinedPage
            End Sub

            Friend ReadOnly Property TableDef() As XmlTableDefinition
                Get
                    Return _TableDef
                End Get
            End Property

            Friend Property PredefinedPage() As PreDefinedPageProperties
                Get
                    Return _PredefinedPage
                End Get
                Set(ByVal Value As PreDefinedPageProperties)
                    _PredefinedPage = Value
                End Set
            End Property

        End Class

        ''' <summary>
        ''' The connection and table names of a key made by JoinConnectionTable: "Shop.Orders" gives
        ''' {"Shop", "Orders"}; a key without a dot gives {"", key}.
        ''' </summary>
        Friend Shared Function SplitConnectionTable(ByVal key As String) As String()
            Dim dot As Integer = key.IndexOf("."c)
            If dot < 0 Then Return New String() {"", key}
            Return New String() {key.Substring(0, dot), key.Substring(dot + 1)}
        End Function

    End Class

End Namespace
