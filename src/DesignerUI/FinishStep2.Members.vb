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
        ' The description and file name take the step's width, below its description strip.
        Me.lblFinishDescription.Top = Me.pnlStepDescription.Bottom + 4
        Me.lblFileName.Top = Me.lblFinishDescription.Bottom + 4
        Me.custFinishStepSyntaxEditor.Top = Me.lblFileName.Bottom + 4
        Me.custFinishStepSyntaxEditor.Height = Math.Max(Me.Height - Me.custFinishStepSyntaxEditor.Top - 8, 40)
        Me.lblFinishDescription.Width = Me.Width - 16
        Me.lblFinishDescription.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lblFileName.Width = Me.Width - 16
        Me.lblFileName.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.custSelectionStepSyntaxEditor = Me.custFinishStepSyntaxEditor
    End Sub

    ''' <summary>
    ''' Says what Finish will do: the customization's finish description, the code file it goes
    ''' into and its code with the variables bound on the Configure step put in.
    ''' </summary>
    Public Overrides Sub OnShowStep(ByVal e As TSWizards.ShowStepEventArgs)
        MyBase.OnShowStep(e)
        Dim dialog As CustomizationWizardDialog = CustomizationWizardDialog.Instance
        If dialog Is Nothing OrElse dialog.Customization Is Nothing Then Return
        Dim bindings As Hashtable = dialog.CurrentWizard._parameterSubsitutionStep.SubstitutionBindings
        If bindings Is Nothing Then bindings = New Hashtable()
        Dim primaryVarName As String = ""
        CustomizationWizard.PerformVariableSubstitutions(bindings, primaryVarName)
        Me.StepDescription = "Click Finish to add this customization to your application's code."
        Me.lblFinishDescription.Text = If(dialog.Customization.FinishDescription <> "", dialog.Customization.FinishDescription, dialog.Customization.Description)
        Me.lblFileName.Text = ""
        If dialog.Customization.Customizations.Count > 0 Then
            Dim fragment As GalvaVik.Designer.CodeFragment = CType(dialog.Customization.Customizations(0), GalvaVik.Designer.CodeFragment)
            Me.lblFileName.Text = "File: " & dialog.CurrentWizard.GetFilePathToSourceCodeToUpdate(fragment.ClassParam, primaryVarName)
        End If
        Me.custFinishStepSyntaxEditor.Text = CustomizationWizardDialog.CollectCodeFragments(dialog.Customization, True)
    End Sub

End Class

End Namespace
