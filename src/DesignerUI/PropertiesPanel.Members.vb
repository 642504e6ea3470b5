Option Strict On
Option Explicit On

Namespace DesignerUI

Partial Friend Class PropertiesPanel

    ''' <summary>Redraws every property row of the panel with its current value.</summary>
    Private Sub RefreshRows()
        For Each row As Control In propertiesPanel.Controls
            If TypeOf row Is PropertyBinderRow Then row.Refresh()
        Next
    End Sub

    ''' <summary>
    ''' Shows the rows when there are any, else the "no properties" note; the inactive panel covers
    ''' the rows while the panel is disabled.
    ''' </summary>
    Private Sub RefreshPanels()
        Dim hasRows As Boolean = False
        For Each row As Control In propertiesPanel.Controls
            If TypeOf row Is PropertyBinderRow Then hasRows = True
        Next
        inactivePanel.Visible = Not Me.Enabled
        propertiesPanel.Visible = Me.Enabled AndAlso hasRows
        NoPropertiesLabel.Visible = Me.Enabled AndAlso Not hasRows
    End Sub

    Private Sub ShowHelpTopic(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        HelpLauncher.ShowHelpTopic(Me, "Properties")
    End Sub

End Class
End Namespace
