Imports TSWizards

Namespace DesignerUI

    Partial Friend Class PanelWizardStep
        Inherits BaseStep

        Friend Components As System.ComponentModel.IContainer

        Friend WithEvents Bulb As System.Windows.Forms.PictureBox

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Components IsNot Nothing Then
                Components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
