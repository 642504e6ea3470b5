Option Strict On
Option Explicit On


Imports BaseClasses
Imports BaseClasses.Data

Imports TSWizards

Namespace DesignerUI
Partial Friend Class FinishStep2
    Inherits CodeEditorStep


    Friend Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Called after InitializeComponent, so the designer-created controls already exist when it
        ' runs.
        Init()
    End Sub

End Class
End Namespace
