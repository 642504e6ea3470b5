Namespace DesignerUI
Partial Friend Class TableAliasStep
    Inherits PanelWizardStep

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents InfoTip1 As InfoIconControl
    Friend WithEvents btnDeleteAlias As System.Windows.Forms.Button
    Friend WithEvents lblEditQry As System.Windows.Forms.Label
    Friend WithEvents DatabaseTableSelection1 As TableSelectionPanel
    Friend WithEvents btnNewAlias As System.Windows.Forms.Button
    Friend WithEvents EnableStep As System.Windows.Forms.CheckBox
    Friend WithEvents pnlEnblSteps As System.Windows.Forms.Panel

End Class
End Namespace
