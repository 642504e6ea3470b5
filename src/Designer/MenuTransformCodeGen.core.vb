Imports BaseClasses.Utils.StringUtils

Namespace Designer

Partial Public Class MenuTransformCodeGen

    ''' <summary>
    ''' Reserves the names of the menu's items (a MenuInfo gives its Name, any other item its
    ''' text) in UsedMenuList, upper-cased, so GetUniqueMenuComp hands none of them out again.
    ''' </summary>
    Private Sub InitializeMenuItem()
        If MenuItemList Is Nothing OrElse UsedMenuList Is Nothing Then
            Return
        End If
        For Each item As Object In MenuItemList
            Dim info As MenuInfo = TryCast(item, MenuInfo)
            Dim itemName As String
            If info IsNot Nothing Then
                itemName = info.Name
            Else
                itemName = CStr(item)
            End If
            If itemName IsNot Nothing AndAlso itemName.Trim() <> "" AndAlso Not UsedMenuList.Contains(InvariantUCase(itemName)) Then
                UsedMenuList.Add(InvariantUCase(itemName))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The definition file (.xml) of a page or layout, relative to the application: a leading
    ''' "../" or "..\" is dropped and slashes become backslashes, so "../Orders/ShowOrdersTable.aspx"
    ''' gives "Orders\ShowOrdersTable.xml".
    ''' </summary>
    Private Function GetFilePath(ByVal layoutFile As String) As String
        Dim relativePath As String = layoutFile.Replace("/", "\")
        While relativePath.StartsWith("..\")
            relativePath = relativePath.Substring(3)
        End While
        Return PageFileOperations.GetLayoutXmlPath(relativePath)
    End Function

End Class

End Namespace
