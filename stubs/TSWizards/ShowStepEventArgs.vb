' Stand-in for TSWizards.ShowStepEventArgs of the TSWizards wizard framework (outside library, not served
' by any registry): the arguments a step gets when the wizard shows it.
Namespace TSWizards

    Public Class ShowStepEventArgs
        Inherits EventArgs
    End Class

End Namespace
