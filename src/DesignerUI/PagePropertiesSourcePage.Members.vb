Namespace DesignerUI
    Partial Friend Class PagePropertiesSourcePage
        ''' <summary>
        ''' Leaves the field being edited, so its change is validated and kept before the user
        ''' scrolls or types elsewhere.
        ''' </summary>
        Friend Sub ExitCurrentEntryField()
            If Not ActiveControl Is Nothing Then Validate()
        End Sub
    End Class
End Namespace
