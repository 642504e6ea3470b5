' Dialog built for one activation mode and error message, which the constructor passes to
' ConfigureMode after InitializeComponent; its Help button opens the "Activate" help topic.
Namespace DesignerUI.Main
Partial Friend Class ActivationDialog

    Friend CurrentMode As ActivationDialog.DialogMode
    Friend ErrorMessage As String

    Friend Sub New(ByVal mode As ActivationDialog.DialogMode, ByVal errorMessage As String)
        InitializeComponent()
        ConfigureMode(mode, errorMessage)
    End Sub

    Private Sub HelpButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpButton.Click
        HelpLauncher.ShowHelpTopic(Me, "Activate")
    End Sub

    ''' <summary>
    ''' The mode passed to the constructor, with explicit values 0 to 2 for the three cases.
    ''' </summary>
    Friend Enum DialogMode As Integer
        TrialRequest = 0
        Activate = 1
        Deactivate = 2
    End Enum
End Class
End Namespace
