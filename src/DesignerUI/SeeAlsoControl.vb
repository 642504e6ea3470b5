Option Explicit On 

Namespace DesignerUI
Partial Class SeeAlsoControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' DirectCast holds because the sender is always the LinkLabel that raised the event.
    ''' </summary>
    Private Sub NoSeeAppLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles NoSeeAppLink.LinkClicked
        ' The clicked label is passed along with the topic key, and e is never read, so every link
        ' area in the label opens the same topic.
        HelpLauncher.ShowHelpTopic(DirectCast(sender, System.Windows.Forms.Control), "TroubleshootingApplication")
    End Sub
    ''' <summary>
    ''' Follows the same pattern as the handler above, with only the topic key changed.
    ''' </summary>
    Private Sub MovingAppsLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles MovingAppsLink.LinkClicked
        ' DirectCast succeeds because LinkLabel derives from Control.
        HelpLauncher.ShowHelpTopic(DirectCast(sender, System.Windows.Forms.Control), "DeployingApplications")
    End Sub
End Class
End Namespace
