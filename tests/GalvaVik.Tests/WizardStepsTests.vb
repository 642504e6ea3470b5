Imports GalvaVik.DesignerUI

Public Class WizardStepsTests

    ' The panel wizard's Options step: clearing "enable this step" locks the record and table
    ' button choices and marks the panel changed; checking it again unlocks them.
    <Fact>
    Public Sub DisabledOptionsStepLocksItsButtonChoices()
        Using panel As New TableOptionsPanel()
            Assert.False(panel.HasChanges)
            panel.EnableStepCheckBoxField.Checked = True
            panel.EnableStepCheckBoxField.Checked = False
            Assert.False(panel.RecordButtonsPanelField.Enabled)
            Assert.False(panel.TableButtonsPanelField.Enabled)
            Assert.True(panel.HasChanges)
            panel.EnableStepCheckBoxField.Checked = True
            Assert.True(panel.RecordButtonsPanelField.Enabled)
        End Using
    End Sub

End Class
