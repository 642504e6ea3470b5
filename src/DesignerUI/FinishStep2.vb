Option Strict Off
Option Explicit On

Namespace DesignerUI
Partial Class FinishStep2
	Inherits Global.GalvaVik.DesignerUI.CodeEditorStep
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	
    Friend WithEvents custFinishStepSyntaxEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor
	Friend WithEvents lblFinishDescription As System.Windows.Forms.Label
    Friend WithEvents lblFileName As System.Windows.Forms.Label

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only on an explicit Dispose call, never during finalization;
        ' the base Dispose always runs afterwards.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
