Namespace DesignerUI

Partial Class AddPanelSelectionStep
    Inherits GalvaVik.DesignerUI.AddPanelBaseStep

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ProEditionImageControl As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents TemplatesSelectionControl As System.Windows.Forms.Panel
    Friend WithEvents EnterpriseEditionImageControl As GalvaVik.DesignerUI.InfoIconControl
    Friend WithEvents MainPanelControl As System.Windows.Forms.Panel
    Friend WithEvents SplitterControl As System.Windows.Forms.Splitter
    Friend WithEvents ToggleTreeControl As System.Windows.Forms.Button
    Friend WithEvents TreePanelControl As System.Windows.Forms.Panel
    Friend WithEvents PanelCreationTreeControl As System.Windows.Forms.TreeView
    Friend WithEvents FreeEditionImageControl As GalvaVik.DesignerUI.InfoIconControl

#End Region

End Class

End Namespace
