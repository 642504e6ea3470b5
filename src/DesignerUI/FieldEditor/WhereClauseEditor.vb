' Shows one WHERE clause of a query as readable text and lets the user edit or delete it. The
' constructor keeps the designer, options, table definition and query, then builds the display
' text from the clause's dictionary and appends AND when more clauses follow. Deleting and
' accepted edits both work on the stored clause index and end by calling the designer's
' RefreshAll.
Option Explicit On 

Imports GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes


Namespace DesignerUI.FieldEditor
Partial Friend Class WhereClauseEditor

    Friend Query As QueryDefinition
    Friend Designer As QueryDesignerControl
    Friend Fields As GalvaVik.Designer.DesignerOptions
    Friend Values As GalvaVik.Designer.Schema.TableDefinition2

    ''' <summary>
    ''' Display text for the label, including any trailing " AND".
    ''' </summary>
    Friend PendingText As String
    ''' <summary>
    ''' Position of this clause in the query. Fetching, removing and editing the clause all use it.
    ''' </summary>
    Friend ClauseIndex As Integer
    ''' <summary>
    ''' Tags matched against the clause's "Operand.Type" entry to choose how the right-hand operand
    ''' is written.
    ''' </summary>
    Friend Const FieldReferenceType As String = "FieldReference"
    Friend Const ConstantType As String = "Constant"
    Friend Const QueryStringType As String = "QueryString"
    Friend Const BuiltInFunctionType As String = "BuiltInFunction"
    Friend Const CustomFunctionType As String = "CustomFunction"
    Friend Const CurrentRowType As String = "CurrentRow"

    Private Function GenerateWhereClauseText(ByVal whereClause As System.Collections.DictionaryEntry) As String
        Dim clauseText As String
        ' Field must be a non-empty string, or the Substring calls throw. For example,
        ' "[Orders].[Id]" loses its outer brackets, and "].[" becomes ".", giving "Orders.Id".
        clauseText = CType(CType(whereClause.Value, IDictionary).Item("Field"), String).Replace(" .", ".")
        If clauseText.Substring(clauseText.Length - 1, 1) = "]" Then
            clauseText = clauseText.Substring(0, clauseText.Length - 1)
        End If
        If clauseText.Substring(0, 1) = "[" Then
            clauseText = clauseText.Substring(1)
        End If
        clauseText = clauseText.Replace("].[", ".")
        clauseText = clauseText + " "
        clauseText = clauseText + CType(whereClause.Value, IDictionary).Item("Operator").ToString() + " "

        ' These two operators take no operand, so the text ends after the operator and its
        ' trailing space.
        If CType(whereClause.Value, IDictionary).Item("Operator").ToString() = "IS NULL" Or CType(whereClause.Value, IDictionary).Item("Operator").ToString() = "IS NOT NULL" Then
            Return clauseText
        End If

        Dim op2Type As String
        op2Type = CType(whereClause.Value, IDictionary).Item("Operand.Type").ToString()
        ' Field references drop all brackets. Constants are quoted, so 5 becomes '5'. QueryString
        ' operands are wrapped, so id becomes QueryString("id"). Functions are written as they
        ' are. Any other type writes the literal CurrentRow.
        If op2Type = FieldReferenceType Then
            clauseText += CType(whereClause.Value, IDictionary).Item("Operand.Value").ToString().Replace("[", "").Replace("]", "").Replace(" .", ".")
        ElseIf op2Type = ConstantType Then
            clauseText = clauseText + "'" + CType(whereClause.Value, IDictionary).Item("Operand.Value").ToString() + "'"
        ElseIf op2Type = QueryStringType Then
            clauseText += "QueryString(""" + CType(whereClause.Value, IDictionary).Item("Operand.Value").ToString() + """)"
        ElseIf op2Type = BuiltInFunctionType OrElse op2Type = CustomFunctionType Then
            clauseText += CType(whereClause.Value, IDictionary).Item("Operand.Value").ToString()
        Else
            clauseText += CurrentRowType
        End If

        Return clauseText
    End Function

    Private Sub ChangeCursor()
        Me.Cursor = Cursors.WaitCursor
    End Sub 'SetMouseToWaitCursor

    Private Sub RestoreCursor()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteButtonControl.Click
        Dim result As DialogResult
        result = MessageBox.Show("Delete this where clause?", "Delete Where Clause", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
        If result = DialogResult.OK Then
            ' Runs only when the user confirms with OK.
            Query.RemoveWhereClause(ClauseIndex)
            Designer.RefreshAll()

        End If
    End Sub

    Private Sub lblWhereClauseText_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles WhereClauseTextLabel.DoubleClick
        ' Double-clicking the text acts like the Edit button.
        btnEdit_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' One row of the query designer's WHERE list: the text of the query's clause at clauseIndex,
    ''' followed by AND unless it is the last clause.
    ''' </summary>
    Friend Sub New(ByVal designerControl As QueryDesignerControl, ByVal tableInfo As Global.GalvaVik.Designer.DesignerOptions, _
                   ByVal definition As Global.GalvaVik.Designer.Schema.TableDefinition2, ByVal queryDefinition As QueryDefinition, _
                   ByVal lastClause As Boolean, ByVal clauseIndex As Integer)
        Me.New()
        Me.Designer = designerControl
        Me.Fields = tableInfo
        Me.Values = definition
        Me.Query = queryDefinition
        Me.ClauseIndex = clauseIndex
        ' Only the entry's Value is read. Its key is unused by GenerateWhereClauseText.
        Me.PendingText = GenerateWhereClauseText(New DictionaryEntry(clauseIndex, queryDefinition.GetWhereClause(clauseIndex)))
        If Not lastClause Then
            Me.PendingText = Me.PendingText & " AND"
        End If
        Me.WhereClauseTextLabel.Text = Me.PendingText
    End Sub

    ''' <summary>Edits the clause in the where clause dialog; an accepted edit redraws the designer's clauses.</summary>
    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditButtonControl.Click
        ' The wait cursor covers only the dialog's construction. The Finally block restores the
        ' cursor even if the constructor throws.
        ChangeCursor()
        Dim dialog As GalvaVik.DesignerUI.Dialogs.QueryWhereClauseEditor
        Try
            dialog = New GalvaVik.DesignerUI.Dialogs.QueryWhereClauseEditor(Query, Fields, Values, Fields.ComponentName, Values.Name, _
                GalvaVik.DesignerUI.Dialogs.QueryWhereClauseEditor.EditMode, ClauseIndex, "Edit WHERE Clause")
        Finally
            RestoreCursor()
        End Try
        ' The designer refreshes only if the dialog returns OK and its own queryExchangeDialogIsOk
        ' flag is set.
        If dialog.ShowDialog(Me) = DialogResult.OK AndAlso dialog.queryExchangeDialogIsOk Then
            Designer.RefreshAll()
        End If
    End Sub

End Class
End Namespace
