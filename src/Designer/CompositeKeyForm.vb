Option Strict Off
Imports BaseClasses.Configuration
Imports BaseClasses.Client
Imports GalvaVik.DesignerUI
Imports BaseClasses.Data
Imports GalvaVik.DesignerUtility
Imports BaseClasses.Configuration.IDatabaseEngine

Namespace Designer
    Partial Friend Class CompositeKeyForm

        Inherits System.Windows.Forms.Form
        Friend DbServersMap As Hashtable
        Friend DbConnections As BaseClasses.Configuration.DatabaseConnection()
        'Constructor for this class
        Friend Sub New(ByVal DBConns As BaseClasses.Configuration.DatabaseConnection(), ByVal dbServersMap As Hashtable)

            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            Me.DbServersMap = dbServersMap
            Me.DbConnections = DBConns
            inityabity(DBConns)

        End Sub

        'Constructor for this class
        Friend Sub New(ByRef dbconns As BaseClasses.Configuration.DatabaseConnection())

            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' This overload leaves DbConnections and DbServersMap as Nothing.
            inityabity(dbconns)

        End Sub

        ''' <summary>
        ''' Fills ComboBox with fld's items minus the one selected in fld, so a field can't be
        ''' picked twice. fld needs a selection, or RemoveAt throws. It also needs at least two
        ''' items, or setting SelectedIndex to 0 throws. E.g. three items with index 1 selected
        ''' leave items 0 and 2, with the first selected.
        ''' </summary>
        Private Sub initComboForField(ByRef ComboBox As DropDownTooltipComboBox, ByVal fld As System.Windows.Forms.ComboBox)

            ComboBox.Items.Clear()
            Dim fldItems() As Object
            fldItems = Array.CreateInstance(GetType(Object), fld.Items.Count)
            fld.Items.CopyTo(fldItems, 0)
            ComboBox.Items.AddRange(fldItems)
            ' The copy keeps fld's order, so fld's index also locates the item here.
            ComboBox.Items.RemoveAt(fld.SelectedIndex)
            CType(ComboBox, System.Windows.Forms.ComboBox).SelectedIndex = 0
            ComboBox.Enabled = True

        End Sub

        ''' <summary>
        ''' Loads the fields of the connections (and DbServersMap's tables) into the field selector;
        ''' once a first field is chosen, the further fields offer the others.
        ''' </summary>
        Private Sub inityabity(ByVal dbConnections As BaseClasses.Configuration.DatabaseConnection())
            DbftGroup.LoadConnections(dbConnections, DbServersMap)
            AddHandler DbftGroup.FieldSelectorComboBoxField.SelectedIndexChanged, AddressOf OnField1Changed
        End Sub

        ''' <summary>Set for a virtual foreign key: field 2 is then the parent table's field that field 1 refers to.</summary>
        Friend IsForeignKey As Boolean

        ''' <summary>The form asks for a virtual foreign key: a field and the parent table's field it refers to.</summary>
        Friend Sub SetForeignKeyMode()
            IsForeignKey = True
            Text = "Virtual Foreign Key"
            PromptLabel.Text = "Select the field of the child table and the field of the parent table it refers to. The key is kept in the application's definition of the child table."
            DbftGroup.FieldLabelField.Text = "&Field:"
            Field2Label.Text = "&Refers to:"
            HintLabel.Text = "The field referred to is usually the primary key (or virtual primary key) of the parent table."
            For Each row As Control In New Control() {Field3Label, CompositeKeyField3Combo, InfoTipField3, Field4Label, CompositeKeyField4Combo, InfoTipField4}
                row.Visible = False
            Next
        End Sub

        Private Sub OnField1Changed(ByVal sender As Object, ByVal e As EventArgs)
            Dim field1 As ComboBox = DbftGroup.FieldSelectorComboBoxField
            For Each box As DropDownTooltipComboBox In New DropDownTooltipComboBox() {CompositeKeyField2Combo, CompositeKeyField3Combo, CompositeKeyField4Combo}
                If field1.SelectedIndex > 0 Then
                    initComboForField(box, field1)
                Else
                    box.Items.Clear()
                    box.Enabled = False
                End If
            Next
        End Sub

        ''' <summary>OK: the key is written into the table's definition; a key that cannot be keeps the form open.</summary>
        Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
            Dim fields As New ArrayList
            For Each box As ComboBox In New ComboBox() {DbftGroup.FieldSelectorComboBoxField, CompositeKeyField2Combo, CompositeKeyField3Combo, CompositeKeyField4Combo}
                If box.Visible AndAlso box.Enabled AndAlso box.SelectedIndex > 0 Then
                    fields.Add(box.GetItemText(box.SelectedItem))
                End If
            Next
            Dim message As String = WriteKey(fields)
            If message <> "" Then
                MessageBox.Show(Me, message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End Sub

        Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
            DialogResult = System.Windows.Forms.DialogResult.Cancel
            Close()
        End Sub

        ''' <summary>
        ''' Writes the key of the chosen fields ("Table.Field") into the application's definition of
        ''' their table (read from its database when the table has none yet) and links it. The
        ''' primary key's fields get the user's key flag, the table's other fields lose it; the
        ''' foreign key joins field 1 to field 2 of its parent table. Returns "" or what is wrong.
        ''' </summary>
        Friend Function WriteKey(ByVal fields As ArrayList) As String
            If fields.Count = 0 OrElse (IsForeignKey AndAlso fields.Count < 2) Then
                If IsForeignKey Then Return "Please select the field and the field it refers to."
                Return "Please select the fields of the key."
            End If
            Dim tableName As String = CStr(fields(0)).Substring(0, CStr(fields(0)).IndexOf("."))
            Dim keyFields As New ArrayList
            For Each field As String In fields.GetRange(0, If(IsForeignKey, 1, fields.Count))
                If Not field.StartsWith(tableName & ".") Then Return "All fields of a key belong to the same table."
                keyFields.Add(field.Substring(tableName.Length + 1))
            Next
            Dim definition As SchemaManagement.XmlTableDefinition = GetDefinition(tableName)
            If definition Is Nothing Then Return "The table " & tableName & " could not be read from its database."
            If IsForeignKey Then
                Dim parentTable As String = CStr(fields(1)).Substring(0, CStr(fields(1)).IndexOf("."))
                Dim parentColumn As String = CStr(fields(1)).Substring(parentTable.Length + 1)
                Dim parent As SchemaManagement.XmlTableDefinition = GetDefinition(parentTable)
                If parent Is Nothing Then Return "The table " & parentTable & " could not be read from its database."
                definition.GetColumnByAnyName(CStr(keyFields(0))).SetForeignKey("FKVIRTUAL_" & tableName & "_" & CStr(keyFields(0)), parentTable, parent.Owner, _
                    SchemaManagement.ForeignKey.ForeignKeyType.Implicit, parentColumn, parentColumn)
            Else
                For Each column As SchemaManagement.ColumnDefinition In definition.GetColumns()
                    Dim isKey As Boolean = False
                    For Each keyField As String In keyFields
                        Dim keyColumn As SchemaManagement.ColumnDefinition = definition.GetColumnByAnyName(keyField)
                        If keyColumn IsNot Nothing AndAlso keyColumn.InternalName = column.InternalName Then isKey = True
                    Next
                    column(DefinitionDocument.DataSources.User) = isKey
                    column.PrimaryKey = isKey
                Next
            End If
            If Not ApplicationFunctions.SaveSourceXML(definition.Definition) Then Return "The definition of table " & tableName & " could not be written."
            SchemaManagement.Common.SchemaMgr.Link(ApplicationFunctions.GetTableData(tableName, False))
            MessageHub.PostMessage(MessageHub.MessageLevel.Success, Text & " of table " & tableName & " written: " & String.Join(", ", CType(fields.ToArray(GetType(String)), String())) & ".", MessageHub.MessagePriority.Normal, False)
            Return ""
        End Function

        ''' <summary>The application's definition of the table, else the table as one of the form's connections reads it.</summary>
        Private Function GetDefinition(ByVal tableName As String) As SchemaManagement.XmlTableDefinition
            Dim definition As SchemaManagement.XmlTableDefinition = ApplicationFunctions.GetTableData(tableName, False)
            If definition IsNot Nothing OrElse DbConnections Is Nothing Then Return definition
            For Each connection As BaseClasses.Configuration.DatabaseConnection In DbConnections
                Try
                    definition = ApplicationFunctions.GetTableDefinitionForNonLinkedTable(tableName, connection)
                Catch ex As Exception
                    definition = Nothing
                End Try
                If definition IsNot Nothing Then Return definition
            Next
            Return Nothing
        End Function

        Private Sub ShowHelpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowHelpButton.Click
            HelpLauncher.ShowHelpTopic(Me, "VirtualPrimaryKeys")
        End Sub
    End Class

End Namespace
