Namespace Designer.CodeGenerator

Public Class ImlLiteral
    Inherits ImlComponent

    Public Sub New()
        MyBase.New()
        BaseClassType = "Literal"
    End Sub

    Protected Overrides Sub RenderPrimaryTag()
        Dim strText As String
        ' Text is read only when it is a passthrough attribute; otherwise strText stays Nothing
        ' and no Text attribute is added.
        If cdfAttributes.IsPassthroughAttributePresent("Text", True) Then
            strText = cdfAttributes.GetProperty("Text", True).GetResolvedValue(False)
            strText = ParseFieldLabelText(strText, Me)
        End If
        AddIdAndRunat(controlId)
        If (Not IsNothing(strText)) Then
            If strText.IndexOf("{TableName}") <> -1 Then
            End If
            uiWriter.AddAttribute("Text", strText, True)
        End If
        ProcessPrimaryTagPassthroughAttributes(GetFinalExlusions(New String() {"Text"}), Nothing)
        uiWriter.RenderBeginAndEndTags("asp:" & BaseClassType, True)

        If (ComponentName.ToLower() = "copyright") Then
            uiWriter.WriteLine(Licensing.LicenseManager.GetEpilogue())
        End If
    End Sub

    ''' <summary>
    ''' For "%ISD_DEFAULT%Orders%CustName" the table is "Orders" and the column is "CustName", and
    ''' the result is the Name of the matching column. Any failure in the lookup returns "CustName".
    ''' Text without the prefix comes back unchanged, and so does text with no second "%", because
    ''' Substring(0, -1) throws into the outer Catch.
    ''' </summary>
    Friend Shared Function ParseFieldLabelText(ByVal fieldLabelText As String, ByVal requester As ImlComponent) As String
        Try
            If fieldLabelText.StartsWith("%ISD_DEFAULT%") Then
                Dim str2 As String
                Dim tableDefinition As BaseClasses.Data.BaseColumn
                Dim tableDef As BaseClasses.Data.TableDefinition
                Dim str As String = fieldLabelText.Substring("%ISD_DEFAULT%".Length)
                Dim tableName As String = str.Substring(0, str.IndexOf("%"))
                Dim columnName As String = str.Substring(str.IndexOf("%") + 1)
                Try
                    Dim tbLoader As TableDefinitionLoader = requester.GetTableLoader()
                    tableDef = tbLoader.GetTableDefinition(tableName)
                    tableDefinition = tableDef.ColumnList.GetByAnyName(columnName)
                    str2 = tableDefinition.Name
                    Return str2
                Catch exception As Exception
                    str2 = columnName
                    Return str2
                End Try
            End If
        Catch exception2 As Exception
        End Try
        Return fieldLabelText
    End Function


End Class

End Namespace
