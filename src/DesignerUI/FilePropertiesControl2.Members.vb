Imports System.IO

Namespace DesignerUI
    Partial Friend Class FilePropertiesControl2

        ''' <summary>Shows the name and last change of SelectedFile; the boxes are not edited by hand.</summary>
        Private Sub InitializeDisplay()
            FileTextBox.ReadOnly = True
            ModifiedDateTextBox.ReadOnly = True
            If CurrentFile Is Nothing OrElse Not CurrentFile.Exists Then
                FileTextBox.Text = ""
                ModifiedDateTextBox.Text = ""
            Else
                FileTextBox.Text = CurrentFile.FullName
                ModifiedDateTextBox.Text = CurrentFile.LastWriteTime.ToString()
            End If
        End Sub

        ''' <summary>Binds the control to a file the user picks.</summary>
        Private Sub BindButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Using dialog As New OpenFileDialog()
                dialog.CheckFileExists = True
                If CurrentFile IsNot Nothing Then dialog.FileName = CurrentFile.FullName
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
                SelectedFile = New FileInfo(dialog.FileName)
            End Using
            InitializeDisplay()
        End Sub

    End Class
End Namespace
