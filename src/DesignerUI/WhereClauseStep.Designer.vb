Namespace DesignerUI
    Partial Friend Class WhereClauseStep
        Inherits GalvaVik.DesignerUI.PanelWizardStep

        Private components As System.ComponentModel.IContainer

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents PageBuilderQueryPanel1 As GalvaVik.DesignerUI.WhereClauseEditor

    End Class

End Namespace
