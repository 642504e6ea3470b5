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
            If Not queryNameExists(nameStr, False, ExistingItems, ReservedItems, Nothing, True, ExistingNames) Then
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

End Class

Friend Class QueryInfo
    Friend Name As String
    Friend Description As String

    Friend Sub New()
    End Sub
End Class

End Namespace
