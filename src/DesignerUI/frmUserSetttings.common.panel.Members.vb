Imports System.IO
Imports System.Web.UI.WebControls
Imports GalvaVik.Designer

Namespace DesignerUI
Partial Friend Class LanguageSettingsPage

    ''' <summary>
    ''' The languages the designer can give an application: one for each language resource
    ''' template (ProjectTemplate.[culture].resx) in the designer's ProjectTemplates\Resources folder.
    ''' </summary>
    Private Function GetLanguages() As ArrayList
        Dim languages As New ArrayList()
        ' An absent folder yields an empty list, so the available list shows nothing; each
        ' matching file becomes one item.
        Dim folder As String = SharedUtils.GetDesignerPath("ProjectTemplates\Resources", "")
        If Directory.Exists(folder) Then
            For Each file As String In Directory.GetFiles(folder, "ProjectTemplate.*.resx")
                languages.Add(New GalvaVik.Designer.X.DesignerItem(file, True))
            Next
        End If
        Return languages
    End Function

    Private Shared Function LanguageItem(ByVal culture As String) As ListItem
        Dim text As String = culture
        Try
            ' The entry shows the culture's display name and keeps the code as its value, so
            ' "fr-FR" shows as "French (France)". A code that CultureInfo rejects throws
            ' ArgumentException, and the entry then shows the code itself.
            text = New System.Globalization.CultureInfo(culture).DisplayName
        Catch ex As ArgumentException
        End Try
        Return New ListItem(text, culture)
    End Function

    ''' <summary>
    ''' Lists the available languages and, selected, those in SelectionList; the first selected
    ''' language is the default until another is set.
    ''' </summary>
    Private Sub AddAnyCustomInitCode()
        LanguagesListBox.Items.Clear()
        For Each language As GalvaVik.Designer.X.DesignerItem In GetLanguages()
            ' Items with an empty Name are left out, and each Name is taken as a culture code.
            If language.Name <> "" Then LanguagesListBox.Items.Add(LanguageItem(language.Name))
        Next
        SelectedLanguagesListBox.Items.Clear()
        For Each culture As String In SelectionList
            SelectedLanguagesListBox.Items.Add(LanguageItem(culture))
        Next
        ' With no default yet, the first selected language becomes the default; with none
        ' selected, the default stays empty.
        If _defaultText = "" AndAlso SelectedLanguagesListBox.Items.Count > 0 Then
            _defaultText = CType(SelectedLanguagesListBox.Items(0), ListItem).Value
        End If
        ShowDefault()
        UpdateButtons()
    End Sub

    ''' <summary>Marks the default language's entry with DefaultSuffix.</summary>
    Private Sub ShowDefault()
        For i As Integer = 0 To SelectedLanguagesListBox.Items.Count - 1
            Dim item As ListItem = CType(SelectedLanguagesListBox.Items(i), ListItem)
            Dim text As String = item.Text
            ' The suffix is stripped from every entry and added back only to the entry whose value
            ' is the default, so moving the default moves the mark. An entry is replaced only when
            ' its text changed, and it keeps its value.
            If text.EndsWith(DefaultSuffix) Then text = text.Substring(0, text.Length - DefaultSuffix.Length)
            If item.Value = _defaultText Then text &= DefaultSuffix
            If text <> item.Text Then
                SelectedLanguagesListBox.Items(i) = New ListItem(text, item.Value)
            End If
        Next
    End Sub

    Private Sub UpdateButtons()
        ' Add is enabled whenever the available list has entries, even with none chosen, since the
        ' second test covers the first.
        AddButton.Enabled = LanguagesListBox.SelectedItems.Count > 0 OrElse LanguagesListBox.Items.Count > 0
        RemoveButton.Enabled = SelectedLanguagesListBox.SelectedItems.Count > 0
        ' Set Default needs exactly one chosen entry, the same test that btnSetDefault_Click
        ' repeats.
        SetDefaultButton.Enabled = SelectedLanguagesListBox.SelectedItems.Count = 1
    End Sub

    ''' <summary>Keeps SelectionList in the order of the selected list.</summary>
    Private Sub StoreSelection()
        SelectionList.Clear()
        For Each item As ListItem In SelectedLanguagesListBox.Items
            SelectionList.Add(item.Value)
        Next
        _isDirty = True
        ' Next is enabled only while at least one language is selected, and every store marks the
        ' page as changed.
        IsNextEnabled = SelectionList.Count > 0
    End Sub

    ''' <summary>Adds the chosen available languages that are not selected yet.</summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs)
        For Each item As ListItem In LanguagesListBox.SelectedItems
            ' An available language already in the selected list, matched by value, is not added
            ' twice; a new ListItem is added rather than the one from the available list.
            If findIndexOfItem(SelectedLanguagesListBox, item.Value) < 0 Then
                SelectedLanguagesListBox.Items.Add(New ListItem(item.Text, item.Value))
            End If
        Next
        If _defaultText = "" AndAlso SelectedLanguagesListBox.Items.Count > 0 Then
            _defaultText = CType(SelectedLanguagesListBox.Items(0), ListItem).Value
        End If
        ShowDefault()
        StoreSelection()
        UpdateButtons()
    End Sub

    ''' <summary>Removes the chosen languages; without the default, the first one left becomes it.</summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The chosen entries are copied first, since removing items changes the SelectedItems
        ' collection being walked.
        Dim chosen As New ArrayList(SelectedLanguagesListBox.SelectedItems)
        For Each item As ListItem In chosen
            SelectedLanguagesListBox.Items.Remove(item)
            ' Removing the default clears it, so the first entry left becomes the default below;
            ' with no entries left, it stays empty.
            If item.Value = _defaultText Then _defaultText = ""
        Next
        If _defaultText = "" AndAlso SelectedLanguagesListBox.Items.Count > 0 Then
            _defaultText = CType(SelectedLanguagesListBox.Items(0), ListItem).Value
        End If
        ShowDefault()
        StoreSelection()
        UpdateButtons()
    End Sub

    Private Sub btnSetDefault_Click(ByVal sender As Object, ByVal e As EventArgs)
        If SelectedLanguagesListBox.SelectedItems.Count <> 1 Then Return
        _defaultText = CType(SelectedLanguagesListBox.SelectedItem, ListItem).Value
        ShowDefault()
        ' Setting the default leaves SelectionList as it was and enables Next without checking its
        ' count.
        _isDirty = True
        IsNextEnabled = True
    End Sub

    ''' <summary>
    ''' Right-to-left text is offered only for a chosen language that reads that way.
    ''' </summary>
    Private Sub lbxSelectedLanguages_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdateButtons()
        Dim item As ListItem = TryCast(SelectedLanguagesListBox.SelectedItem, ListItem)
        ' The right-to-left choice needs one chosen entry whose value
        ' IsTextReadingDirectionSupported accepts; otherwise left-to-right is checked.
        RightToLeftRadio.Enabled = item IsNot Nothing AndAlso IsTextReadingDirectionSupported(item.Value)
        If Not RightToLeftRadio.Enabled Then LeftToRightRadio.Checked = True
    End Sub

    Private Sub lbxLanguages_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Enter in the available list acts as Add, and is marked handled so the key goes no
        ' further.
        If e.KeyCode = Keys.Enter Then
            btnAdd_Click(sender, e)
            e.Handled = True
        End If
    End Sub

    Private Sub lbxSelectedLanguages_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' Delete in the selected list acts as Remove, and is likewise marked handled.
        If e.KeyCode = Keys.Delete Then
            btnRemove_Click(sender, e)
            e.Handled = True
        End If
    End Sub

End Class
End Namespace
