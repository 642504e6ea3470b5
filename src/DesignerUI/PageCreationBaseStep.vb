Namespace DesignerUI

    ''' <summary>
    ''' The base of the steps of the page creation wizard: a wizard step with its description
    ''' strip, whose subclasses lay out their own controls below it.
    ''' </summary>
    Friend Class PageCreationBaseStep
        Inherits TSWizards.BaseStep
    End Class

End Namespace
