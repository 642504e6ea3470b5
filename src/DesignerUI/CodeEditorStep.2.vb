Option Strict On
Option Explicit On


Imports BaseClasses
Imports BaseClasses.Data
Namespace DesignerUI


Partial Friend Class CodeEditorStep
    Inherits TSWizards.BaseStep

    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Protected so that derived steps such as FinishStep2 share the single editor reference held
    ''' in EditorControl.
    ''' </summary>
    Protected Property custSelectionStepSyntaxEditor() As ActiproSoftware.SyntaxEditor.SyntaxEditor
        Get
            Return EditorControl
        End Get
        Set(ByVal value As ActiproSoftware.SyntaxEditor.SyntaxEditor)
            EditorControl = value
        End Set
    End Property

    ' ************************************************************************
    Protected Sub RefreshEditor()
    End Sub

    ' ************************************************************************
    Private Sub ChangeNamespaceMasterPath()
    End Sub

    ' ************************************************************************


End Class
End Namespace
