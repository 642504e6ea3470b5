Namespace DesignerUI
Partial Friend Class OnlineHelpPanel

#Region "Constructor & Destructor"

    Friend Sub New()
        Me.InitializeComponent()
    End Sub

#End Region

#Region "Form Control"

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' The base OnLoad runs first, so the Load event is raised before the introduction text is
        ' set.
        MyBase.OnLoad(e)

        WizardHost.ShowIntroduction(pnlStepDescription, "The Code Customization Wizard adds a code customization to your application: select the customization, fill in its settings and click Finish." & vbCrLf & vbCrLf & "Click Next to begin.")
        ' Called after the introduction is shown, this puts the link on top of its siblings'
        ' z-order so overlapping controls don't hide it.
        ViewOnlineLinkField.BringToFront()

    End Sub

#End Region

    ''' <summary>
    ''' Runs for each click on the link field.
    ''' </summary>
    Private Sub lblViewOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewOnlineLinkField.Click
        HelpLauncher.OpenCodeCustomizationExamples()
    End Sub

End Class
End Namespace
