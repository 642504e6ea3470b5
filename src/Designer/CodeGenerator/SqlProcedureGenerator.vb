' Builds pieces of Transact-SQL used in stored procedure scripts for one table definition. The
' constructor stores the definition and decides once whether SQL Server 2000 style code is wanted,
' from the table's configured connection and an optional application setting. The builder methods
' read no shared state apart from that definition. BuildDropProcedureScript returns text that
' removes an existing procedure, and BuildParameterDeclaration maps a column's data type to a
' parameter declaration line.
Namespace Designer.CodeGenerator

#Region "Summary"

' The code here helps build Transact-SQL code to create stored procedures for
' doing CRUD operations on a Transact-SQL server table.

#End Region

#Region "SqlProcedureGenerator"

    Friend Class SqlProcedureGenerator
        Implements ICodeFragmentBuilder

        ''' <summary>
        ''' Table definition supplied to the constructor; Definition returns this same field.
        ''' </summary>
        Friend DefinitionSource As GalvaVik.Designer.Schema.TableDefinition2
        ''' <summary>
        ''' Starts as True and stays True when no connection is found for the table name, so the
        ''' setting below is only consulted when a connection exists.
        ''' </summary>
        Friend IsSql2000Compatible As Boolean = True

#Region "Constructors"

        ''' <summary>
        ''' Looks up the connection registered under the table definition's Name; with a connection,
        ''' compatibility first follows whether it is a SQL Server database and can then be forced
        ''' by the option value.
        ''' </summary>
        Friend Sub New(ByRef xmlDef As GalvaVik.Designer.Schema.TableDefinition2)
            MyBase.New()
            DefinitionSource = xmlDef

            Dim connectionManager As New DatabaseConnectionManager()
            Dim connInfo As BaseClasses.Configuration.DatabaseConnection = Nothing
            If Not IsNothing(connectionManager) Then
                connInfo = connectionManager.GetConnection(DefinitionSource.Name)
            End If
            If (Not IsNothing(connInfo)) Then
                IsSql2000Compatible = SchemaLookup.IsSqlServerDatabase(connInfo)

                ' Allow overriding the compatibility using the SQLServerSPCompatibility option
                Dim sqlServerVersionString As Object = AppInfoSettings.Current.GetOptionValue("SQLServerSPCompatibility", Nothing)
                ' Val reads the leading number of the option text, so "7" or "7.0" give 7 and
                ' "2000" gives 2000; any other value, such as "2005" or non-numeric text (which
                ' Val turns into 0), leaves the detected result unchanged.
                If Not IsNothing(sqlServerVersionString) AndAlso CStr(sqlServerVersionString) <> "" Then
                    Dim sqlServerVersionNumber As Double = Val(sqlServerVersionString)

                    ' Use the stored procedures for SQL Server 7.0
                    If sqlServerVersionNumber = 7 Then
                        IsSql2000Compatible = False

                        ' Use the stored procedures for SQL Server 2000
                    ElseIf sqlServerVersionNumber = 2000 Then
                        IsSql2000Compatible = True
                    End If
                End If
            End If
        End Sub

        Friend ReadOnly Property Definition() As GalvaVik.Designer.Schema.TableDefinition2
            Get
                Return DefinitionSource
            End Get
        End Property

#End Region

#Region "Functions for use in classes derived from this one"

        ' This is a helper function used to build Transact-SQL code that
        ' drops any existing stored procedure with the specified name.
        Friend Function BuildDropProcedureScript(ByVal procName As String) As String
            ' The check selects rows in sysobjects whose id matches the name and whose sysstat low
            ' four bits equal 4, so only such an object is dropped; the trailing space lets
            ' callers append more script directly.
            Return "if exists (select * from sysobjects where id = object_id(N'" & _
                    procName & "') and sysstat & 0xf = 4) " & _
                    "drop procedure " & procName & " "
        End Function

        ''' <summary>
        ''' Explicit interface member that only forwards to the Friend method, so both routes give
        ''' identical text.
        ''' </summary>
        Private Function ICodeFragmentBuilder_BuildDropProcedureScript(ByVal procName As String) As String Implements ICodeFragmentBuilder.BuildDropProcedureScript
            Return Me.BuildDropProcedureScript(procName)
        End Function

        ''' <summary>
        ''' Returns Nothing rather than an empty string, so callers must test for Nothing.
        ''' </summary>
        Friend Function BuildEmptyScript() As String
            Return Nothing
        End Function

        Private Function ICodeFragmentBuilder_BuildEmptyScript() As String Implements ICodeFragmentBuilder.BuildEmptyScript
            Return Me.BuildEmptyScript()
        End Function

        Private Function BuildParameterDeclaration(ByVal colName As String, ByVal safeColName As String, ByVal dataTypeName As String, ByVal lenData As String) As String
            Dim code As String = ""
            Dim parm As String = ""
            Dim varType As String = ""

            ' parm is a copy of dataTypeName
            parm = dataTypeName

            ' varType is an upcase copy of parm
            varType = parm.ToUpper(System.Globalization.CultureInfo.InvariantCulture)

            ' A Nothing safeColName skips every branch and the result is an empty string.
            If Not IsNothing(safeColName) Then
                If (colName = "") Then
                    safeColName = "[" & safeColName & "]"
                Else
                    safeColName = safeColName.Replace(" ", "_")
                End If

                ' Length-bearing types copy lenData with dots turned into commas, e.g. DECIMAL
                ' with "18.2" gives "decimal(18,2)"; an empty lenData writes the bare type.
                If varType.Equals("VARCHAR") Or varType.Equals("NVARCHAR") Or varType.Equals("CHAR") Or varType.Equals("NCHAR") Or varType.Equals("DECIMAL") Or varType.Equals("NUMERIC") Or varType.Equals("VARBINARY") Then
                    If lenData.Length > 0 Then
                        code = code & TextUtils.IndentWithNewLines(1, colName & safeColName & " " & parm & "(" & lenData.Replace(".", ",") & ")", 0)
                    Else
                        code = code & TextUtils.IndentWithNewLines(1, colName & safeColName & " " & parm, 0)
                    End If
                ElseIf varType.Equals("HIERARCHYID") Then
                    If lenData.Length > 0 Then
                        code = code & TextUtils.IndentWithNewLines(1, colName & safeColName & " varchar(" & lenData.Replace(".", ",") & ")", 0)
                    Else
                        code = code & TextUtils.IndentWithNewLines(1, colName & safeColName & " varchar", 0)
                    End If
                ElseIf varType.Equals("GEOGRAPHY") Or varType.Equals("GEOMETRY") Then
                    code = code & TextUtils.IndentWithNewLines(1, colName & safeColName & " nvarchar(max)", 0)
                ElseIf varType.Equals("XML") Then
                    code = code & TextUtils.IndentWithNewLines(1, colName & safeColName & " ntext", 0)
                Else
                    code = code & TextUtils.IndentWithNewLines(1, colName & safeColName & " " & parm, 0)
                End If

            End If

            Return code
        End Function

        ''' <summary>
        ''' Only the exact lower-case text "variant" is mapped; any other spelling, such as
        ''' "Variant", is returned unchanged.
        ''' </summary>
        Private Function ConvertVariantType(ByVal typeName As String) As String
            ' Convert variant types to sql_variant type
            If typeName = "variant" Then
                Return "sql_variant"
            End If

            Return typeName
        End Function

#End Region

    End Class

#End Region

End Namespace
