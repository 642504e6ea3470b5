Namespace DesignerUI
Partial Friend Class NewPageDialog

    ''' <summary>
    ''' Marks item as the chosen template: its position in the templates panel becomes
    ''' TemplateIndex, it is highlighted and scrolled into view.
    ''' </summary>
    Friend Sub SelectTemplate(ByVal item As PageTemplateItem)
        If item Is Nothing Then Return
        TemplateIndex = TemplatesPanelControl.Controls.IndexOf(item)
        For Each child As Control In TemplatesPanelControl.Controls
            child.BackColor = If(child Is item, SystemColors.Highlight, SystemColors.Window)
        Next
        TemplatesPanelControl.ScrollControlIntoView(item)
        item.Focus()
    End Sub

    ''' <summary>
    ''' Selects the template at position, kept within the first and the last template.
    ''' </summary>
    Friend Sub ScrollToPosition(ByVal position As Integer)
        Dim count As Integer = TemplatesPanelControl.Controls.Count
        If count = 0 Then Return
        position = Math.Max(0, Math.Min(count - 1, position))
        SelectTemplate(TryCast(TemplatesPanelControl.Controls(position), PageTemplateItem))
    End Sub

    Friend Sub ScrollBy(ByVal delta As Integer)
        ScrollToPosition(TemplateIndex + delta)
    End Sub

    ''' <summary>
    ''' ScrollOffset is the number of templates in one row of the panel, so a row up or down
    ''' moves by it.
    ''' </summary>
    Private Sub OnTemplatesPanelResize(ByVal sender As Object, ByVal e As EventArgs)
        If TemplatesPanelControl.Controls.Count = 0 Then Return
        Dim itemWidth As Integer = Math.Max(1, TemplatesPanelControl.Controls(0).Width)
        ScrollOffset = Math.Max(1, TemplatesPanelControl.ClientSize.Width \ itemWidth)
    End Sub

    Private Sub OnBrowseFolderClick(ByVal sender As Object, ByVal e As EventArgs)
        Using browser As New FolderBrowserDialog()
            browser.SelectedPath = PageFolderBoxControl.Text
            If browser.ShowDialog(Me) = DialogResult.OK Then PageFolderBoxControl.Text = browser.SelectedPath
        End Using
    End Sub

    ''' <summary>
    ''' Closes with OK, keeping the chosen template's name and the dialog size for the next time it
    ''' opens. Sender and e may be Nothing (RefreshPageFolder).
    ''' </summary>
    Private Sub OnOkClick(ByVal sender As Object, ByVal e As EventArgs)
        If TemplateIndex >= 0 AndAlso TemplateIndex < TemplatesPanelControl.Controls.Count Then
            Dim item As PageTemplateItem = TryCast(TemplatesPanelControl.Controls(TemplateIndex), PageTemplateItem)
            If item IsNot Nothing Then DefaultTemplateName = item.lblTemplateName.Text
        End If
        DefaultSize = Me.Size
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
