Namespace DesignerUI
Partial Class SeeAlsoControl
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents SeeAlsoTextBoxField As System.Windows.Forms.TextBox
    Friend WithEvents MovingAppsLink As System.Windows.Forms.LinkLabel
    Friend WithEvents NoSeeAppLink As System.Windows.Forms.LinkLabel
    Friend WithEvents AdvancedPageLayoutLink As System.Windows.Forms.LinkLabel
    Friend WithEvents ViewSourceCodeLink As System.Windows.Forms.LinkLabel
    Friend WithEvents GenDocLinkField As System.Windows.Forms.LinkLabel
    Friend WithEvents AddSecurityLinkField As System.Windows.Forms.LinkLabel
    Friend Components As System.ComponentModel.IContainer
    Friend WithEvents UserCollapsiblePanelField As System.Windows.Forms.Panel

    '  The Components object will get everything that is required to be
    ' disposed/finalized and clean them up.  I.e. it contains a list of
    ' things to dispose.  It is only instantiated if we actually add
    ' anything to it.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Me.Components Is Nothing Then
                Me.Components.Dispose()
            End If
        End If
        'This call is required by the Windows Form Designer.
        MyBase.Dispose(disposing)

    End Sub

End Class
End Namespace
