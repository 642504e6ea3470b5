Namespace DesignerUI.Dialogs
Partial Friend Class QueryNameDialog

    Friend ExistingItems As GalvaVik.Designer.Schema.TableDefinition2()
    Friend ReservedItems As GalvaVik.Designer.Schema.TableDefinition2()
    Friend ExistingNames As ArrayList
    Friend PendingNames As ArrayList
    Friend Info As QueryInfo
    Friend QueryName As String


    ''' <summary>
    ''' Proposes the lowest free name of the form QueryN. For example, if Query1 and Query2 already
    ''' exist, it returns Query3.
    ''' </summary>
    Private Function createQueryIdName() As String

        Dim i As Integer
        Dim nameStr As String
        For i = 1 To 20000
            nameStr = "Query" & i.ToString()
            If Not IsComponentNameTaken(nameStr, False, ExistingItems, ReservedItems, Nothing, True, ExistingNames) Then
                Return (nameStr)
            End If
        Next i
        ' Reached only when every name up to Query20000 exists; nameStr still holds Query20000.
        Return (nameStr)

    End Function

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpButtonField.Click
        HelpLauncher.ShowHelpTopic(Me, "NewQueryDialog")

    End Sub


    Private Sub tbxName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameTextBoxField.GotFocus

    End Sub

    ''' <summary>
    ''' Returns Nothing until QueryName is assigned.
    ''' </summary>
    Friend Function GetQueryName() As String
        Return Me.QueryName
    End Function


    ''' <summary>
    ''' Whether the name is taken: by a table of existingItems or reservedItems, by an entry of
    ''' existingNames (these compared with or without case as ignoreCase says), or by a table, view
    ''' or query of the application (linked, or with its definition file there; always without
    ''' case). The connection list does not narrow the check: the definition file is named after
    ''' the table alone, so one name serves every connection. With showError a taken name is
    ''' reported in a message.
    ''' </summary>
    Friend Shared Function IsComponentNameTaken(ByVal componentName As String, ByVal showError As Boolean, _
            ByVal existingItems As GalvaVik.Designer.Schema.TableDefinition2(), ByVal reservedItems As GalvaVik.Designer.Schema.TableDefinition2(), _
            ByVal connectionList As Object, ByVal ignoreCase As Boolean, ByVal existingNames As ArrayList) As Boolean
        Dim comparison As StringComparison = StringComparison.Ordinal
        If ignoreCase Then
            comparison = StringComparison.OrdinalIgnoreCase
        End If
        Dim taken As Boolean = False
        For Each items As GalvaVik.Designer.Schema.TableDefinition2() In New GalvaVik.Designer.Schema.TableDefinition2()() {existingItems, reservedItems}
            If Not IsNothing(items) Then
                For Each item As GalvaVik.Designer.Schema.TableDefinition2 In items
                    If Not IsNothing(item) AndAlso String.Equals(item.GetTableName(), componentName, comparison) Then
                        taken = True
                    End If
                Next
            End If
        Next
        If Not taken AndAlso Not IsNothing(existingNames) Then
            For Each existingName As String In existingNames
                If String.Equals(existingName, componentName, comparison) Then
                    taken = True
                End If
            Next
        End If
        If Not taken Then
            taken = Not IsNothing(GalvaVik.Designer.SchemaManagement.Common.SchemaMgr.GetCurrentlyLinkedTableDefinition(componentName)) OrElse _
                System.IO.File.Exists(GalvaVik.Designer.DesignerUtilities.GetDataAccessPath("", GalvaVik.Designer.NameFormatter.GetTableFileName(componentName)))
        End If
        If taken AndAlso showError Then
            System.Windows.Forms.MessageBox.Show("There is already a table, view, or query named '" & componentName & "' in this application.", _
                "Duplicate Name", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        Return taken
    End Function

End Class

Friend Class QueryInfo
    Friend Name As String
    Friend Description As String

    Friend Sub New()
    End Sub
End Class

End Namespace
