Namespace DesignerUI
Partial Friend Class OnlineHelpPanel

#Region "Constructor & Destructor"

    Friend Sub New()
        Me.InitializeComponent()
    End Sub

#End Region

#Region "Form Control"

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        ' Base load runs first; the step description panel is then removed because it does not
        ' apply to this smart task.
        MyBase.OnLoad(e)

        ' remove not applicable controls/tabpages for the smart task
        Me.Controls.Remove(pnlStepDescription)

    End Sub

#End Region

    Private Sub lblViewOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewOnlineLinkField.Click
        HelpLauncher.OpenCodeCustomizationExamples()
    End Sub

End Class
End Namespace
