Option Strict Off

Namespace DesignerUI
Partial Friend Class TableOptionsPanel

    ''' <summary>
    ''' Starts the panel unchanged and fills the shared table of the properties that stay editable
    ''' when the grid is locked.
    ''' </summary>
    Private Sub InitializeSettings()
        HasChanges = False
        initializePropertiesToDisplay()
    End Sub

    ''' <summary>
    ''' Copies the value of the named property of the current property table into props, under
    ''' its name. A property the table lacks is not copied.
    ''' </summary>
    Private Sub CopySpecificProperty(ByVal props As Hashtable, ByVal propertyName As String)
        If CurrentPropertyTable Is Nothing Then Return
        Dim spec As Designer.PropertySpec = CurrentPropertyTable(propertyName)
        If spec Is Nothing Then Return
        props(propertyName) = spec.Value
    End Sub

    ''' <summary>
    ''' Any edit in the grid marks the panel changed. Turning ExpandCollapse off locks the two
    ''' button groups, whose values PopulateExpandCollapseSubProperties gathers.
    ''' </summary>
    Private Sub PropertySheetField_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)
        HasChanges = True
        If e.ChangedItem Is Nothing OrElse e.ChangedItem.Label <> "ExpandCollapse" Then Return
        Dim turnedOff As Boolean = CBool(ExpandCollapsePropertyChanged(e))
        For Each name As String In PopulateExpandCollapseSubProperties().Keys
            CurrentPropertyTable(name).ReadOnlyProperty = turnedOff
        Next
        PropertySheetField.Refresh()
    End Sub

    ''' <summary>The panel's settings can be edited only while its step is enabled.</summary>
    Private Sub EnableStepCheckBoxField_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        HasChanges = True
        If PropertySheetField IsNot Nothing Then PropertySheetField.Enabled = EnableStepCheckBoxField.Checked
    End Sub

End Class
End Namespace
