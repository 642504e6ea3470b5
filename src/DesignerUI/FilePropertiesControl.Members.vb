Imports System.IO

Namespace DesignerUI
    Partial Friend Class FilePropertiesControl

        ''' <summary>
        ''' The boxes only show the file's facts: its name, type (extension) and dates, for the file
        ''' in CurrentFilePath, or for the project tree node in Model (its Tag holds the path).
        ''' </summary>
        Private Sub InitializeProperties()
            For Each box As TextBox In New TextBox() {FileBox, TypeBox, CreatedDateBox, ModifiedDateBox}
                box.ReadOnly = True
                box.Text = ""
            Next
            Dim filePath As String = Me.FilePath
            If String.IsNullOrEmpty(filePath) AndAlso Model IsNot Nothing AndAlso Model.Tag IsNot Nothing Then
                filePath = CStr(Model.Tag)
            End If
            If String.IsNullOrEmpty(filePath) OrElse Not File.Exists(filePath) Then Return
            Dim info As New FileInfo(filePath)
            FileBox.Text = info.Name
            TypeBox.Text = info.Extension.TrimStart("."c).ToUpperInvariant()
            CreatedDateBox.Text = info.CreationTime.ToString()
            ModifiedDateBox.Text = info.LastWriteTime.ToString()
        End Sub

    End Class
End Namespace
