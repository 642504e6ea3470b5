Namespace DesignerUI
Partial Friend Class DomainSourceStep

    ''' <summary>
    ''' Adds each string of the list to the checked list box, with the given check state, unless
    ''' the box already holds it (ContainsEntry: case and surrounding spaces ignored).
    ''' </summary>
    Friend Sub DoPopulateStringListBox(ByVal strings As List(Of String), ByVal isChecked As Boolean)
        If strings Is Nothing Then Return
        For Each entry As String In strings
            If Not ContainsEntry(cbxStrings.Items, entry) Then cbxStrings.Items.Add(entry, isChecked)
        Next
    End Sub

    ''' <summary>
    ''' Loads the Active Directory domains kept in the application's settings into the list box.
    ''' </summary>
    Friend Sub UpdateRoleStoreObjects()
        If DomainList Is Nothing Then DomainList = New List(Of String)
        GetADDomains()
        PopulateDomainComboBox()
        DomainsLoaded = True
    End Sub

End Class
End Namespace
