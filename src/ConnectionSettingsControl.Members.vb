Partial Friend Class ConnectionSettingsControl

    Private _addServerDialog As GalvaVik.DesignerUI.DatabaseServerDialog
    Private _isSelectedTableLinked As Boolean

    ''' <summary>
    ''' The dialog used to add a database server to the server list.
    ''' </summary>
    Friend Property AddSvrDlg() As GalvaVik.DesignerUI.DatabaseServerDialog
        Get
            Return _addServerDialog
        End Get
        Set(ByVal Value As GalvaVik.DesignerUI.DatabaseServerDialog)
            _addServerDialog = Value
        End Set
    End Property

    ''' <summary>
    ''' Whether the selected table is already linked into the application's schema, as found by
    ''' the last UpdateIsTableLinkedFlag.
    ''' </summary>
    Friend ReadOnly Property IsSelectedTableLinked() As Boolean
        Get
            Return _isSelectedTableLinked
        End Get
    End Property

    Friend Sub UpdateIsTableLinkedFlag()
        Dim server As String = SelectedText(cmbServers)
        Dim database As String = SelectedText(cmbDatabase)
        Dim table As String = SelectedText(cmbTable)
        _isSelectedTableLinked = (table <> "") AndAlso _
            GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(server, database, table) IsNot Nothing
    End Sub

    ''' <summary>
    ''' Selects the item of that text (case ignored) and returns its index, -1 when there is none.
    ''' populating marks the control as populating while the selection changes.
    ''' </summary>
    Friend Function SelectServer(ByVal serverName As String, ByVal populating As Boolean) As Integer
        Return SelectItem(cmbServers, serverName, populating)
    End Function

    Friend Function SelectDatabase(ByVal databaseName As String, ByVal populating As Boolean) As Integer
        Return SelectItem(cmbDatabase, databaseName, populating)
    End Function

    Friend Function SelectTable(ByVal tableName As String, ByVal populating As Boolean) As Integer
        Dim index As Integer = SelectItem(cmbTable, tableName, populating)
        UpdateIsTableLinkedFlag()
        Return index
    End Function

    Private Function SelectItem(ByVal box As ComboBox, ByVal text As String, ByVal populating As Boolean) As Integer
        Dim index As Integer = -1
        If text IsNot Nothing Then index = box.FindStringExact(text)
        Dim wasPopulating As Boolean = IsPopulating
        IsPopulating = populating
        Try
            box.SelectedIndex = index
        Finally
            IsPopulating = wasPopulating
        End Try
        Return index
    End Function

    Private Shared Function SelectedText(ByVal box As ComboBox) As String
        If box.SelectedItem Is Nothing Then Return ""
        Return box.GetItemText(box.SelectedItem)
    End Function

End Class
