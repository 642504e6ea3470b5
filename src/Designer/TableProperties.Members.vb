Option Strict On
Option Explicit On

Namespace Designer

Partial Friend Class TablePropertiesList

    ''' <summary>
    ''' The table definition the list was built for.
    ''' </summary>
    Friend Property TableDef() As GalvaVik.Designer.Schema.TableDefinition2
        Get
            Return _TableDef
        End Get
        Set(ByVal Value As GalvaVik.Designer.Schema.TableDefinition2)
            _TableDef = Value
        End Set
    End Property

    ''' <summary>
    ''' The text the table is shown and matched by in the page wizard: its name.
    ''' </summary>
    Friend ReadOnly Property TableDescription() As String
        Get
            Return _TableName
        End Get
    End Property

End Class
End Namespace
