Namespace Designer

    Partial Friend Class DesignerContext

        ''' <summary>
        ''' Generates the supporting code of the open application (the data access and business
        ''' classes of every table it uses, all rewritten) when supportingCode is set, and lists the
        ''' files moved aside (filesMovedArrayList) on fileDropPanel when one is given.
        ''' </summary>
        Friend Shared Sub GenerateFiles(ByVal appDir As String, ByVal appNameSpace As String, ByVal supportingCode As Boolean, ByVal filesMovedArrayList As ArrayList, ByVal fileDropPanel As X.FileDropPanel)
            If supportingCode Then
                Dim names As New List(Of String)
                Dim tables As Schema.TableDefinition2() = GetNonLinkedTables()
                If tables IsNot Nothing Then
                    For Each table As Schema.TableDefinition2 In tables
                        names.Add(table.GetTableName())
                    Next
                End If
                DataAccessGenerator.GenerateAll(names.ToArray(), DateTime.MaxValue, True, Nothing)
            End If
            If fileDropPanel IsNot Nothing AndAlso filesMovedArrayList IsNot Nothing Then
                For Each movedFile As Object In filesMovedArrayList
                    fileDropPanel.Items.Add(movedFile)
                Next
            End If
        End Sub

    End Class

End Namespace
