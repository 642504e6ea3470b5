Namespace DesignerUI
Partial Class PageFolderSettingsControl

    ''' <summary>
    ''' Gives the page name the extension of the chosen page type: .aspx for a page, .ascx for a
    ''' user control. A name without either extension gets one appended; an empty name stays empty.
    ''' </summary>
    Private Sub AspxRadioField_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AspxRadioField.CheckedChanged
        Dim name As String = PageNameBoxField.Text.Trim()
        If name.EndsWith(".aspx", StringComparison.InvariantCultureIgnoreCase) OrElse name.EndsWith(".ascx", StringComparison.InvariantCultureIgnoreCase) Then
            name = name.Substring(0, name.Length - 5)
        End If
        If name = "" Then Return
        PageNameBoxField.Text = name & If(AspxRadioField.Checked, ".aspx", ".ascx")
    End Sub

    ''' <summary>The table list offers the tables of the application's connections.</summary>
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)
        If ApplicationFolderHelper.IsApplicationLoaded() Then FieldGroupField.StartPopulatingDBTblFldGrp()
    End Sub

    ''' <summary>
    ''' The page needs a name a file may have that no page of the application has yet, and a table
    ''' to show; an empty folder is the table's folder.
    ''' </summary>
    Public Overrides Sub OnValidateStep(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidateStep(e)
        Dim name As String = PageNameBoxField.Text.Trim()
        Dim message As String = ""
        If IO.Path.GetFileNameWithoutExtension(name).Trim() = "" Then
            message = "Please enter a name for the page."
        ElseIf name.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then
            message = "The page name " & name & " holds characters a file name may not hold."
        ElseIf Not DoesNotExistFileWithSameName(IO.Path.GetFileNameWithoutExtension(name) & ".aspx") Then
            message = "The application already has a page named " & IO.Path.GetFileNameWithoutExtension(name) & "."
        ElseIf FieldGroupField.DatabaseGroupTableField.CurrentTable = "" Then
            message = "Please select the table the page shows."
        End If
        If message <> "" Then
            GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "New Page", message)
            e.Cancel = True
        End If
    End Sub

    ''' <summary>The folder is chosen below the application's folder, and kept relative to it.</summary>
    Private Sub BrowseFolderButtonField_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseFolderButtonField.Click
        Dim appDirectory As String = GalvaVik.Designer.SharedUtils.GetApplicationDirectory()
        Using dialog As New FolderBrowserDialog()
            dialog.Description = "Select the folder of the page."
            dialog.SelectedPath = IO.Path.Combine(appDirectory, PageFolderBoxField.Text.Trim())
            If dialog.ShowDialog(Me) <> DialogResult.OK Then Return
            If dialog.SelectedPath.StartsWith(appDirectory, StringComparison.OrdinalIgnoreCase) Then
                PageFolderBoxField.Text = dialog.SelectedPath.Substring(appDirectory.Length).Trim("\"c, "/"c)
            Else
                GalvaVik.Designer.DesignerUtilities2.ShowMessage(Me, "New Page", "The page's folder must be inside the application's folder " & appDirectory & ".")
            End If
        End Using
    End Sub

End Class
End Namespace
