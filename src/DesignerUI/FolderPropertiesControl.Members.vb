Imports System.IO

Namespace DesignerUI
    Partial Friend Class FolderPropertiesControl

        ''' <summary>
        ''' Shows the folder of the project tree node in Folder (its Tag holds the path) with its
        ''' dates; the boxes only show them.
        ''' </summary>
        Private Sub InitializeDisplay()
            For Each box As TextBox In New TextBox() {DirectoryTextBox, CreatedDateTextBox, ModifiedDateTextBox}
                box.ReadOnly = True
                box.Text = ""
            Next
            If Folder Is Nothing OrElse Folder.Tag Is Nothing Then Return
            Dim folderPath As String = CStr(Folder.Tag)
            If Not Directory.Exists(folderPath) Then Return
            Dim info As New DirectoryInfo(folderPath)
            DirectoryTextBox.Text = info.FullName
            CreatedDateTextBox.Text = info.CreationTime.ToString()
            ModifiedDateTextBox.Text = info.LastWriteTime.ToString()
        End Sub

    End Class
End Namespace
