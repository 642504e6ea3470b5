' Holds the working state of a table properties page: the schema cache, the current column and key
' pair, and the names being edited. The shared PageCount has one value across every instance.
' CheckInTable hands a column to the startup dialog's OK handler, and does so only when such a
' dialog is attached.
#Region " Imports "

Imports GalvaVik.Designer.Schema

#End Region

Namespace DesignerUI.FieldEditor

    Partial Friend Class TablePropertiesPage

        Friend SchemaManager As ApplicationDataCache
        Friend Tables As ArrayList
        Friend CurrentColumn As SchemaHelpers.ColumnInfo
        Friend CurrentKey As SchemaHelpers.KeyPairInfo
        Friend SearchText As String
        Friend KeyName As String
        Friend OwnerName As String
        Friend TargetName As String
        Friend FieldNameText As String
        Friend IsNew As Boolean
        Friend PropertyEditor As GalvaVik.DesignerUI.Dialogs.DesignerStartup
        Friend PageTooltips As TypedTreeNode

        Friend Shared PageCount As Integer = 0

        Private Sub CheckInTable(ByVal tableMgr As SchemaHelpers.ColumnInfo)

            ' Without an attached PropertyEditor the column is dropped and nothing is committed.
            If Not IsNothing(PropertyEditor) Then
                PropertyEditor.cmdOK_Click(tableMgr, Nothing)
            End If
        End Sub

    End Class

End Namespace
