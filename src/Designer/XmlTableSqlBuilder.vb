' Wraps a TableDefinition2, set by the constructor and read through CurrentDefinition, and answers
' ICodeFragmentBuilder requests. The cursor declaration is a fixed Oracle REF CURSOR type named
' OUTPUTCURSOR.
Imports System.Text
Imports BaseClasses.Data
Namespace Designer
Namespace CodeGenerator
Partial Friend Class XmlTableSqlBuilder
    Implements ICodeFragmentBuilder

    Friend Definition As Schema.TableDefinition2

    Friend Sub New(ByRef xmlDef As Schema.TableDefinition2)
        Definition = xmlDef
    End Sub

    Friend ReadOnly Property CurrentDefinition() As Schema.TableDefinition2
        Get
            Return Definition
        End Get
    End Property

    Friend Function GetProcedureScript(ByVal procName As String) As String Implements ICodeFragmentBuilder.GetProcedureScript
        Return Nothing

    End Function

    Friend Function GetCursorDeclaration() As String Implements ICodeFragmentBuilder.GetCursorDeclaration
        Dim arrayString As StringBuilder = New StringBuilder
        arrayString.Append("TYPE OUTPUTCURSOR IS REF CURSOR;")
        Return arrayString.ToString
    End Function

    Friend Function BuildName() As String Implements ICodeFragmentBuilder.BuildName
        Return Nothing

    End Function

    ''' <summary>
    ''' Builds "prefix name suffix", adds " OUT" for output parameters, then a space and the type. A
    ''' Nothing name gives "". With an empty prefix the name is encoded as an Oracle identifier;
    ''' otherwise spaces become underscores. Example: ("p_", "Order Date", "", "DATE", True) gives
    ''' "p_Order_Date OUT DATE".
    ''' </summary>
    Private Function AppendParameterName(ByVal prefix As String, ByVal name As String, ByVal suffix As String, ByVal type As String, ByVal isOutputParameter As Boolean) As String
        Dim param As String = ""
        If Not IsNothing(name) Then
            If prefix = "" Then
                name = BaseClasses.Data.SqlProvider.RDbAdapterUtils.EncodeIdentifier(name, _
                      BaseClasses.Data.SqlProvider.AdapterMetaData.SQLAdapterType.Oracle)
            Else
                'Hardcoded parameter name
                name = name.Replace(" ", "_")
            End If
            param = prefix & name & suffix

            If isOutputParameter Then
                param = param & " OUT"
            End If
            param = param & " " & type
        End If
        Return param
    End Function

End Class
End Namespace
End Namespace
