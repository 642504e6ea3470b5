Imports System.IO
Imports System.Resources

Namespace Designer.X
Partial Friend Class ResourceHelper

    ''' <summary>
    ''' The resource file of one resource set ("Application", "BaseClasses", "AjaxControlToolkit")
    ''' for the given culture.
    ''' </summary>
    Private Shared Function GetResourceSetPath(ByVal resourceSet As String, ByVal cultureName As String) As String
        Select Case resourceSet
            Case "Application"
                Return GetResxPath(cultureName)
            Case "BaseClasses"
                Return GetBaseClassesResxPath(cultureName)
            Case Else
                Return SharedUtils.GetCodePath() & "\Bin\" & resourceSet & "." & cultureName & ".resx"
        End Select
    End Function

    ''' <summary>
    ''' Copies the entries of a resource set, for the target's culture, into the target file:
    ''' entries already there are overwritten, the others kept. With keys, only those entries are
    ''' copied; with columns, an entry named among its column names takes the column value.
    ''' A resource set with no file for that culture copies nothing.
    ''' </summary>
    Private Shared Sub ExportResources(ByVal resourceSet As String, ByVal target As DesignerItem, Optional ByVal keys As ArrayList = Nothing, Optional ByVal columns As ColumnUpdateSet = Nothing)
        Dim sourcePath As String = GetResourceSetPath(resourceSet, target.Name)
        If Not File.Exists(sourcePath) Then Return

        Dim entries As New SortedList(StringComparer.Ordinal)
        If File.Exists(target.FilePath) Then ReadResources(target.FilePath, entries)
        Dim exported As New SortedList(StringComparer.Ordinal)
        ReadResources(sourcePath, exported)
        For Each entry As DictionaryEntry In exported
            Dim key As String = CStr(entry.Key)
            If keys IsNot Nothing AndAlso Not keys.Contains(key) Then Continue For
            Dim value As Object = entry.Value
            If columns IsNot Nothing Then
                Dim index As Integer = columns.ColumnNames.IndexOf(key)
                If index >= 0 Then value = columns.ColumnValues(index)
            End If
            entries(key) = value
        Next

        ClearReadOnlyFlag(target.FilePath)
        Using writer As New ResXResourceWriter(target.FilePath)
            For Each entry As DictionaryEntry In entries
                writer.AddResource(CStr(entry.Key), entry.Value)
            Next
        End Using
    End Sub

    Private Shared Sub ReadResources(ByVal filePath As String, ByVal entries As SortedList)
        Using reader As New ResXResourceReader(filePath)
            For Each entry As DictionaryEntry In reader
                entries(CStr(entry.Key)) = entry.Value
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The designer's template of a resource file, for the culture of item:
    ''' designer path\templateFolder\templateName.culture.resx.
    ''' </summary>
    Friend Shared Function GetTemplateResourcePath(ByVal item As DesignerItem, ByVal templateName As String, ByVal templateFolder As String) As String
        Return SharedUtils.GetDesignerPath(templateFolder.Trim("\"c), templateName & "." & item.Name & ".resx")
    End Function

End Class
End Namespace
