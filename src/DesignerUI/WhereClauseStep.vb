' Converts a query definition's stored where clauses and table aliases into lists of typed
' objects, and translates operator names between the stored SQL-style text and a short form.
' ReadWhereClauses reads each clause's field table and passes its operator through ReadSecondPart.
' ReadSecondPartSwapped maps the short form back. The Bulb property reads and writes the step's
' description label.
Namespace DesignerUI
    Partial Friend Class WhereClauseStep

        Friend Sub New()
            MyBase.New()
            InitializeComponent()
        End Sub

        Friend Property Bulb() As String
            Get
                Return (Me.lblStepDescription.Text)
            End Get
            Set(ByVal Value As String)
                Me.lblStepDescription.Text = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns an empty list when qDef, its whereClauses or their count is empty; otherwise one
        ''' WhereClauseType per entry, in index order.
        ''' </summary>
        Friend Shared Function ReadWhereClauses(ByVal qDef As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition) As System.Collections.ArrayList
            Dim returnList As System.Collections.ArrayList = New System.Collections.ArrayList()

            Dim count As Integer

            If Not qDef Is Nothing Then
                If Not qDef.whereClauses Is Nothing Then
                    If qDef.whereClauses.Count <> 0 Then

                        Dim whereClauseList As System.Collections.Hashtable
                        For count = 0 To qDef.whereClauses.Count - 1
                            Dim whereClauseType As GalvaVik.Designer.WhereClauseType = New GalvaVik.Designer.WhereClauseType

                            ' Each entry is a Hashtable keyed by the names "Field",
                            ' "Operand.Type", "Operand.Value", "Operator", "Position" and
                            ' "TableAlias".
                            whereClauseList = qDef.whereClauses.GetByIndex(count)
                            'Deal with the operators the xml way
                            whereClauseType.Field = DirectCast(whereClauseList.Item("Field"), String)
                            ' An operand is built only when both its type and value are present;
                            ' otherwise Operand stays unset.
                            If Not (whereClauseList.Item("Operand.Type") Is Nothing) _
                            AndAlso Not whereClauseList.Item("Operand.Value") Is Nothing Then
                                whereClauseType.Operand = New GalvaVik.Designer.OperandType
                                whereClauseType.Operand.Type = DirectCast(whereClauseList.Item("Operand.Type"), String)
                                whereClauseType.Operand.Value = DirectCast(whereClauseList.Item("Operand.Value"), String)
                            End If
                            ' An operator outside the fourteen known names, or a missing one,
                            ' makes ReadSecondPart throw ArgumentException, which stops the whole
                            ' read.
                            whereClauseType.Operator = ReadSecondPart(DirectCast(whereClauseList.Item("Operator"), String))
                            Dim pos As Integer = 0
                            ' Position may be stored as text or as a boxed Integer: "7" is parsed
                            ' to 7, a boxed 7 is unboxed; non-numeric text makes Integer.Parse
                            ' throw FormatException.
                            Dim posString As String = TryCast(whereClauseList.Item("Position"), String)
                            If (posString Is Nothing) Then
                                pos = DirectCast(whereClauseList.Item("Position"), Integer)
                            Else
                                pos = Integer.Parse(posString)
                            End If
                            whereClauseType.Position = pos
                            whereClauseType.TableAlias = DirectCast(whereClauseList.Item("TableAlias"), String)
                            returnList.Add(whereClauseType)
                        Next
                    End If
                End If
            End If
            Return returnList
        End Function

        Friend Shared Function ReadTableAliases(ByVal qDef As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition) As System.Collections.ArrayList
            Dim returnList As System.Collections.ArrayList = New System.Collections.ArrayList()
            Dim count As Integer

            If Not qDef.tableAliases Is Nothing Then
                If qDef.tableAliases.Count <> 0 Then

                    Dim tableAlias As GalvaVik.Designer.AliasType
                    ' Each key becomes AliasName and its value TableName, read by index so the
                    ' list follows the collection's own order.
                    For count = 0 To qDef.tableAliases.Count - 1
                        tableAlias = New GalvaVik.Designer.AliasType
                        tableAlias.AliasName = DirectCast(qDef.tableAliases.GetKey(count), String)
                        tableAlias.TableName = DirectCast(qDef.tableAliases.GetByIndex(count), String)
                        returnList.Add(tableAlias)
                    Next
                End If
            End If
            Return returnList
        End Function

        ''' <summary>
        ''' Maps the stored SQL-style operator to its short form; the six comparison symbols pass
        ''' through unchanged, e.g. "LIKE START_WITH" gives "startsWith" and "IS NOT NULL" gives
        ''' "!null".
        ''' </summary>
        Friend Shared Function ReadSecondPart(ByVal oper As String) As String
            Dim oper_Renamed As String = oper
            ' Matching is exact and case-sensitive, so "is null" or "Contains" fall to the
            ' exception.
            Select Case oper_Renamed

                Case "="
                    Return oper
                Case "<"
                    Return oper
                Case "<="
                    Return oper
                Case ">"
                    Return oper
                Case "!="
                    Return oper
                Case ">="
                    Return oper
                Case "IS NULL"
                    Return "null"
                Case "IS NOT NULL"
                    Return "!null"
                Case "contains"
                    Return "contains"
                Case "does not contain"
                    Return "!contains"
                Case "LIKE START_WITH"
                    Return "startsWith"
                Case "LIKE END_WITH"
                    Return "endsWith"
                Case "LIKE"
                    Return "like"
                Case "NOT LIKE"
                    Return "!like"
                Case Else
                    Throw New System.ArgumentException("Operator " & oper & " is not yet supported in ConvertToXmlOperatorType")
            End Select

        End Function

        ''' <summary>
        ''' Inverse of ReadSecondPart over the same fourteen operators: for any name ReadSecondPart
        ''' accepts, passing its result here gives the original name back, e.g. "!contains" gives
        ''' "does not contain".
        ''' </summary>
        Friend Shared Function ReadSecondPartSwapped(ByVal oper As String) As String
            Dim oper_Renamed As String = oper
            Select Case oper_Renamed
                Case "<"
                    Return "<"
                Case "<="
                    Return "<="
                Case "="
                    Return "="
                Case ">"
                    Return ">"
                Case "!="
                    Return "!="
                Case ">="
                    Return ">="
                Case "null"
                    Return "IS NULL"
                Case "!null"
                    Return "IS NOT NULL"
                Case "contains"
                    Return "contains"
                Case "!contains"
                    Return "does not contain"
                Case "startsWith"
                    Return "LIKE START_WITH"
                Case "endsWith"
                    Return "LIKE END_WITH"
                Case "like"
                    Return "LIKE"
                Case "!like"
                    Return "NOT LIKE"
                ' Any other text, including stored SQL-style names such as "IS NULL" or "LIKE",
                ' throws ArgumentException.
                Case Else
                    Throw New System.ArgumentException("Operator " & oper.ToString() & " is not yet supported in ConvertFromXmlOperatorType")
            End Select
        End Function

    End Class

End Namespace
