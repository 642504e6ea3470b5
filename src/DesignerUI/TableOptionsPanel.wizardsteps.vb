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

    ''' <summary>Any edit in the grid marks the panel changed.</summary>
    Private Sub PropertySheetField_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)
        HasChanges = True
    End Sub

    ''' <summary>The panel's buttons and settings can be edited only while its step is enabled.</summary>
    Private Sub EnableStepCheckBoxField_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        RecordButtonsPanelField.Enabled = EnableStepCheckBoxField.Checked
        TableButtonsPanelField.Enabled = EnableStepCheckBoxField.Checked
        If PropertySheetField IsNot Nothing Then PropertySheetField.Enabled = EnableStepCheckBoxField.Checked
        HasChanges = True
    End Sub

End Class
End Namespace
