Option Strict On

Namespace DesignerUI

Partial Friend Class FinishStep2

    ''' <summary>
    ''' Builds the finish step's code editor below the two labels and makes it the editor that
    ''' CodeEditorStep holds, so the code shown on this step is the step's own editor.
    ''' </summary>
    Private Sub Init()
        Me.custFinishStepSyntaxEditor = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.custFinishStepSyntaxEditor.Name = "custFinishStepSyntaxEditor"
        Me.custFinishStepSyntaxEditor.Location = New System.Drawing.Point(8, 60)
        Me.custFinishStepSyntaxEditor.Size = New System.Drawing.Size(Me.Width - 16, Math.Max(Me.Height - 68, 40))
        Me.custFinishStepSyntaxEditor.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Me.custFinishStepSyntaxEditor.ReadOnly = True
        Me.Controls.Add(Me.custFinishStepSyntaxEditor)
        Me.custSelectionStepSyntaxEditor = Me.custFinishStepSyntaxEditor
    End Sub

End Class

End Namespace
