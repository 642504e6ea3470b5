' Binds a wizard and a step page to a runner, while the implicit base constructor still creates
' and names the unstarted worker thread.
Namespace DesignerUI

#Region " WizardStepRunner Class "

    Class WizardStepRunner
        Inherits AppWizardRunner

#Region " Constructors "

        Friend Sub New(ByVal wizard As AppWizard, ByVal stepPage As PagesToCreatePage)
            CurrentWizard = wizard
            CurrentStep = stepPage
        End Sub

#End Region

    End Class

#End Region

End Namespace
