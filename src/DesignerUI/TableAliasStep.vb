' Lets the user view, add and remove table aliases of the panel wizard's current query in the
' selection control's tree. InitializeStep rebuilds the tree from the query's alias map and keeps
' its Tables and Aliases nodes in fields. The add and delete handlers check a selected node's
' parent against those fields. Those handlers change the alias map and the tree together, and a
' table added in the selection control rebuilds the tree.
Namespace DesignerUI
Partial Friend Class TableAliasStep

    Friend IsModified As Boolean

    Friend IsLoaded As Boolean
    Friend IsAliasSelected As Boolean
    Friend IsDirty As Boolean

    Friend TablesNode As System.Windows.Forms.TreeNode

    Friend AliasesNode As System.Windows.Forms.TreeNode
    Friend QueryNode As System.Windows.Forms.TreeNode
    Friend Sub New()

        MyBase.New()
        ' InitializeStep below sets IsLoaded to True once the tree is built; IsModified and
        ' IsDirty change only in the event handlers.
        IsDirty = False
        IsAliasSelected = False
        IsLoaded = False
        IsModified = False


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        InitializeStep()

        AddHandler EnableStep.CheckedChanged, AddressOf EnableStep_CheckedChanged
        AddHandler btnDeleteAlias.Click, AddressOf btnDeleteAlias_Click
        AddHandler btnNewAlias.Click, AddressOf btnNewAlias_Click
        AddHandler DatabaseTableSelection1.TableAdded, AddressOf DatabaseTableSelection1_ActionPerformed

    End Sub

    Overloads Friend Property Bulb() As String
        Get
            Return (Me.lblStepDescription.Text)
        End Get
        Set(ByVal Value As String)
            Me.lblStepDescription.Text = Value
        End Set
    End Property

    Friend Function GetColumnMappings() As GalvaVik.Designer.ColumnInfo()
        Return GetColumnMappings(True)
    End Function

    ''' <summary>
    ''' Compares action types by their string form and returns True at the first match; an empty
    ''' list gives False.
    ''' </summary>
    Private Function findButtonInArray(ByVal btnArr As System.Collections.ArrayList, ByVal btnCtrlMember As GalvaVik.Designer.ButtonControl) As Boolean
        For Each btnCtrl As GalvaVik.Designer.ButtonControl In btnArr
            If btnCtrl.ButtonActionType.ToString.Equals(btnCtrlMember.ButtonActionType.ToString) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function findSimilarButton(ByVal btnArr As System.Collections.ArrayList, ByVal btnCtrlMember As GalvaVik.Designer.ButtonControl) As Boolean
        For Each btnCtrl As GalvaVik.Designer.ButtonControl In btnArr
        Next
        Return False
    End Function

    ''' <summary>
    ''' True when the description and alias differ after both pass through InvariantLCase, e.g.
    ''' Description "Name" and Alias "NAME" give False.
    ''' </summary>
    Private Function isAliasDifferent(ByVal column As GalvaVik.Designer.ColumnInfo) As Boolean
        If BaseClasses.Utils.StringUtils.InvariantLCase(column.Description) = BaseClasses.Utils.StringUtils.InvariantLCase(column.Alias) Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Shows the query of the panel wizard in the selected tables tree: the query's node holds a
    ''' "Tables" node (each table of the query) and an "Aliases" node (each alias that is not the
    ''' table's own name, shown as "alias (table)", the alias in its Tag).
    ''' </summary>
    Private Sub InitializeStep()
        Dim tree As TreeView = DatabaseTableSelection1.SelectedTablesTree
        ' BeginUpdate and EndUpdate bracket the rebuild so the tree redraws once, not on each
        ' added node.
        tree.BeginUpdate()
        ' Clearing first lets this run again on each table change without leaving older nodes
        ' behind.
        tree.Nodes.Clear()
        Dim query As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition = CurrentQuery()
        Dim queryName As String = ""
        If PanelWizardDialog.Instance IsNot Nothing Then
            queryName = PanelWizardDialog.Instance.TableName
        End If
        ' The three node fields are replaced on each rebuild; the button handlers compare a node's
        ' Parent against them, so they must point at the current tree.
        QueryNode = tree.Nodes.Add(queryName)
        TablesNode = QueryNode.Nodes.Add("Tables")
        AliasesNode = QueryNode.Nodes.Add("Aliases")
        If query IsNot Nothing Then
            For Each entry As DictionaryEntry In query.GetAllTableAliases()
                Dim aliasName As String = CStr(entry.Key)
                Dim tableName As String = CStr(entry.Value)
                ' An alias equal to the wizard's table name, ignoring case, is left out of both
                ' groups.
                If String.Equals(aliasName, queryName, StringComparison.OrdinalIgnoreCase) Then
                    Continue For
                End If
                ' E.g. entry "Orders" -> "Orders" goes under Tables with Tag "Orders", while "o"
                ' -> "Orders" goes under Aliases as "o (Orders)" with Tag "o".
                If String.Equals(aliasName, tableName, StringComparison.OrdinalIgnoreCase) Then
                    TablesNode.Nodes.Add(tableName).Tag = tableName
                Else
                    AliasesNode.Nodes.Add(aliasName & " (" & tableName & ")").Tag = aliasName
                End If
            Next
        End If
        QueryNode.ExpandAll()
        tree.EndUpdate()
        EnableStepControls()
        IsLoaded = True
    End Sub

    Private Function CurrentQuery() As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition
        If PanelWizardDialog.Instance Is Nothing Then
            Return Nothing
        End If
        Return PanelWizardDialog.Instance.Query
    End Function

    Private Sub EnableStepControls()
        DatabaseTableSelection1.Enabled = EnableStep.Checked
        btnNewAlias.Enabled = EnableStep.Checked
        btnDeleteAlias.Enabled = EnableStep.Checked
    End Sub

    Private Sub EnableStep_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        EnableStepControls()
        IsModified = True
    End Sub

    ''' <summary>Asks for a new alias of the table selected under "Tables" and adds it to the query.</summary>
    Private Sub btnNewAlias_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim selected As TreeNode = DatabaseTableSelection1.SelectedTablesTree.SelectedNode
        Dim query As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition = CurrentQuery()
        ' Only a node directly under Tables passes; the root, the group nodes and alias nodes show
        ' the message and stop.
        If selected Is Nothing OrElse selected.Parent IsNot TablesNode OrElse query Is Nothing Then
            MessageBox.Show(Me, "Please select a table to add an alias for.", "Table Alias", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' The Tag set in InitializeStep holds the bare table name, not the node text.
        Dim tableName As String = CStr(selected.Tag)
        Dim info As New Dialogs.QueryAliasInfo(QueryNode.Text, tableName, query.GetAllTableAliases())
        Dim dialog As New Dialogs.TableAliasDialog(info)
        ' Cancel or a blank name leaves both the alias map and the tree untouched.
        If dialog.ShowDialog(Me) = DialogResult.OK AndAlso info.AliasName <> "" Then
            query.AddTableAlias(info.AliasName, tableName)
            ' The node uses the same text and Tag layout as InitializeStep, so the delete button
            ' can find the alias name in its Tag.
            AliasesNode.Nodes.Add(info.AliasName & " (" & tableName & ")").Tag = info.AliasName
            AliasesNode.Expand()
            IsAliasSelected = False
            IsModified = True
        End If
    End Sub

    ''' <summary>Takes the alias selected under "Aliases" out of the query.</summary>
    Private Sub btnDeleteAlias_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim selected As TreeNode = DatabaseTableSelection1.SelectedTablesTree.SelectedNode
        Dim query As GalvaVik.Designer.ComponentDefinitions.ComponentDefinitionTypes.QueryDefinition = CurrentQuery()
        ' Only a node directly under Aliases passes, so tables and group nodes cannot be deleted
        ' here.
        If selected Is Nothing OrElse selected.Parent IsNot AliasesNode OrElse query Is Nothing Then
            MessageBox.Show(Me, "Please select the alias to delete.", "Table Alias", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' The key removed is the alias name from the Tag, not the node text "alias (table)".
        query.GetAllTableAliases().Remove(CStr(selected.Tag))
        selected.Remove()
        IsAliasSelected = False
        IsModified = True
    End Sub

    ''' <summary>Tables were added to or taken from the selection: the query's tree is shown again.</summary>
    Private Sub DatabaseTableSelection1_ActionPerformed(ByVal sender As Object, ByVal e As CollectionChangeArgs)
        ' IsDirty marks the table change before the tree is rebuilt from the query.
        IsDirty = True
        InitializeStep()
    End Sub

    ''' <summary>
    ''' The panel wizard's columns; without includeAliased, only those whose description is their
    ''' alias (compared without case).
    ''' </summary>
    Friend Function GetColumnMappings(ByVal includeAliased As Boolean) As GalvaVik.Designer.ColumnInfo()
        ' Columns are gathered in order into an ArrayList and copied to a typed array, so the
        ' result is empty, not Nothing, when there is no wizard or no column list.
        Dim result As New ArrayList
        If PanelWizardDialog.Instance IsNot Nothing AndAlso PanelWizardDialog.Instance.ColumnDefinitions IsNot Nothing Then
            For Each column As GalvaVik.Designer.ColumnInfo In PanelWizardDialog.Instance.ColumnDefinitions
                If includeAliased OrElse Not isAliasDifferent(column) Then
                    result.Add(column)
                End If
            Next
        End If
        Return CType(result.ToArray(GetType(GalvaVik.Designer.ColumnInfo)), GalvaVik.Designer.ColumnInfo())
    End Function

End Class
End Namespace
