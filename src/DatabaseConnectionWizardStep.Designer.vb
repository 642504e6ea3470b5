Partial Class DatabaseConnectionWizardStep
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Components IsNot Nothing Then
            Components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend Components As System.ComponentModel.IContainer

    Friend WithEvents UserDatabaseServerSelectionField As GalvaVik.DesignerUI.DatabaseServerSelection
    Friend WithEvents ConnectionPanelField As System.Windows.Forms.Panel
    Friend WithEvents ButtonsPanelField As System.Windows.Forms.Panel
    Friend WithEvents CancelButtonField As System.Windows.Forms.Button
    Friend WithEvents OkButtonField As System.Windows.Forms.Button
    Friend WithEvents HelpButtonField As System.Windows.Forms.Button
    Friend WithEvents ButtonsGroupField As System.Windows.Forms.GroupBox
    Friend WithEvents ConnectionsGroupField As System.Windows.Forms.GroupBox
End Class
