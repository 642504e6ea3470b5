Option Strict Off
Option Explicit On

Namespace DesignerUI
''' <summary>
''' Shared base for the wizard's steps; it adds the bulb picture beside the step description.
''' </summary>
Partial Friend Class AddPanelBaseStep
    Inherits TSWizards.BaseStep

#Region " Windows Form Designer generated code "

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call


    End Sub

#End Region

End Class
End Namespace
