Imports GalvaVik.DesignerUI

Public Class CustomizationTests

    <Fact>
    Public Sub FinishStepShowsTheCustomizedCodeInItsOwnReadOnlyEditor()
        Using finishStep As New FinishStep2()
            Dim editor As ActiproSoftware.SyntaxEditor.SyntaxEditor = finishStep.custFinishStepSyntaxEditor
            Assert.NotNull(editor)
            Assert.Same(finishStep, editor.Parent)
            Assert.True(editor.ReadOnly)
            ' Below the description and file name labels.
            Assert.True(editor.Top >= finishStep.lblFileName.Bottom)
        End Using
    End Sub

End Class
