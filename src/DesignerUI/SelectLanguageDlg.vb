Imports System.Globalization
Imports GalvaVik.Designer

Namespace DesignerUI
    ''' <summary>
    ''' Chooses the languages of a multilingual application: the cultures are listed with the
    ''' chosen ones checked; the application's message language stays checked.
    ''' </summary>
    Public Class SelectLanguageDlg
        Inherits Form

        ''' <summary>
        ''' WithEvents lets the Handles clause below attach lbxLanguages_ItemCheck, which keeps the
        ''' current language checked.
        ''' </summary>
        Private WithEvents lbxLanguages As New CheckedListBox()
        Private btnOK As New Button()
        Private btnCancel As New Button()
        Private _current As ResourceObj

        Public Sub New(ByVal selectedLanguages As ArrayList, ByVal current As ResourceObj)
            _current = current
            Text = "Select Languages"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(360, 400)
            lbxLanguages.SetBounds(8, 8, 344, 348)
            lbxLanguages.CheckOnClick = True
            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            btnOK.SetBounds(196, 366, 75, 25)
            btnCancel.Text = "Cancel"
            btnCancel.DialogResult = DialogResult.Cancel
            btnCancel.SetBounds(277, 366, 75, 25)
            Controls.AddRange(New Control() {lbxLanguages, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel

            ' The chosen languages are keyed by ExtendedName, so a later duplicate replaces an
            ' earlier one.
            Dim chosen As New Hashtable()
            If Not selectedLanguages Is Nothing Then
                For Each language As ResourceObj In selectedLanguages
                    chosen(language.ExtendedName) = language
                Next
            End If
            Dim sorted As New SortedList()
            For Each ci As CultureInfo In CultureInfo.GetCultures(CultureTypes.SpecificCultures)
                ' A culture that matches a chosen language reuses that ResourceObj, so
                ' GetSelectedLanguages hands back the caller's own objects. A chosen language
                ' whose ExtendedName names no specific culture is not listed.
                Dim language As ResourceObj = CType(chosen(ci.Name), ResourceObj)
                If language Is Nothing Then language = New ResourceObj(ci.Name, False)
                ' The key orders the list by display name. The culture name appended to it keeps
                ' two cultures with the same display name from sharing one entry.
                sorted(ci.DisplayName & " " & ci.Name) = language
            Next
            For Each language As ResourceObj In sorted.Values
                lbxLanguages.Items.Add(language, chosen.ContainsKey(language.ExtendedName))
            Next
        End Sub

        ''' <summary>The checked languages, as ResourceObj.</summary>
        Public Function GetSelectedLanguages() As ArrayList
            ' The list is copied when the call is made, in list order, so later checks do not
            ' change it.
            Return New ArrayList(lbxLanguages.CheckedItems)
        End Function

        Private Sub lbxLanguages_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles lbxLanguages.ItemCheck
            ' ItemCheck runs before the state changes, so setting NewValue keeps the current
            ' language's item checked when the user tries to clear it.
            If Not _current Is Nothing AndAlso CType(lbxLanguages.Items(e.Index), ResourceObj).ExtendedName = _current.ExtendedName Then
                e.NewValue = CheckState.Checked
            End If
        End Sub
    End Class
End Namespace
