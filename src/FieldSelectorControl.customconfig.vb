Partial Class FieldSelectorControl

    Friend NeedToAddQueryFlag As Boolean
    Friend IsChainWired As Boolean

    ''' <summary>
    ''' Whether the caller adds a query on the table chosen here (the custom config step's
    ''' designer sets it); the control keeps it for the caller.
    ''' </summary>
    Friend Property NeedToAddQuery() As Boolean
        Get
            Return NeedToAddQueryFlag
        End Get
        Set(ByVal value As Boolean)
            NeedToAddQueryFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the server list from the application's connections and links the lists: a server
    ''' fills the databases, a database its tables, and a table the field list.
    ''' </summary>
    Friend Sub StartPopulatingDBTblFldGrp()
        If Not IsChainWired Then
            AddHandler DatabaseGroupTableField.cmbServers.SelectedIndexChanged, AddressOf OnServerChanged
            AddHandler DatabaseGroupTableField.cmbDatabase.SelectedIndexChanged, AddressOf OnDatabaseChanged
            AddHandler DatabaseGroupTableField.cmbTable.SelectedIndexChanged, AddressOf OnTableChanged
            IsChainWired = True
        End If
        DatabaseGroupTableField.InitializeServerList(False)
    End Sub

    ''' <summary>
    ''' Selects the field of the given text, or the placeholder (index 0) when the list has no
    ''' such field.
    ''' </summary>
    Friend Sub SelectField(ByVal fieldText As String)
        Dim index As Integer = FieldSelectorComboBoxField.FindStringExact(fieldText)
        If index < 0 AndAlso FieldSelectorComboBoxField.Items.Count > 0 Then index = 0
        FieldSelectorComboBoxField.SelectedIndex = index
    End Sub

    Private Sub OnServerChanged(ByVal sender As Object, ByVal e As EventArgs)
        DatabaseGroupTableField.OnCmbServer_SelectedIndexChanged()
    End Sub

    Private Sub OnDatabaseChanged(ByVal sender As Object, ByVal e As EventArgs)
        DatabaseGroupTableField.On_CmbDatabase_SelectedIndexChanged(True)
    End Sub

    ''' <summary>The field list gets the placeholder and the columns of the table chosen.</summary>
    Private Sub OnTableChanged(ByVal sender As Object, ByVal e As EventArgs)
        FieldSelectorComboBoxField.Items.Clear()
        FieldSelectorComboBoxField.Items.Add(New RichListItem(NoFieldSelectedText, NoFieldSelectedText, Nothing))
        If DatabaseGroupTableField.OnCmbTable_SelectedIndexChanged(False) Then
            For Each field As String In DatabaseGroupTableField.Fields
                FieldSelectorComboBoxField.Items.Add(New RichListItem(field, field, Nothing))
            Next
        End If
        FieldSelectorComboBoxField.SelectedIndex = 0
    End Sub

End Class
