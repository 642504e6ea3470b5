Namespace DesignerUI
Partial Friend Class DatabaseServerDialog
    Inherits PanelWizardStep

    'Component overrides dispose to clean up the component list. 
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer 
    Private components As System.ComponentModel.IContainer

    Friend WithEvents _serverSelector As DatabaseServerSelection

    Friend WithEvents _userDescriptionTip As InfoIconControl

End Class
End Namespace
