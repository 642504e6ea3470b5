Namespace DesignerUI
Partial Class ResourceListControl

    ''' <summary>
    ''' Lists the keys of the application's global resources (for the designer's current culture)
    ''' and shows the value's key, or its text when it names no resource. A list that cannot be
    ''' read stays empty.
    ''' </summary>
    Private Sub SetListEditProperties(ByVal passthroughValue As GalvaVik.Designer.ComponentDefinitions.PassthroughValue)
        ResourceItems = New System.Collections.SortedList()
        Try
            Dim cultureName As String = CStr(GalvaVik.Designer.SessionState.Item("DesignerUICulture"))
            Dim resourceManager As System.Resources.ResourceManager = GalvaVik.Designer.DesignerCache.GetGlobalResourceManager()
            If cultureName IsNot Nothing AndAlso resourceManager IsNot Nothing Then
                Dim resourceSet As System.Resources.ResourceSet = resourceManager.GetResourceSet(New System.Globalization.CultureInfo(cultureName), True, True)
                If resourceSet IsNot Nothing Then
                    Dim entry As IDictionaryEnumerator = resourceSet.GetEnumerator()
                    While entry.MoveNext()
                        ResourceItems(entry.Key) = entry.Value
                    End While
                End If
            End If
        Catch ex As Exception
            GalvaVik.Designer.DesignerUtilities.LogCaughtException(ex, "", "ResourceListControl.SetListEditProperties()", EventLogEntryType.Warning)
        End Try
        ResourceListField.Items.Clear()
        For Each key As Object In ResourceItems.Keys
            ResourceListField.Items.Add(key)
        Next
        If passthroughValue IsNot Nothing Then
            ResourceListField.Text = passthroughValue.Value
        End If
        SetLblShowAs()
    End Sub

    Private Sub SetInfoToolTip()
        InfoTipField.InfoText = "Select a resource key to show its text in the application's current language, or type the text itself."
    End Sub

    ''' <summary>"Displays as:" the resource's text when the entry is a resource key, else the entry itself.</summary>
    Private Sub SetLblShowAs()
        Dim entry As String = ResourceListField.Text
        DisplayText = entry
        If HasResourceItems() AndAlso ResourceItems.ContainsKey(entry) Then
            DisplayText = Convert.ToString(ResourceItems(entry))
        End If
        ShowAsLabelField.Text = DisplayAsPrefix & DisplayText
    End Sub

End Class
End Namespace
